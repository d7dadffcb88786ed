Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' A copy of the built site in a temporary folder, served by scripts/serve.sh (nginx and Mono's FastCGI host) on free
''' ports with its own database made from the schema and the seed, for all the tests of a run.
''' </summary>
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' A GUID in the folder name gives each fixture, and so each run, its own copy and database.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "bulkpermissions-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Url As String
    Private ReadOnly Server As Process

    Public Sub New()
        Dim top As String = AppContext.BaseDirectory
        ' Walks up from the test binaries' folder until it finds the folder that holds
        ' scripts/serve.sh, which is then used as the repository root.
        Do Until File.Exists(Path.Combine(top, "scripts", "serve.sh"))
            top = Path.GetDirectoryName(top.TrimEnd("/"c))
        Loop
        ' Folder does not exist yet, so cp -r creates it as a copy of src rather than nesting src
        ' inside it.
        Run("cp", "-r", Path.Combine(top, "src"), Folder)
        ' Removes any database, mail and obj folder the source tree already holds, so the served
        ' copy begins without them.
        Run("rm", "-rf", Path.Combine(Folder, "App_Data", "bulkpermissions.db"), MailFolder, Path.Combine(Folder, "obj"))
        ' Port 0 makes the operating system choose a free port. The listener is stopped straight
        ' away so the server can bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Url = "http://127.0.0.1:" & port
        Server = Process.Start(New ProcessStartInfo("bash", {Path.Combine(top, "scripts", "serve.sh"), Folder, port.ToString()}) With {.RedirectStandardOutput = True})
        Using client As New HttpClient()
            ' Polls the logon page up to 120 times, half a second apart, for about a minute in
            ' all. A refused connection surfaces as an AggregateException from Result and is
            ' ignored until the next try.
            For attempt As Integer = 1 To 120
                Try
                    If client.GetAsync(Url & "/logon.aspx").Result.StatusCode = HttpStatusCode.OK Then Exit Sub
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(500)
            Next
        End Using
        Throw New TimeoutException("The site did not start at " & Url)
    End Sub

    Public ReadOnly Property MailFolder As String
        Get
            Return Path.Combine(Folder, "App_Data", "mail")
        End Get
    End Property

    ''' <summary>Runs SQL on the site's database through the sqlite3 shell and returns what it prints.</summary>
    Public Function Sql(ByVal statement As String) As String
        ' The database path and the statement go in as separate arguments, so SQL with spaces and
        ' quotes needs no shell quoting. The shell prints one row per line with columns joined by
        ' "|", and tests compare against that text.
        Return Run("sqlite3", Path.Combine(Folder, "App_Data", "bulkpermissions.db"), statement)
    End Function

    ''' <summary>The text of every mail in the pickup folder.</summary>
    Public Function Mails() As List(Of String)
        ' The pickup folder appears only once a mail has been sent, so before that there are no
        ' mails.
        If Not Directory.Exists(MailFolder) Then Return New List(Of String)
        Return Directory.GetFiles(MailFolder).Select(Function(f) File.ReadAllText(f)).ToList()
    End Function

    Private Shared Function Run(ByVal program As String, ParamArray arguments() As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo(program, arguments) With {.RedirectStandardOutput = True})
            ' Output is read to the end before waiting, so a child that fills the pipe cannot
            ' block both processes.
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output.Trim()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kills the whole process tree, not just bash, because the script starts the web server
        ' and FastCGI host as children. The copied folder is deleted only after they have exited.
        Server.Kill(True)
        Server.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub

End Class

''' <summary>One browser session: keeps cookies, reads the page's HTML and posts its form back as a browser does.</summary>
Public Class Browser
    Public Const PagePath As String = "/admin/passwords/bulkpermissions.aspx"
    ''' <summary>An element's opening tag; attribute values may hold "&gt;", as the arrow buttons' ">>" does.</summary>
    Private Shared Function TagOf(ByVal element As String, Optional ByVal id As String = "") As String
        ' After the element name, each character is either neither ">" nor a quote or part of a
        ' whole quoted value. A ">" inside a quoted value therefore does not end the tag. With an
        ' id, an id attribute with exactly that value must appear among the attributes.
        Return "<" & element & "\b(?:[^>""]|""[^""]*"")*" & If(id = "", "", "\sid=""" & id & """(?:[^>""]|""[^""]*"")*") & ">"
    End Function

    Private ReadOnly Client As HttpClient
    Public Html As String = ""
    Public Response As HttpResponseMessage

    Public Sub New(ByVal site As Site, Optional ByVal userID As String = Nothing)
        ' Redirects are not followed, so tests can read Location. The cookie container keeps the
        ' session and sign-in cookies between requests. Signing in posts the user ID to the logon
        ' page with the page as ReturnUrl.
        Client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()}) With {.BaseAddress = New Uri(site.Url)}
        If userID IsNot Nothing Then Send(HttpMethod.Post, "/logon.aspx?ReturnUrl=" & PagePath, {New KeyValuePair(Of String, String)("UserID", userID)})
    End Sub

    Public ReadOnly Property Location As String
        Get
            ' Nothing when the last response had no Location header.
            Return Response.Headers.Location?.OriginalString
        End Get
    End Property

    Public Function Send(ByVal method As HttpMethod, ByVal path As String, Optional ByVal form As IEnumerable(Of KeyValuePair(Of String, String)) = Nothing) As HttpResponseMessage
        Dim request As New HttpRequestMessage(method, path)
        If form IsNot Nothing Then request.Content = New FormUrlEncodedContent(form)
        Response = Client.SendAsync(request).Result
        ' Html changes only on a 200, so after a redirect it still holds the last page shown.
        If Response.StatusCode = HttpStatusCode.OK Then Html = Response.Content.ReadAsStringAsync().Result
        Return Response
    End Function

    ''' <summary>Opens the page as an administrator's browser does; fails unless it answers 200.</summary>
    Public Function Open() As Browser
        Send(HttpMethod.Get, PagePath).EnsureSuccessStatusCode()
        Return Me
    End Function

    ''' <summary>
    ''' Posts the form as it stands, with changes as name/value pairs (a name given again selects several values; Nothing
    ''' posts none), raised by target: a submit or image button is clicked, any other control posts through __doPostBack.
    ''' </summary>
    Public Function PostBack(ByVal target As String, ParamArray changes() As String) As Browser
        Dim fields As List(Of KeyValuePair(Of String, String)) = FormFields()
        ' All named fields are removed in one pass before any are added in the next. A name given
        ' twice therefore keeps both values instead of the second pair wiping out the first.
        For i As Integer = 0 To changes.Length - 1 Step 2
            Dim name As String = changes(i)
            fields.RemoveAll(Function(f) f.Key = name)
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            If changes(i + 1) IsNot Nothing Then fields.Add(New KeyValuePair(Of String, String)(changes(i), changes(i + 1)))
        Next
        ' The target's opening tag decides how the post is raised. The hidden __EVENTTARGET field
        ' is always dropped first, then set again only for controls that post through script, as
        ' __doPostBack fills it.
        Dim button As Match = Regex.Match(Tag(target), "^<input\b.*\stype=""(submit|image)""")
        fields.RemoveAll(Function(f) f.Key = "__EVENTTARGET")
        If Not button.Success Then
            fields.Add(New KeyValuePair(Of String, String)("__EVENTTARGET", target))
        ElseIf button.Groups(1).Value = "image" Then
            ' An image button is recognised by its .x and .y keys, and the coordinates are only a
            ' click point.
            fields.Add(New KeyValuePair(Of String, String)(target & ".x", "5"))
            fields.Add(New KeyValuePair(Of String, String)(target & ".y", "5"))
        Else
            ' A submit button posts its own name with its value, as a browser posts the clicked
            ' button.
            fields.Add(New KeyValuePair(Of String, String)(target, Attribute(Tag(target), "value")))
        End If
        Send(HttpMethod.Post, PagePath, fields)
        Return Me
    End Function

    Private Function FormFields() As List(Of KeyValuePair(Of String, String))
        Dim fields As New List(Of KeyValuePair(Of String, String))
        For Each input As Match In Regex.Matches(Html, TagOf("input"))
            Dim name As String = Attribute(input.Value, "name")
            Dim type As String = If(Attribute(input.Value, "type"), "text")
            ' Unnamed inputs and disabled ones are skipped, as a browser does not post them. An
            ' input without a type is treated as text, the HTML default.
            If name Is Nothing OrElse input.Value.Contains("disabled=") Then Continue For
            ' Radios and checkboxes post only when checked. Buttons are never posted here, so only
            ' the clicked one is added by PostBack.
            If type = "hidden" OrElse type = "text" OrElse ((type = "radio" OrElse type = "checkbox") AndAlso input.Value.Contains("checked=")) Then
                fields.Add(New KeyValuePair(Of String, String)(name, If(Attribute(input.Value, "value"), "")))
            End If
        Next
        For Each list As Match In Regex.Matches(Html, "<select\b[^>]*name=""([^""]+)""[^>]*>.*?</select>", RegexOptions.Singleline)
            Dim chosen As List(Of Opt) = Options(list.Value).Where(Function(o) o.Selected).ToList()
            ' A select without a size attribute is a drop-down and posts its first option when
            ' nothing is selected. A list box with a size posts nothing in that case.
            If chosen.Count = 0 AndAlso Not list.Value.Contains("size=") Then chosen = Options(list.Value).Take(1).ToList()
            fields.AddRange(chosen.Select(Function(o) New KeyValuePair(Of String, String)(list.Groups(1).Value, o.Value)))
        Next
        For Each area As Match In Regex.Matches(Html, "<textarea\b[^>]*name=""([^""]+)""[^>]*>(.*?)</textarea>", RegexOptions.Singleline)
            ' Leading line breaks are trimmed, as a browser drops the newline written right after
            ' the opening textarea tag.
            fields.Add(New KeyValuePair(Of String, String)(area.Groups(1).Value, WebUtility.HtmlDecode(area.Groups(2).Value).TrimStart(ControlChars.Cr, ControlChars.Lf)))
        Next
        Return fields
    End Function

    Public Class Opt
        Public Value, Text, Title As String
        Public Selected, Disabled As Boolean
    End Class

    ''' <summary>The options of the select with this id, or of a select's own HTML.</summary>
    Public Function Options(ByVal idOrHtml As String) As List(Of Opt)
        ' Text starting with "<" is taken as the select's own HTML, which is how FormFields passes
        ' each select. Otherwise the select is found by id, and a missing id gives an empty list.
        Dim list As String = If(idOrHtml.StartsWith("<"), idOrHtml, Regex.Match(Html, "<select\b[^>]*id=""" & idOrHtml & """.*?</select>", RegexOptions.Singleline).Value)
        ' Selected and Disabled are true when the option's opening tag has that attribute. The
        ' text is decoded and trimmed.
        Return Regex.Matches(list, "<option\b([^>]*)>(.*?)</option>", RegexOptions.Singleline).Select(Function(o) New Opt With {
            .Value = Attribute(o.Value, "value"), .Title = Attribute(o.Value, "title"),
            .Text = WebUtility.HtmlDecode(o.Groups(2).Value).Trim(),
            .Selected = o.Groups(1).Value.Contains("selected="), .Disabled = o.Groups(1).Value.Contains("disabled=")}).ToList()
    End Function

    Public Function Texts(ByVal id As String) As List(Of String)
        Return Options(id).Select(Function(o) o.Text).ToList()
    End Function

    Public Function Value(ByVal id As String, ByVal text As String) As String
        ' Throws when no option shows that exact text, which fails the calling test there.
        Return Options(id).First(Function(o) o.Text = text).Value
    End Function

    ''' <summary>The opening tag of the element with this id.</summary>
    Public Function Tag(ByVal id As String) As String
        ' An empty string when no element has the id, so a Contains check on it fails.
        Return Regex.Match(Html, TagOf("\w+", id)).Value
    End Function

    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        ' The whitespace required before the name keeps it from matching the end of a longer
        ' attribute name. Nothing, rather than an empty string, means the attribute is absent.
        Dim m As Match = Regex.Match(tag, "\s" & name & "=""([^""]*)""")
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function
End Class
