''' <summary>
''' Tests the download window against a local HTTP server, which the shared constructor starts once
''' and which serves a fixed 300000-byte payload. Each test runs a window with Application.Run. That
''' call blocks until the window closes, and the test then checks the cache files, the pending-job
''' setting, the labels or the colours. Served is shared by all tests, so a path beginning with
''' /error fails only on its first request in the process.
''' </summary>
Public Class DownloadTests
    ''' <summary>
    ''' Data.Length must stay a multiple of 10000, because Answer always writes whole 10000-byte
    ''' pieces.
    ''' </summary>
    Shared ReadOnly Data As Byte() = Enumerable.Range(0, 300000).Select(Function(i) CByte(i Mod 251)).ToArray()
    Shared ReadOnly Cache As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "Playtroy", "Cache")
    Shared ReadOnly Listener As New HttpListener
    Shared ReadOnly Served As New HashSet(Of String)

    Shared Sub New()
        ' Port 0 lets the OS pick a free port. The probe is stopped so that HttpListener can bind
        ' that port.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Listener.Prefixes.Add("http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/")
        probe.Stop()
        Listener.Start()
        ' The thread is a background thread, so it does not keep the test process alive. Each
        ' request goes to the thread pool, so a slow response does not hold up the others.
        Dim server As New Thread(Sub()
                                     Do
                                         Dim c = Listener.GetContext()
                                         ThreadPool.QueueUserWorkItem(Sub(state) Answer(c))
                                     Loop
                                 End Sub) With {.IsBackground = True}
        server.Start()
    End Sub

    ''' <summary>
    ''' Sends Data in 10000-byte pieces: /slow... pauses 100 ms between them, /error... answers 500 the first time, /missing... always 404.
    ''' </summary>
    Shared Sub Answer(c As HttpListenerContext)
        Dim name = c.Request.Url.AbsolutePath
        Dim first As Boolean
        ' Handlers run at the same time, so the set is locked. Add returns True only the first
        ' time a path is seen.
        SyncLock Served
            first = Served.Add(name)
        End SyncLock
        Try
            If name.StartsWith("/missing") Then
                c.Response.StatusCode = 404
            ElseIf name.StartsWith("/error") AndAlso first Then
                c.Response.StatusCode = 500
            Else
                c.Response.ContentLength64 = Data.Length
                ' i runs over 0, 10000, ..., 290000, which gives 30 writes. For /slow the pauses
                ' add up to about 3 seconds.
                For i = 0 To Data.Length - 1 Step 10000
                    c.Response.OutputStream.Write(Data, i, 10000)
                    If name.StartsWith("/slow") Then Thread.Sleep(100)
                Next
            End If
            ' The empty Catch swallows write errors, such as a client dropping the connection
            ' partway through.
            c.Response.Close()
        Catch ex As Exception
        End Try
    End Sub

    Shared Function Url(name As String) As String
        ' The prefix ends in "/", so names are passed without a leading slash.
        Return Listener.Prefixes.First() & name
    End Function

    ''' <summary>
    ''' The form is returned after it has closed, so the tests check its final state.
    ''' </summary>
    Shared Function Run(name As String) As frmDownload
        Dim form As New frmDownload(Url(name))
        Application.Run(form)
        Return form
    End Function

    <Fact>
    Sub MainDownloadsEachUrlIntoANewCache()
        ' The cache is cleared first, so the files read below can only come from this run.
        If Directory.Exists(Cache) Then Directory.Delete(Cache, True)
        Program.Main({Url("one.bin"), Url("two.bin")})
        For Each name In {"one.bin", "two.bin"}
            Assert.Equal(Data, File.ReadAllBytes(Path.Combine(Cache, name)))
            Assert.DoesNotContain(Url(name), Playtroy.My.Settings.pendingDownloadjobs.Cast(Of String))
        Next
    End Sub

    <Fact>
    Sub WindowShowsTheNameAndTheFullBar()
        Dim form = Run("shown.bin")
        Assert.Equal("Downloading shown.bin ...", form.Label2.Text)
        ' The character classes accept either separator in the numbers.
        Assert.Matches("^100% \| [\d.,]+ KB downloaded out of [\d.,]+ KB\.$", form.Label1.Text)
        Assert.Equal(300, form.PictureBox1.Width)
    End Sub

    <Fact>
    Sub ErrorIsRetriedAndAPersistentOneClosesTheWindow()
        ' The first request gets a 500, so a complete file here means the window retried.
        Run("error.bin")
        Assert.Equal(Data, File.ReadAllBytes(Path.Combine(Cache, "error.bin")))
        ' The server answers 404 every time, so this test finishes only if the window closes by
        ' itself.
        Run("missing.bin")
    End Sub

    <Fact>
    Sub ClosingTheWindowCancelsTheDownload()
        Dim form As New frmDownload(Url("slow.bin"))
        Playtroy.My.Settings.pendingDownloadjobs.Add(form.urlLocation)
        ' The window closes on the first progress event, which interrupts the 3-second slow
        ' transfer.
        AddHandler form.webC.DownloadProgressChanged, Sub() form.Close()
        Application.Run(form)
        ' The wait outlasts the slow transfer, so an uncancelled download would have had time to
        ' finish and fail the size check.
        Thread.Sleep(4000)
        Assert.Contains(form.urlLocation, Playtroy.My.Settings.pendingDownloadjobs.Cast(Of String))
        Assert.True(New FileInfo(form.fileLocation).Length < Data.Length)
    End Sub

    <Fact>
    Sub ColoursFollowTheSettingsAndTheirChanges()
        Dim settings = Playtroy.My.Settings
        ' The expected panel colour is not the setting itself: (250, 8, 255) is expected as (240,
        ' 8, 245), and later (250, 20, 0) as (250, 30, 10).
        settings.BackColor = Color.FromArgb(250, 8, 255)
        settings.Style = Color.Blue
        Dim form As New frmDownload(Url("slow-colours.bin"))
        Dim atLoad As Color() = Nothing
        AddHandler form.Shown, Sub()
                                   atLoad = {form.ForeColor, form.Panel1.BackColor, form.PictureBox1.BackColor}
                                   settings.BackColor = Color.FromArgb(250, 20, 0)
                                   ' The Tick handler is attached only after the settings change,
                                   ' so the form can react to the change before it closes.
                                   AddHandler form.Timer1.Tick, Sub() form.Close()
                               End Sub
        Application.Run(form)
        Assert.Equal({Color.Black, Color.FromArgb(240, 8, 245), Color.Blue}, atLoad)
        Assert.Equal({Color.White, Color.FromArgb(250, 30, 10)}, {form.ForeColor, form.Panel1.BackColor})
    End Sub
End Class
