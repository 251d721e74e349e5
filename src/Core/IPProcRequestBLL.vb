Namespace Cylaza.Sysatro.CAS.Core
    Public Class IPProcRequestBLL
        ''' <summary>The packages marked as common, for the common packages list.</summary>
        Public Function GetCommonProcPackage() As DataTable
            Return DataAccess.GetTable("SELECT pk_code AS ""CO_CODE"", pkc_desc AS ""COC_DESC"" FROM package WHERE pkc_common = 'Y' ORDER BY pkc_desc")
        End Function
    End Class
End Namespace
