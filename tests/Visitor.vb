''' <summary>A browser's visit to the site that start.sh serves: it keeps its cookies and posts the page's form back
''' as the browser does, in full or as an UpdatePanel's partial postback.</summary>
Public Class Visitor
    Public Const Panel As String = "ctl00$ContentPlaceHolder1$"
    ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    ReadOnly fields As New Dictionary(Of String, String)
    Public Html As String

    Public Shared Function SignedIn(ByVal userCode As String) As Visitor
        Dim visitor As New Visitor
        visitor.Open("stubs/SignIn.aspx")
        visitor.Send("stubs/SignIn.aspx", "", "", "txtUserCode", userCode, "btnSignIn", "Sign in")
        Return visitor
    End Function

    Public Function Open(ByVal path As String) As Uri
        Dim response As HttpResponseMessage = client.GetAsync(path).Result
        Read(response)
        Return response.RequestMessage.RequestUri
    End Function

    ''' <summary>Clicks the control (a name of the tickets page's content), the form's values changed by the pairs
    ''' name, value; a partial postback when updatePanel is given.</summary>
    Public Sub PostBack(ByVal control As String, ByVal updatePanel As String, ByVal ParamArray changes() As String)
        Send("CRM/CRMTickets.aspx", Panel & control, If(updatePanel = "", "", Panel & updatePanel), changes.Select(Function(text, i) If(i Mod 2 = 0, Panel & text, text)).ToArray())
    End Sub

    Private Sub Send(ByVal path As String, ByVal target As String, ByVal updatePanel As String, ByVal ParamArray changes() As String)
        Dim form As New Dictionary(Of String, String)(fields)
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = ""
        For i As Integer = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        Dim request As New HttpRequestMessage(HttpMethod.Post, path)
        If updatePanel <> "" Then
            request.Headers.Add("X-MicrosoftAjax", "Delta=true")
            form("ctl00$ScriptManager1") = updatePanel & "|" & target
            form("__ASYNCPOST") = "true"
        End If
        request.Content = New FormUrlEncodedContent(form)
        Read(client.SendAsync(request).Result)
    End Sub

    ' Keeps the answer and the form's values as the browser would send them: inputs, and each list's selected option.
    Private Sub Read(ByVal response As HttpResponseMessage)
        Html = response.Content.ReadAsStringAsync().Result
        fields.Clear()
        For Each input As Match In Regex.Matches(Html, "<input[^>]*>")
            If Attribute(input.Value, "name") <> "" AndAlso Attribute(input.Value, "type") <> "button" AndAlso Attribute(input.Value, "type") <> "submit" Then
                fields(Attribute(input.Value, "name")) = WebUtility.HtmlDecode(Attribute(input.Value, "value"))
            End If
        Next
        For Each list As Match In Regex.Matches(Html, "<select name=""([^""]+)""[\s\S]*?</select>")
            Dim options = Regex.Matches(list.Value, "<option( selected=""selected"")? value=""([^""]*)""")
            fields(list.Groups(1).Value) = If(options.FirstOrDefault(Function(o) o.Groups(1).Success), options(0)).Groups(2).Value
        Next
    End Sub

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Return Regex.Match(tag, "\s" & name & "=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>The listed tickets: each ticket number with its patient type (IP, OP or "").</summary>
    Public Function Tickets() As Dictionary(Of Integer, String)
        Return Regex.Matches(Html, "<span class='TicketNoList'>\s*(\d+)[\s\S]*?Patient Type&nbsp;:&nbsp;\s*(IP|OP)?").
            ToDictionary(Function(m) CInt(m.Groups(1).Value), Function(m) m.Groups(2).Value)
    End Function
End Class
