Namespace Cylaza.Sysatro.CAS.Core
    Public Class InPatientBLL
        ''' <summary>The sample containers.</summary>
        Public Function GetContainers() As DataTable
            ' Every container is listed, with no filter, sorted by container name.
            Return DataAccess.GetTable("SELECT ppc_code AS ""PPC_CODE"", ppc_container AS ""PPC_CONTAINER"" FROM container ORDER BY ppc_container")
        End Function
    End Class
End Namespace
