Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Serves the site as the README's start command does: start.sh, with its web.config, nginx and
''' Mono's FastCGI server, on free local ports. Stopping the script ends both servers.
''' </summary>
Public Class Site
    Implements IDisposable

    Public ReadOnly Client As New HttpClient()
    Private ReadOnly server As Process

    Public Sub New()
        ' Walks up from the test output directory through its parents until it reaches the
        ' directory that holds start.sh.
        Dim root As String = AppContext.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "start.sh"))
            root = Path.GetDirectoryName(root)
        Loop
        Dim start As New ProcessStartInfo("bash", Path.Combine(root, "start.sh"))
        ' Two separate free ports go to the script through its environment: PORT is the one the
        ' client calls, and FASTCGI_PORT is the second server's.
        Dim port As Integer = FreePort()
        start.Environment("PORT") = port.ToString()
        start.Environment("FASTCGI_PORT") = FreePort().ToString()
        server = Process.Start(start)
        Client.BaseAddress = New Uri("http://127.0.0.1:" & port & "/admin/remotesessions/installgateway.aspx")
        ' Polls the page every 500 ms for up to 60 seconds. A refused connection surfaces from
        ' .Result as an AggregateException, which is swallowed only before the deadline. If the
        ' page keeps answering with an error status, the loop simply ends at the deadline.
        Dim deadline As DateTime = DateTime.Now.AddSeconds(60)
        Do
            Threading.Thread.Sleep(500)
            Try
                If Client.GetAsync("").Result.IsSuccessStatusCode Then Exit Do
            Catch ex As AggregateException When DateTime.Now < deadline
            End Try
        Loop Until DateTime.Now > deadline
    End Sub

    Private Shared Function FreePort() As Integer
        ' Binding to port 0 makes the OS choose an unused port, which is read back and then
        ' released so the script can bind it.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    Public Function Post(ByVal fields As Dictionary(Of String, String)) As HttpResponseMessage
        ' Posts the fields form-urlencoded to the page address itself and blocks on the result.
        Return Client.PostAsync("", New FormUrlEncodedContent(fields)).Result
    End Function

    ''' <summary>The form fields of a fresh GET, as a browser would post them back.</summary>
    Public Function PostBackFields() As Dictionary(Of String, String)
        Dim page As String = Client.GetStringAsync("").Result
        ' These event fields mirror the link's __doPostBack('InstallGateway','') call, so the
        ' server treats the post as a click on that link.
        Dim fields As New Dictionary(Of String, String) From {{"__EVENTTARGET", "InstallGateway"}, {"__EVENTARGUMENT", ""}}
        For Each name As String In {"__VIEWSTATE", "__EVENTVALIDATION"}
            ' Copies each hidden field's value from the fresh page, so the post carries the view
            ' state and event validation the server just issued.
            fields(name) = Regex.Match(page, "id=""" & name & """ value=""([^""]*)""").Groups(1).Value
        Next
        Return fields
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Sends SIGTERM to the bash process running start.sh, waits for kill to finish, then gives
        ' the script up to 20 seconds to exit.
        Process.Start("kill", "-TERM " & server.Id).WaitForExit()
        server.WaitForExit(20000)
    End Sub
End Class

''' <summary>
''' As a class fixture, one Site is started before these tests and shared by all three, then
''' disposed after the last one.
''' </summary>
Public Class InstallGatewayPageTests
    Implements IClassFixture(Of Site)

    Private Const Title As String = "Install Browser Based Remote Session Launcher Gateway"
    Private ReadOnly site As Site

    Public Sub New(ByVal site As Site)
        Me.site = site
    End Sub

    <Fact>
    Public Sub ViewThePage()
        Dim response As HttpResponseMessage = site.Client.GetAsync("").Result
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        ' Decoding entities lets the assertions below match text and URLs literally.
        Dim page As String = WebUtility.HtmlDecode(response.Content.ReadAsStringAsync().Result)
        Assert.Contains(Title, page)
        ' The link must both open the guide client-side through onclick and post back through
        ' href.
        Assert.Matches("<a id=""InstallGateway"" [^>]*onclick=""DownloadInstallGuide\(\);"" href=""javascript:__doPostBack\('InstallGateway',''\)""", page)
        Assert.Matches("function DownloadInstallGuide\(\) {\s*var win = window.open\('https://docs.example/downloads/version8/[^']*Install_Guide.pdf', '_blank'\);", page)
        Assert.Contains("<link href=""../../App_Themes/stylesheet-8000.css"" rel=""stylesheet""", page)
        Assert.Contains("<link href=""../../App_Themes/Menu.Metro.css"" rel=""stylesheet""", page)
        Assert.Contains("<img id=""Image2"" src=""../../images/black-credentials-16.png""", page)
        Assert.Matches("id=""__VIEWSTATE"" value=""[^""]+""", page)
        Assert.Matches("id=""__EVENTVALIDATION"" value=""[^""]+""", page)
    End Sub

    <Fact>
    Public Sub InstallGatewayLinkPostsBack()
        Dim response As HttpResponseMessage = site.Post(site.PostBackFields())
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Assert.Contains(Title, response.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub PostBackRefusesTamperedViewStateAndMarkup()
        Dim tampered As Dictionary(Of String, String) = site.PostBackFields()
        Dim viewState As String = tampered("__VIEWSTATE")
        ' Changes the character at index 20 to a different one: an 'A' becomes 'B', and anything
        ' else becomes 'A', so the value always differs from what the server issued.
        tampered("__VIEWSTATE") = viewState.Substring(0, 20) & If(viewState(20) = "A"c, "B", "A") & viewState.Substring(21)
        Dim withMarkup As Dictionary(Of String, String) = site.PostBackFields()
        ' An otherwise valid postback that only adds a field containing script markup.
        withMarkup("comment") = "<script>alert(1)</script>"
        For Each fields As Dictionary(Of String, String) In {tampered, withMarkup}
            Dim response As HttpResponseMessage = site.Post(fields)
            ' Both posts must fail with a server error, and the page's content, checked through
            ' its title, must not be rendered.
            Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode)
            Assert.DoesNotContain(Title, response.Content.ReadAsStringAsync().Result)
        Next
    End Sub
End Class
