Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Every query goes through DataAccess.GetTable, so the caller gets a filled table and holds no
    ''' open connection.
    ''' </summary>
    Public Class BillingBLL
        ''' <summary>The procedures of the hospital's package with their units.</summary>
        Public Function Billing_GetProcedureByPackage(ByVal HoCode As String, ByVal PkCode As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String, ByVal e As String) As DataTable
            ' The join through package keeps only items of packages of the given hospital, so a
            ' package code of another hospital gives an empty table; rows follow the package's
            ' item_order.
            Return DataAccess.GetTable("SELECT p.prc_desc AS ""Procedure"", i.pr_code AS ""PROCEDURECODE"", i.units AS ""UNITS"" " &
                "FROM package_item i JOIN package k ON k.pk_code = i.pk_code JOIN proc_master p ON p.pr_code = i.pr_code " &
                "WHERE k.ho_code = @p0 AND i.pk_code = @p1 ORDER BY i.item_order", HoCode, PkCode)
        End Function

        ''' <summary>The hospital's packages whose name holds the text, for the package look-up.</summary>
        Public Function GetPackagesByName(ByVal HoCode As String, ByVal Name As String) As DataTable
            ' The text is matched with ILIKE '%' || @p1 || '%', so matching ignores case, an empty
            ' text matches every package of the hospital, and at most 20 come back, sorted by
            ' name.
            Return DataAccess.GetTable("SELECT pk_code AS ""Code"", pkc_desc AS ""Name"" FROM package WHERE ho_code = @p0 AND pkc_desc ILIKE '%' || @p1 || '%' ORDER BY pkc_desc LIMIT 20", HoCode, Name)
        End Function
    End Class
End Namespace
