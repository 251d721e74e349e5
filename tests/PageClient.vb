''' <summary>
''' A browser for the tests: signs in through the sign-in stand-in, opens the page and posts its form back as the
''' browser does, with the fields the page rendered, the changes given and the control that posts.
''' </summary>
Public Class PageClient
    Public Shared ReadOnly Site As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")
    Public Const PagePath As String = "/BloodBank/BBProcedureRequest.aspx"
    Private ReadOnly _http As HttpClient
    Private _url As String
    Public Property Html As String

    Public Sub New(Optional signIn As Boolean = True)
        _http = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}) With {.BaseAddress = New Uri(Site)}
        If signIn Then Send(HttpMethod.Post, "/SignIn.aspx", New Dictionary(Of String, String) From {{"UserCode", "U1"}, {"HoCode", "H1"}, {"OutletCode", "OU1"}})
    End Sub

    Public Function Send(method As HttpMethod, url As String, Optional form As Dictionary(Of String, String) = Nothing) As HttpResponseMessage
        Dim request As New HttpRequestMessage(method, url)
        If form IsNot Nothing Then request.Content = New FormUrlEncodedContent(form)
        Return _http.Send(request)
    End Function

    Public Function CheckProOutLet(procCode As String, outletJson As String) As String
        Dim content As New StringContent("{""ProCode"":""" & procCode & """,""SelOuCode"":" & outletJson & "}", Text.Encoding.UTF8, "application/json")
        Return _http.PostAsync(PagePath & "/CheckProOutLet", content).Result.Content.ReadAsStringAsync().Result
    End Function

    Public Sub Open(query As String)
        _url = PagePath & "?" & query
        Html = Send(HttpMethod.Get, _url).Content.ReadAsStringAsync().Result
    End Sub

    ''' <summary>Posts back through target (a field name or its last part); changes are pairs of a field's last part and its value.</summary>
    Public Sub Post(target As String, ParamArray changes() As String)
        Dim form As New Dictionary(Of String, String)
        For Each field In Inputs()
            If Not Regex.IsMatch(field.Groups(0).Value, "type=""(image|submit|button)""|disabled=") Then form(Attr(field, "name")) = Attr(field, "value")
        Next
        For Each list As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]+)""(?![^>]*disabled)[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim chosen As Match = Regex.Match(list.Groups(2).Value, "<option[^>]*selected=""selected""[^>]*value=""([^""]*)""")
            form(list.Groups(1).Value) = If(chosen.Success, chosen.Groups(1).Value, Regex.Match(list.Groups(2).Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            form(NameOf_(changes(i))) = changes(i + 1)
        Next
        Dim name As String = NameOf_(target)
        Dim control As Match = Inputs().FirstOrDefault(Function(f) Attr(f, "name") = name)
        If control IsNot Nothing AndAlso control.Value.Contains("type=""image""") Then
            form(name & ".x") = "5" : form(name & ".y") = "5"
        ElseIf control IsNot Nothing AndAlso control.Value.Contains("type=""submit""") Then
            form(name) = Attr(control, "value")
        Else
            form("__EVENTTARGET") = name
        End If
        Html = Send(HttpMethod.Post, _url, form).Content.ReadAsStringAsync().Result
    End Sub

    ''' <summary>The names of the rendered fields whose name is, or ends with $, the given part, in page order.</summary>
    Public Function Names(part As String) As List(Of String)
        Dim found = Inputs().Select(Function(f) Attr(f, "name")).Concat(Regex.Matches(Html, "<select[^>]*name=""([^""]+)""").Select(Function(m) m.Groups(1).Value))
        Return found.Where(Function(n) n = part OrElse n.EndsWith("$" & part)).Distinct().ToList()
    End Function

    Private Function NameOf_(part As String) As String
        Return If(Names(part).FirstOrDefault(), part)
    End Function

    ''' <summary>The values of the rendered inputs named by the part: one per grid row for a row's field.</summary>
    Public Function Values(part As String) As List(Of String)
        Dim wanted = Names(part)
        Return Inputs().Where(Function(f) wanted.Contains(Attr(f, "name"))).Select(Function(f) Attr(f, "value")).ToList()
    End Function

    Public Function Value(part As String) As String
        Return Values(part).FirstOrDefault()
    End Function

    ''' <summary>The chosen option of a list.</summary>
    Public Function Selected(list As String) As String
        Dim body = Regex.Match(Html, "<select[^>]*name=""" & list & """[^>]*>(.*?)</select>", RegexOptions.Singleline).Groups(1).Value
        Return Regex.Match(body, "<option[^>]*selected=""selected""[^>]*value=""([^""]*)""").Groups(1).Value
    End Function

    Private Function Inputs() As IEnumerable(Of Match)
        Return Regex.Matches(Html, "<input\b[^>]*>").Where(Function(f) Attr(f, "name") <> "")
    End Function

    Private Shared Function Attr(field As Match, name As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(field.Value, "\s" & name & "=""([^""]*)""").Groups(1).Value)
    End Function
End Class
