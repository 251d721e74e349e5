Namespace Cylaza.Sysatro.CAS.Core
    Public Class DoctorBLL
        ''' <summary>The doctors (alias A) that fit the caller's where clause.</summary>
        Public Function GetDatatable(ByVal WhereClause As String, ByVal OrderBy As String, ByVal HoCode As String, ByVal Mode As String) As DataTable
            Dim sql As String = "SELECT A.do_code AS ""DO_CODE"", A.doc_name AS ""DocName"" FROM doctor A"
            If WhereClause <> "" Then sql &= " WHERE " & WhereClause
            Return DataAccess.GetTable(sql)
        End Function
    End Class
End Namespace
