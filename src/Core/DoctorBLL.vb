Namespace Cylaza.Sysatro.CAS.Core
    Public Class DoctorBLL
        ''' <summary>The doctors (alias A) that fit the caller's where clause.</summary>
        Public Function GetDatatable(ByVal WhereClause As String, ByVal OrderBy As String, ByVal HoCode As String, ByVal Mode As String) As DataTable
            Dim sql As String = "SELECT A.do_code AS ""DO_CODE"", A.doc_name AS ""DocName"" FROM doctor A"
            If WhereClause <> "" Then sql &= " WHERE " & WhereClause
            Return DataAccess.GetTable(sql)
        End Function

        ''' <summary>The doctors whose name holds the text, for the doctor look-up.</summary>
        Public Function GetDoctorsByName(ByVal Name As String) As DataTable
            Return DataAccess.GetTable("SELECT do_code AS ""Code"", doc_name AS ""Name"" FROM doctor WHERE doc_name ILIKE '%' || @p0 || '%' ORDER BY doc_name LIMIT 20", Name)
        End Function
    End Class
End Namespace
