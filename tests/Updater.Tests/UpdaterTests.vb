''' <summary>
''' Checks the updater's form, how its progress bar draws, and a whole update run. The form and bar
''' tests run in process and read the bar's pixels through BlueColumns. The update test starts
''' UpdateServer and Updater.exe under mono through Mono, and points the updater at the server with
''' http_proxy. It runs the updater twice in order: first with nothing served, so the download fails
''' and the files stay; then with the new version served, so it is fetched, started and cleaned up
''' after.
''' </summary>
Public Class UpdaterTests

    <Fact>
    Public Sub FormIsMadeWithItsPictureIconAndMarqueeBar()
        Using form As New Form1
            Assert.NotNull(CType(form.Controls("PictureBox1"), PictureBox).BackgroundImage)
            Assert.NotNull(form.Icon)
            Assert.Equal(ProgressBarStyle.Marquee, form.Controls.OfType(Of NewProgressBar)().Single().Style)
        End Using
    End Sub

    <Fact>
    Public Sub WithoutTheMarkerItShowsTheMessageAndClosesAndDownloadsNothing()
        ' A listener that never accepts stands in as the web proxy, so any download attempt would
        ' show up as a pending connection.
        Dim proxy As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        proxy.Start()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", CType(proxy.LocalEndpoint, Net.IPEndPoint).Port)
        Dim form As New Form1
        Dim boxes As New List(Of String)
        Dim ticks = 0
        ' Every 300 ms the timer closes each open form other than the main one and logs its type
        ' name. After 20 ticks (about 6 s) it also closes the main form, so the run cannot hang.
        Using dismiss As New Timer With {.Interval = 300, .Enabled = True}
            AddHandler dismiss.Tick, Sub()
                                         ticks += 1
                                         For Each open In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot form OrElse ticks > 20).ToList()
                                             boxes.Add(open.GetType().Name)
                                             open.Close()
                                         Next
                                     End Sub
            Application.Run(form)
        End Using
        ' Exactly one message box, and no forced close of Form1 in the list, means the form showed
        ' its message and then closed by itself.
        Assert.Equal({"MessageBoxForm"}, boxes)
        Assert.False(proxy.Pending())
        proxy.Stop()
    End Sub

    <Fact>
    Public Sub MarqueeMovesRightAndComesRoundAgain()
        Using bar As New NewProgressBar With {.Size = New Size(50, 10), .Style = ProgressBarStyle.Marquee, .MarqueeWidth = 10, .MarqueeIncrement = 10, .MarqueeAnimationSpeed = 50,
                                              .Color1 = Color.Blue, .Color2 = Color.Blue, .Color3 = Color.Blue}
            Dim lefts As New List(Of Integer)
            Dim watch = Stopwatch.StartNew()
            ' The loop pumps messages so the marquee timer can run, and stops after 7 distinct
            ' left edges or 5 s.
            Do While lefts.Count < 7 AndAlso watch.ElapsedMilliseconds < 5000
                Application.DoEvents()
                Dim blue = BlueColumns(bar)
                If blue.Any() AndAlso (lefts.Count = 0 OrElse lefts.Last() <> blue.Min()) Then lefts.Add(blue.Min())
            Loop
            ' The marquee is 10 wide and steps 10 on a 50-wide bar, so its left edge goes 10, 20,
            ' 30, 40. The next step reaches 50, the bar's width, so it starts again at 0.
            Assert.Equal({10, 20, 30, 40, 0, 10, 20}, lefts)
        End Using
    End Sub

    <Fact>
    Public Sub BlocksStyleFillsTheValuesShareOfTheBar()
        Using bar As New NewProgressBar With {.Size = New Size(200, 20), .Style = ProgressBarStyle.Blocks, .Value = 50,
                                              .Color1 = Color.Blue, .Color2 = Color.Blue, .Color3 = Color.Blue}
            ' Value 50 fills columns 2 through 97: 96 columns, starting 2 pixels in from the left
            ' edge.
            Assert.Equal(Enumerable.Range(2, 96), BlueColumns(bar))
        End Using
    End Sub

    <Fact>
    Public Sub UpdateDownloadsAndStartsTheNewVersionThenRemovesTheMarkerAndData()
        Dim built = AppDomain.CurrentDomain.BaseDirectory
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim served = Path.Combine(folder, "www", "Release", "UPDATE", "UPDATE_VERSION.exe")
        Directory.CreateDirectory(Path.GetDirectoryName(served))
        Dim app = Directory.CreateDirectory(Path.Combine(folder, "app")).FullName
        ' Only Updater.exe, its companion files and the System libraries are copied, giving mono
        ' what it needs to run the updater from the app folder.
        For Each file In Directory.GetFiles(built, "Updater.exe*").Concat(Directory.GetFiles(built, "System.*.dll"))
            IO.File.Copy(file, Path.Combine(app, Path.GetFileName(file)))
        Next
        ' Cid.updater is the marker, CidUpdater.exe is the file the download replaces, and data is
        ' what a finished update deletes.
        For Each name In {"Cid.updater", "CidUpdater.exe", "data"}
            File.WriteAllText(Path.Combine(app, name), "old")
        Next
        ' Binding port 0 and then releasing it yields a port that was free a moment ago, which the
        ' server is then given.
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port.ToString()
        free.Stop()
        Dim server = Mono(built, "", "UpdateServer.exe", Path.Combine(folder, "www"), port)
        Dim updater As Process = Nothing
        Try
            ' The server's first output line is its "Serving" notice, so reading it shows the
            ' listener has started.
            Assert.True(server.StandardOutput.ReadLineAsync().Wait(10000))
            ' Not served yet: the download fails, so the marker and data stay for the next try
            updater = Mono(app, "http://127.0.0.1:" & port & "/", "Updater.exe")
            Assert.True(updater.WaitForExit(60000))
            Assert.True(File.Exists(Path.Combine(app, "Cid.updater")))
            Assert.True(File.Exists(Path.Combine(app, "data")))
            File.Copy(Path.Combine(built, "UPDATE_VERSION.exe"), served)
            updater = Mono(app, "http://127.0.0.1:" & port & "/", "Updater.exe")
            Assert.True(updater.WaitForExit(60000))
            ' The started new version writes to the updater's redirected output, so its message is
            ' read here.
            Dim output = updater.StandardOutput.ReadToEndAsync()
            Assert.True(output.Wait(10000))
            Assert.Contains("New version started", output.Result)
            Assert.Equal(File.ReadAllBytes(served), File.ReadAllBytes(Path.Combine(app, "CidUpdater.exe")))
            Assert.False(File.Exists(Path.Combine(app, "Cid.updater")))
            Assert.False(File.Exists(Path.Combine(app, "data")))
        Finally
            server.Kill()
            If updater IsNot Nothing AndAlso Not updater.HasExited Then updater.Kill()
        End Try
    End Sub

    ''' <summary>
    ''' Starts a program under mono in the given folder with its output redirected. An empty proxy
    ''' leaves the server without one.
    ''' </summary>
    Private Shared Function Mono(folder As String, proxy As String, ParamArray args As String()) As Process
        Dim start As New ProcessStartInfo("mono", String.Join(" ", args)) With {.WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardOutput = True}
        ' MONO_IOMAP=all lets Mono match file paths regardless of letter case and separator style.
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        start.EnvironmentVariables("http_proxy") = proxy
        Return Process.Start(start)
    End Function

    ''' <summary>
    ''' Returns, in ascending order, each x on the bar's middle row whose drawn pixel is strongly
    ''' blue. The tests use this list to find where the fill or the marquee sits.
    ''' </summary>
    Private Shared Function BlueColumns(bar As NewProgressBar) As List(Of Integer)
        Using picture As New Bitmap(bar.Width, bar.Height)
            bar.DrawToBitmap(picture, New Rectangle(0, 0, bar.Width, bar.Height))
            Return Enumerable.Range(0, bar.Width).Where(Function(x)
                                                            Dim pixel = picture.GetPixel(x, bar.Height \ 2)
                                                            Return pixel.B > 200 AndAlso pixel.R < 100
                                                        End Function).ToList()
        End Using
    End Function

End Class
