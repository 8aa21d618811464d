''' <summary>The site as start.sh builds and serves it, on a free port, for the tests of one class.</summary>
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Chosen once per fixture, before the server starts, and handed to start.sh through the PORT
    ''' environment variable.
    ''' </summary>
    Public ReadOnly Port As Integer = FreePort()
    Private ReadOnly Server As Process
    Public ReadOnly Client As New HttpClient()

    Public Sub New()
        Dim root = AppContext.BaseDirectory
        ' Walks up from the test output directory until it holds start.sh; TrimEnd drops a
        ' trailing slash so that GetDirectoryName yields the parent and not the same directory.
        Do Until IO.File.Exists(IO.Path.Combine(root, "start.sh"))
            root = IO.Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Dim start As New ProcessStartInfo("bash", IO.Path.Combine(root, "start.sh"))
        start.Environment("PORT") = Port.ToString()
        Server = Process.Start(start)
        ' Polls the page once a second, up to 180 times (about three minutes); refused connections
        ' surface from Result as AggregateException and are swallowed so polling goes on.
        For i = 1 To 180
            Try
                If Client.GetAsync(Page("", "")).Result.IsSuccessStatusCode Then Return
            Catch ex As AggregateException
            End Try
            Threading.Thread.Sleep(1000)
        Next
        ' A throwing constructor leaves no fixture for the caller to dispose, so the server is
        ' stopped here before the timeout is raised.
        Dispose()
        Throw New TimeoutException("The site did not start.")
    End Sub

    Public Function Page(ByVal url As String, ByVal id As String) As String
        ' Only url is escaped; id goes in as given, so tests pass ids that need no escaping.
        Return $"http://127.0.0.1:{Port}/WebComponent/Blazor/BlazorASPX.aspx?url={Uri.EscapeDataString(url)}&id={id}"
    End Function

    Public Shared Function FreePort() As Integer
        ' Port 0 lets the system pick a free loopback port, which is read back from the bound
        ' endpoint and then released.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kill(True) ends the whole process tree, including what bash started.
        Server.Kill(True)
        Server.WaitForExit()
    End Sub
End Class

''' <summary>
''' One Site, and so one server, is shared by every test in this class.
''' </summary>
Public Class PageTests
    Implements IClassFixture(Of Site)

    Private ReadOnly Site As Site

    Public Sub New(ByVal site As Site)
        Me.Site = site
    End Sub

    <Fact>
    Public Sub PageFramesTheAppAndNamesTheHostingComponent()
        Dim html = Site.Client.GetStringAsync(Site.Page("http://127.0.0.1:9/app", "component7")).Result
        Assert.Contains("<!DOCTYPE html>" & vbCrLf & "<html lang=""pt"">", html)
        ' The src value is unquoted and ends at a line break.
        Assert.Contains("src=http://127.0.0.1:9/app" & vbCrLf, html)
        Assert.Contains("VWG.Events.CreateEvent(""component7"", ""BlazorJsEvent"")", html)
    End Sub

    <Fact>
    Public Sub DangerousQueryValueIsRefused()
        ' EscapeDataString still decodes to <script> on the server, where request validation
        ' answers with a 500 naming HttpRequestValidationException.
        Dim response = Site.Client.GetAsync(Site.Page("<script>", "component7")).Result
        Assert.Equal(HttpStatusCode.InternalServerError, response.StatusCode)
        Assert.Contains("HttpRequestValidationException", response.Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub MessagesOfTheFrameAloneAreRaisedOnTheHostingComponent()
        ' Stands in for the framed app: it posts "one" and "two" to its parent, and its nested
        ' frame posts "nested" to top.
        Dim app As New HttpListener()
        Dim appUrl = $"http://127.0.0.1:{Site.FreePort()}/"
        app.Prefixes.Add(appUrl)
        app.Start()
        ' GetContext throws once app.Stop runs, which ends this loop.
        Task.Run(Sub()
                     Do
                         Dim context = app.GetContext()
                         Dim body = Text.Encoding.UTF8.GetBytes("<script>parent.postMessage(""one"", ""*""); parent.postMessage(""two"", ""*"");</script>" &
                                                                "<iframe srcdoc=""<script>top.postMessage('nested', '*')</script>""></iframe>")
                         context.Response.OutputStream.Write(body, 0, body.Length)
                         context.Response.Close()
                     Loop
                 End Sub)
        Dim browser As New ProcessStartInfo("chromium") With {.RedirectStandardError = True, .RedirectStandardOutput = True}
        For Each arg In {"--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run", "--disable-background-networking",
                         "--disable-component-update", "--disable-sync", "--user-data-dir=" & IO.Directory.CreateTempSubdirectory().FullName,
                         "--enable-logging=stderr", "--v=0", "--virtual-time-budget=3000", "--dump-dom", Site.Page(appUrl, "component7")}
            browser.ArgumentList.Add(arg)
        Next
        Dim chromium = Process.Start(browser)
        ' Drains stdout so the DOM dump cannot fill its pipe and stall the browser while stderr is
        ' read.
        chromium.StandardOutput.ReadToEndAsync()
        Dim log = chromium.StandardError.ReadToEnd()
        chromium.WaitForExit()
        app.Stop()
        ' Only "one" and "two" are expected, in order, so the nested frame's message must not be
        ' raised.
        Dim raised = Regex.Matches(log, "VWG event (\{.*\})"", source").Select(Function(m) m.Groups(1).Value)
        Assert.Equal({"{""id"":""component7"",""type"":""BlazorJsEvent"",""attributes"":{""message"":""one""}}",
                      "{""id"":""component7"",""type"":""BlazorJsEvent"",""attributes"":{""message"":""two""}}"}, raised)
    End Sub
End Class
