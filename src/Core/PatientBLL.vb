Namespace Cylaza.Sysatro.CAS.Core
    Public Class PatientBLL
        ''' <summary>The patient with name, sex and age in years, months and days.</summary>
        Public Function GetPatientById(ByVal PtNo As String, ByVal IpNo As String, ByVal OpNo As String, ByVal HoCode As String, ByVal Mode As String) As DataTable
            ' The age parts come from PostgreSQL age(), so a patient born 2 months and 3 days ago
            ' gives 0, 2 and 3. Only pt_no filters the row, so an unknown number gives an empty
            ' table.
            Return DataAccess.GetTable("SELECT pt_no AS ""PT_NO"", ptc_ptname AS ""PTC_PTNAME"", ptc_sex AS ""PTC_SEX"", " &
                "date_part('year', age(ptd_dob))::int AS ""PTN_YEARAGE"", date_part('month', age(ptd_dob))::int AS ""PTN_MONTHAGE"", " &
                "date_part('day', age(ptd_dob))::int AS ""PTN_DAYAGE"" FROM patient WHERE pt_no = @p0", PtNo)
        End Function
    End Class
End Namespace
