Namespace Cylaza.Sysatro.CAS.Core
    ''' <summary>
    ''' Functions shared by the pages: the error log, client script, date parsing and the session check.
    ''' </summary>
    Public Class GenFunction
        ''' <summary>Appends the message and the exception to App_Data/Error.log of the site.</summary>
        Public Sub AddToLogFile(ByVal Message As String, ByVal ex As Exception, ByVal UserCode As String, ByVal PageName As String)
            Dim folder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            Directory.CreateDirectory(folder)
            File.AppendAllText(Path.Combine(folder, "Error.log"), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Message & vbCrLf & If(ex Is Nothing, "", ex.ToString() & vbCrLf))
        End Sub

        ''' <summary>Registers the script with the ScriptManager, wrapped to run when the document is ready where asked.</summary>
        Public Sub RunScript(ByVal pg As Page, ByVal Script As String, ByVal addScriptTag As Boolean)
            If addScriptTag = True Then Script = "$(document).ready(function() {   " & Script & "});"
            ScriptManager.RegisterClientScriptBlock(pg, pg.GetType(), Guid.NewGuid().ToString(), Script, True)
        End Sub

        ''' <summary>Parses the text in the given format; False, and the value left unset, where it does not fit.</summary>
        Public Function ConvertToDate(ByVal DateText As String, ByRef Value As Date, ByVal Format As String) As Boolean
            Return Date.TryParseExact(DateText, Format, CultureInfo.InvariantCulture, DateTimeStyles.None, Value)
        End Function

        ''' <summary>Sends a request with no signed-in user to the sign-in page of web.config, with the way back.</summary>
        Public Sub CheckSession()
            Dim context As HttpContext = HttpContext.Current
            If context.Session("UserCode") Is Nothing Then
                context.Response.Redirect(ConfigurationManager.AppSettings("LoginPage") & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl), True)
            End If
        End Sub
    End Class
End Namespace
