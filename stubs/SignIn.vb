' STAND-IN for the hospital system's sign-in, which is not part of this project. A plain page that takes a
' user code, a hospital code and an outlet code, puts them into the session as UserCode, HoCode and
' OutletCode, and returns to the page it came from. It asks no password and checks nothing.
Public Class SignIn
    Implements IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim back As String = If(context.Request("ReturnUrl"), "/")
        If context.Request.HttpMethod = "POST" Then
            context.Session("UserCode") = context.Request.Form("UserCode")
            context.Session("HoCode") = context.Request.Form("HoCode")
            context.Session("OutletCode") = context.Request.Form("OutletCode")
            context.Response.Redirect(back, False)
            Return
        End If
        context.Response.ContentType = "text/html"
        context.Response.Write("<!DOCTYPE html><html><head><title>Sign in</title><link rel=""icon"" href=""data:,"" /></head><body><h3>Sign in (stand-in)</h3>" &
            "<form method=""post"" action=""/SignIn.aspx?ReturnUrl=" & HttpUtility.UrlEncode(back) & """>" &
            "<p>User code <input name=""UserCode"" value=""U1""></p><p>Hospital code <input name=""HoCode"" value=""H1""></p>" &
            "<p>Outlet code <input name=""OutletCode"" value=""OU1""></p><p><input type=""submit"" id=""SignIn"" value=""Sign in""></p></form></body></html>")
    End Sub
End Class
