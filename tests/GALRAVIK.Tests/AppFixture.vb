Imports System.Data
Imports System.Configuration
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>Starts the program through ./start.sh on a free port with a fresh database, and stops it.</summary>
Public Class AppFixture
    Implements IDisposable
    Private ReadOnly server As Process
    ''' <summary>
    ''' A Guid in the file name gives each fixture its own database. The path reaches start.sh as
    ''' RENROLIO_DB, and Dispose deletes the file.
    ''' </summary>
    Private ReadOnly database As String = Path.Combine(Path.GetTempPath(), "galravik-" & Guid.NewGuid().ToString("N") & ".db")
    Public ReadOnly BaseUrl As String

    Public Sub New()
        ' Outside a web host, Mono's System.Web puts its own configuration in place the first time it
        ' starts (a page made, or Entity Framework looking for ASP.NET); the test's configuration stays.
        Dim field = GetType(ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Dim saved = field.GetValue(Nothing)
        Call New System.Web.UI.Page().ToString()
        field.SetValue(Nothing, saved)
        ' Binding to port 0 lets the system pick a free loopback port. The listener is stopped at
        ' once so that the server started by start.sh can bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        BaseUrl = "http://127.0.0.1:" & port
        Dim root = AppDomain.CurrentDomain.BaseDirectory
        ' This walks up from the output directory until it reaches the folder holding start.sh.
        ' TrimEnd is needed because BaseDirectory ends in a slash: "/r/tests/bin/" becomes
        ' "/r/tests/bin" and then "/r/tests", where a slash left on the end would give the same
        ' folder back.
        While Not File.Exists(Path.Combine(root, "start.sh"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        End While
        Dim info As New ProcessStartInfo("bash", Path.Combine(root, "start.sh")) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        info.EnvironmentVariables("PORT") = port.ToString()
        info.EnvironmentVariables("RENROLIO_DB") = database
        server = Process.Start(info)
        ' Reading both streams asynchronously keeps the pipes drained, so the server cannot stall
        ' on a full output buffer.
        server.BeginOutputReadLine()
        server.BeginErrorReadLine()
        Dim client = NewClient()
        ' This polls up to 240 times, one second apart. A refused connection arrives as an
        ' AggregateException from Result and is ignored, and any status other than OK is also
        ' tried again.
        For i = 1 To 240
            Try
                If client.GetAsync(BaseUrl & "/Default.aspx").Result.StatusCode = HttpStatusCode.OK Then Return
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(1000)
        Next
        Throw New TimeoutException("start.sh did not serve " & BaseUrl)
    End Sub

    Public Function NewClient() As HttpClient
        ' Each client has its own cookie jar, so each client is a separate session. Redirects are
        ' not followed, so tests can see a 302 and its Location.
        Return New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer(), .AllowAutoRedirect = False}) With {.Timeout = TimeSpan.FromMinutes(3)}
    End Function

    Public Function GetPage(client As HttpClient, url As String) As String
        Return client.GetStringAsync(BaseUrl & url).Result
    End Function

    ''' <summary>Posts a form back with every input the page rendered, changed by fields.</summary>
    Public Function PostBack(client As HttpClient, url As String, html As String, fields As Dictionary(Of String, String)) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(html, "<input[^>]*>")
            Dim name = Regex.Match(m.Value, "name=""([^""]*)""").Groups(1).Value
            Dim type = Regex.Match(m.Value, "type=""([^""]*)""").Groups(1).Value
            ' Submit buttons and checkboxes are left out, so only a button named in fields counts
            ' as clicked and no box is sent as checked. Values are HTML-decoded because the page
            ' renders them encoded.
            If name <> "" AndAlso type <> "submit" AndAlso type <> "checkbox" Then form(name) = WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
        For Each m As Match In Regex.Matches(html, "<select[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim selected = Regex.Match(m.Groups(2).Value, "<option[^>]*selected=""selected""[^>]*value=""([^""]*)""")
            ' With no option marked selected="selected" ahead of its value attribute, the first
            ' option is sent, as a browser would.
            If Not selected.Success Then selected = Regex.Match(m.Groups(2).Value, "<option[^>]*value=""([^""]*)""")
            If selected.Success Then form(m.Groups(1).Value) = WebUtility.HtmlDecode(selected.Groups(1).Value)
        Next
        For Each pair In fields
            ' Given fields are applied last, so they override what the page rendered. Their keys
            ' are the rendered names, such as ctl00$MainContent$UserName.
            form(pair.Key) = pair.Value
        Next
        Return client.PostAsync(BaseUrl & url, New FormUrlEncodedContent(form)).Result
    End Function

    Public Const Password = "Galravik1!"

    ''' <summary>Posts the login form; the client keeps the cookie.</summary>
    Public Function SignIn(client As HttpClient, user As String, Optional password As String = Password) As HttpResponseMessage
        ' The GET first fetches the page's hidden inputs and any cookies. Naming LogInButton with
        ' any value makes WebForms raise that button's click.
        Return PostBack(client, "/Account/Login", GetPage(client, "/Account/Login"), New Dictionary(Of String, String) From {
            {"ctl00$MainContent$UserName", user}, {"ctl00$MainContent$Password", password}, {"ctl00$MainContent$LogInButton", "x"}})
    End Function

    ''' <summary>Runs one statement of the test's own on the database the program uses.</summary>
    Public Sub Sql(statement As String)
        ' The connection string comes from the test's own configuration, which the constructor
        ' keeps in place.
        Using con As New SqlClient.SqlConnection(ConfigurationManager.ConnectionStrings("MelriNex_TI").ConnectionString)
            con.Open()
            Call New SqlClient.SqlCommand(statement, con).ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' SIGTERM goes to the bash process running start.sh. The fixture then waits up to 30
        ' seconds for it before deleting the database file.
        Process.Start("kill", "-TERM " & server.Id).WaitForExit()
        server.WaitForExit(30000)
        File.Delete(database)
    End Sub
End Class

<CollectionDefinition("app")>
Public Class AppCollection
    Implements ICollectionFixture(Of AppFixture)
End Class
