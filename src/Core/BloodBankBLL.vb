Namespace Cylaza.Sysatro.CAS.Core
    Public Class BloodBankBLL
        ''' <summary>The billing outlets of the hospital.</summary>
        Public Function GetBillCounterOutLets(ByVal HoCode As String, ByVal OuCode As String) As DataTable
            ' The rows are filtered by hospital and sorted by outlet description.
            Return DataAccess.GetTable("SELECT ou_code AS ""OU_Code"", ouc_desc AS ""OUC_DESC"" FROM outlet WHERE ho_code = @p0 ORDER BY ouc_desc", HoCode)
        End Function

        ''' <summary>The outlets of the hospital that offer the procedure.</summary>
        Public Function GetProOutLet(ByVal ProcCode As String, ByVal HoCode As String) As DataTable
            ' The join with outlet keeps only outlets of the hospital, so an empty table means no
            ' outlet of that hospital offers the procedure; an unknown procedure code gives the
            ' same result.
            Return DataAccess.GetTable("SELECT po.ou_code AS ""OU_CODE"" FROM procedure_outlet po JOIN outlet o ON o.ou_code = po.ou_code " &
                "WHERE po.pr_code = @p0 AND o.ho_code = @p1", ProcCode, HoCode)
        End Function

        ''' <summary>The procedures offered at the outlet whose name holds the text, for the procedure look-up.</summary>
        Public Function GetProceduresByName(ByVal Name As String, ByVal OuCode As String) As DataTable
            ' Values are passed as Name then OuCode, so here @p0 is the name text and @p1 the
            ' outlet. The join on procedure_outlet drops procedures the outlet does not offer. For
            ' example, the text haemo at an outlet that offers no matching procedure gives an
            ' empty table, which the handler writes as [].
            Return DataAccess.GetTable("SELECT p.pr_code AS ""Code"", p.prc_desc AS ""Name"" FROM proc_master p JOIN procedure_outlet po ON po.pr_code = p.pr_code " &
                "WHERE po.ou_code = @p1 AND p.prc_desc ILIKE '%' || @p0 || '%' ORDER BY p.prc_desc LIMIT 20", Name, OuCode)
        End Function

        ''' <summary>The patient's requests of the module, newest first.</summary>
        Public Function GetMasterDataByPatientNo(ByVal PtNo As String, ByVal ModuleCode As String, ByVal HoCode As String) As DataTable
            ' Slno is numbered over the same order as the result: newest date first and, on the
            ' same date, the higher request number first, so the first row always gets Slno 1. The
            ' LEFT JOIN keeps requests without a doctor, with a null DoctorName. The inner join on
            ' outlet drops requests whose outlet row is missing.
            Return DataAccess.GetTable("SELECT row_number() OVER (ORDER BY r.prc_date DESC, r.prc_reqno DESC) AS ""Slno"", r.prc_reqno AS ""ReqNo"", " &
                "o.ouc_desc AS ""OutletName"", r.ou_code AS ""OutletCode"", d.doc_name AS ""DoctorName"", r.do_code AS ""DoctorCode"", " &
                "to_char(r.prc_date, 'DD/MM/YYYY') AS ""ProcedureDate"", r.prc_cancel AS ""PRC_CANCEL"" " &
                "FROM proc_request r JOIN outlet o ON o.ou_code = r.ou_code LEFT JOIN doctor d ON d.do_code = r.do_code " &
                "WHERE r.pt_no = @p0 AND r.module = @p1 ORDER BY r.prc_date DESC, r.prc_reqno DESC", PtNo, ModuleCode)
        End Function

        ''' <summary>The items of the request, marked as saved, with its package and cancel mark.</summary>
        Public Function GetAllProcedureDataByRequestNo(ByVal ReqNo As String, ByVal HoCode As String) As DataTable
            ' Every row carries the constant marks Saved 1, Removed 0 and Edited 0, which mark an
            ' item read back from storage. Each row also repeats the request's cancel mark and
            ' package. The filter on r.ho_code gives nothing for a request of another hospital.
            Return DataAccess.GetTable("SELECT row_number() OVER (ORDER BY i.item_slno) AS ""Slno"", p.prc_desc AS ""Procedure"", i.pr_code AS ""ProcedureCode"", " &
                "i.qty AS ""Qty"", to_char(i.req_date, 'DD/MM/YYYY') AS ""FutureDate"", 1 AS ""Saved"", 0 AS ""Removed"", 0 AS ""Edited"", " &
                "i.item_slno AS ""ItemSlno"", i.pr_slno AS ""PR_SLNO"", i.bmc_slno AS ""BMC_SLNO"", i.pac_mark AS ""PAC_MARK"", " &
                "r.prc_cancel AS ""PRC_CANCEL"", k.pkc_desc AS ""PKC_DESC"", r.pk_code AS ""PK_CODE"" " &
                "FROM proc_request_item i JOIN proc_request r ON r.prc_reqno = i.prc_reqno JOIN proc_master p ON p.pr_code = i.pr_code " &
                "LEFT JOIN package k ON k.pk_code = r.pk_code WHERE i.prc_reqno = @p0 AND r.ho_code = @p1 ORDER BY i.item_slno", ReqNo, HoCode)
        End Function

        ''' <summary>
        ''' Writes a new request (its own number, the header, the items not removed) or, for an opened one, its removed,
        ''' edited and added items, in one transaction. False where it fails.
        ''' </summary>
        Public Function SaveProcedureRequest(ByVal dto As ProcedureRequestDto, ByVal Items As List(Of ProcedureRequestDto), ByVal ModuleCode As String) As Boolean
            ' gen is used only to log the exception before returning False.
            Dim gen As New GenFunction
            ' The connection and the transaction are disposed together when the block ends, and
            ' every statement below runs on this one connection while the transaction is open.
            Using con As NpgsqlConnection = DataAccess.Connect(), tran As NpgsqlTransaction = con.BeginTransaction()
                Try
                    ' An empty number marks a new request. A filled number names a stored request,
                    ' whose header is left as it is while only its items change. A Nothing number
                    ' throws here and ends in the rollback and False.
                    Dim reqNo As String = dto.ProcedureNo.Trim()
                    If reqNo = "" Then
                        ' The number comes from the proc_request_no sequence, prefixed PR and
                        ' padded with zeros to six digits; for example, a sequence value of 42
                        ' gives PR000042.
                        reqNo = DataAccess.Command(con, "SELECT 'PR' || lpad(nextval('proc_request_no')::text, 6, '0')").ExecuteScalar()
                        ' An empty PackageCode, or a Nothing one (VB compares Nothing equal to
                        ' ""), is stored as null, so only a real package code lands in pk_code.
                        DataAccess.Command(con, "INSERT INTO proc_request (prc_reqno, pt_no, ou_code, do_code, user_code, ho_code, module, pk_code) " &
                            "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7)", reqNo, dto.PatientNo, dto.OuCode, dto.DoctorCode, dto.UserCode,
                            dto.MultiHospitalCode, ModuleCode, If(dto.PackageCode = "", Nothing, dto.PackageCode)).ExecuteNonQuery()
                    End If
                    ' Each item is handled by its marks. An unsaved item that is not removed is
                    ' inserted, and an unsaved removed item is skipped because it never reached
                    ' the table. A saved removed item is deleted, a saved edited item is updated,
                    ' and a saved item with neither mark is left alone. Removal is checked first,
                    ' so a saved item marked both removed and edited is deleted.
                    For Each item As ProcedureRequestDto In Items
                        If Not item.IsSaved Then
                            If Not item.IsRemoved Then
                                DataAccess.Command(con, "INSERT INTO proc_request_item (prc_reqno, item_slno, pr_code, qty, req_date, user_code) " &
                                    "VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", reqNo, item.ItemSlno, item.ProcCode, item.Qty, item.ReqDate, item.UserCode).ExecuteNonQuery()
                            End If
                        ElseIf item.IsRemoved Then
                            ' Items are found by request number and ItemSlno, so ItemSlno must
                            ' equal the stored item_slno; a mismatch touches no row and raises no
                            ' error.
                            DataAccess.Command(con, "DELETE FROM proc_request_item WHERE prc_reqno = @p0 AND item_slno = @p1", reqNo, item.ItemSlno).ExecuteNonQuery()
                        ElseIf item.IsEdited Then
                            DataAccess.Command(con, "UPDATE proc_request_item SET pr_code = @p2, qty = @p3, req_date = @p4, user_code = @p5 " &
                                "WHERE prc_reqno = @p0 AND item_slno = @p1", reqNo, item.ItemSlno, item.ProcCode, item.Qty, item.ReqDate, item.UserCode).ExecuteNonQuery()
                        End If
                    Next
                    ' The commit is reached only after every statement has succeeded, and an
                    ' exception in any of them skips it.
                    tran.Commit()
                    Return True
                Catch ex As Exception
                    ' The rollback also undoes the header insert, so a failed new request leaves
                    ' no row; the sequence value it drew is not given back.
                    tran.Rollback()
                    ' The exception is logged with the user code and an empty page name, and the
                    ' caller sees only False.
                    gen.AddToLogFile("Method : SaveProcedureRequest , Exception: " & ex.Message, ex, dto.UserCode, "")
                    Return False
                End Try
            End Using
        End Function
    End Class
End Namespace
