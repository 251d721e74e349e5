''' <summary>The site's database, read and prepared by the tests.</summary>
Public Module Db
    ''' <summary>
    ''' The DB_CONNECTION environment variable overrides this local default where it is set.
    ''' </summary>
    Public ReadOnly Connection As String = If(Environment.GetEnvironmentVariable("DB_CONNECTION"), "Host=127.0.0.1;Username=bbproc;Password=bbproc;Database=bbproc")

    Public Function Rows(sql As String, ParamArray values() As Object) As List(Of Object())
        Using con As New NpgsqlConnection(Connection)
            con.Open()
            Using cmd As New NpgsqlCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    ' Unlike DataAccess.Command, this does not turn Nothing into DBNull, so
                    ' callers pass DBNull.Value themselves, as NewRequest does for a missing
                    ' package.
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                Dim result As New List(Of Object())
                Using reader = cmd.ExecuteReader()
                    While reader.Read()
                        ' Each row is an object array sized to the column count and filled by
                        ' GetValues; a statement with no result set, such as the inserts, gives an
                        ' empty list.
                        Dim row(reader.FieldCount - 1) As Object
                        reader.GetValues(row)
                        result.Add(row)
                    End While
                End Using
                Return result
            End Using
        End Using
    End Function

    ''' <summary>A patient of its own for a test, so that its requests are its own.</summary>
    Public Function NewPatient() As String
        ' A T plus the first 12 hex digits of a new GUID keeps each test's patient apart from
        ' those of other tests.
        Dim ptNo As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Rows("INSERT INTO patient VALUES (@p0, 'Test Patient', 'F', current_date - interval '2 months 3 days')", ptNo)
        Return ptNo
    End Function

    ''' <summary>A stored request of the patient with items (procedure, quantity, bill mark); returns its number.</summary>
    Public Function NewRequest(ptNo As String, cancelled As String, packageCode As String, ParamArray items() As String) As String
        Dim reqNo As String = "R" & Guid.NewGuid().ToString("N").Substring(0, 12)
        Rows("INSERT INTO proc_request (prc_reqno, pt_no, ou_code, do_code, user_code, ho_code, module, pk_code, prc_cancel) " &
             "VALUES (@p0, @p1, 'OU1', 'D2', 'U1', 'H1', 'BB', @p2, @p3)", reqNo, ptNo, If(packageCode, CObj(DBNull.Value)), cancelled)
        ' items comes in triples of procedure, quantity and bill mark, and i \ 3 + 1 numbers them
        ' 1, 2 and so on; for example, P1,1,N,P2,1,N gives items 1 and 2.
        For i As Integer = 0 To items.Length - 1 Step 3
            Rows("INSERT INTO proc_request_item (prc_reqno, item_slno, pr_code, qty, req_date, user_code, bmc_slno) VALUES (@p0, @p1, @p2, @p3, current_date, 'U1', @p4)",
                 reqNo, i \ 3 + 1, items(i), CDec(items(i + 1)), items(i + 2))
        Next
        Return reqNo
    End Function
End Module
