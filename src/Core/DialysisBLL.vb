Namespace Cylaza.Sysatro.CAS.Core
    Public Class DialysisBLL
        ''' <summary>The dialysis parameters of the hospital; an empty table where none are set.</summary>
        Public Function GetDialysisParams(ByVal HoCode As String) As DataTable
            Return DataAccess.GetTable("SELECT dpc_billoutlet AS ""Dpc_Billoutlet"" FROM dialysis_param WHERE ho_code = @p0", HoCode)
        End Function

        ''' <summary>Sets the pending-investigation status of the dialysis visit.</summary>
        Public Sub ChangePendInvgstStatus(ByVal DvSlno As String, ByVal Status As String)
            DataAccess.Execute("UPDATE dialysis_visit SET dvc_pendinvgst = @p1 WHERE dv_slno = @p0", DvSlno, Status)
        End Sub
    End Class
End Namespace
