''' <summary>
''' The page's look-ups, at ~/BloodBank/Lookup.ashx: Type=Doctor, Type=Procedure (offered at Outlet) or
''' Type=Package (of the session's hospital), each answering the entries whose name holds term as JSON
''' [{label, value, code}].
''' </summary>
Public Class BloodBank_Lookup
    Implements IHttpHandler, System.Web.SessionState.IReadOnlySessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim term As String = If(context.Request("term"), "")
        Dim dt As New DataTable
        Select Case context.Request("Type")
            Case "Doctor"
                dt = New DoctorBLL().GetDoctorsByName(term)
            Case "Procedure"
                dt = New BloodBankBLL().GetProceduresByName(term, context.Request("Outlet"))
            Case "Package"
                dt = New BillingBLL().GetPackagesByName(Trim(context.Session("HoCode")), term)
        End Select
        Dim entries As New List(Of Dictionary(Of String, String))
        For Each row As DataRow In dt.Rows
            entries.Add(New Dictionary(Of String, String) From {{"label", row("Name")}, {"value", row("Name")}, {"code", row("Code")}})
        Next
        context.Response.ContentType = "application/json"
        context.Response.Write(New System.Web.Script.Serialization.JavaScriptSerializer().Serialize(entries))
    End Sub
End Class
