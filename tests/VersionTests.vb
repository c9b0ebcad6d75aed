Imports System.Net

''' <summary>
''' xUnit disposes each test instance, which stops any server a test started.
''' </summary>
Public Class VersionTests
    Implements IDisposable
    ''' <summary>
    ''' Maps a request's absolute path to its body; tests may change entries after Serve, and the
    ''' server thread reads them on each request.
    ''' </summary>
    Private ReadOnly files As New Dictionary(Of String, String)
    Private http As HttpListener
    Private server As Threading.Thread
    ''' <summary>
    ''' Set before the listener is closed, so the serving loop ends instead of waiting again.
    ''' </summary>
    Private stopping As Boolean

    ''' <summary>Serves files (path → text, others 404) on a free port of 127.0.0.1 and returns its URL.</summary>
    Private Function Serve() As String
        ' Binding to port 0 lets the system pick a free port; it is read and released at once so
        ' HttpListener can claim it.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim url As String = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        http = New HttpListener()
        http.Prefixes.Add(url)
        http.Start()
        server = New Threading.Thread(AddressOf Answer)
        server.Start()
        Return url
    End Function

    ''' <summary>
    ''' Runs on its own thread, answering one request per pass: a known path gets 200 with its text,
    ''' any other gets 404 with an empty body.
    ''' </summary>
    Private Sub Answer()
        While Not stopping
            Try
                ' Blocks until a request comes; once the listener is closed this throws, the catch
                ' swallows it and the loop sees stopping.
                Dim c As HttpListenerContext = http.GetContext()
                Dim body As String = Nothing
                files.TryGetValue(c.Request.Url.AbsolutePath, body)
                c.Response.StatusCode = If(body Is Nothing, 404, 200)
                Dim b() As Byte = Text.Encoding.UTF8.GetBytes(If(body, ""))
                c.Response.OutputStream.Write(b, 0, b.Length)
                c.Response.Close()
            Catch
            End Try
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Tests that never call Serve have no listener or thread to stop.
        If http Is Nothing Then Return
        stopping = True
        http.Close()
        ' Waits for the serving thread to leave its loop before the next test runs.
        server.Join()
    End Sub

    <Fact>
    Public Sub Check_now_shows_a_newer_version_with_links_and_the_same_version_as_latest()
        Dim frm As Form1 = StartMain(NewFolder())
        Try
            frm.TabControl1.SelectedTab = frm.TabPage5
            frm.TextBox25.Text = Serve()
            ' Fields are program name, stage, version, home URL and info URL; 1.13 is reported as
            ' newer, and the same line with 1.12 below is reported as the latest.
            files("/version.txt") = "AutoLogGetter,stage,1.13,http://home.example/,http://info.example/"
            ClickOn(frm.Button18)
            Assert.Equal("最新バージョンVersion1.13があります", frm.Label20.Text)
            Assert.True(frm.LinkLabel4.Visible AndAlso frm.LinkLabel5.Visible)
            Assert.Equal({"http://home.example/", "http://info.example/"}, {frm.LinkLabel4.Text, frm.LinkLabel5.Text})

            files("/version.txt") = "AutoLogGetter,stage,1.12,http://home.example/,http://info.example/"
            ClickOn(frm.Button18)
            Assert.Equal("最新バージョンのプログラムです", frm.Label20.Text)
            Assert.False(frm.LinkLabel4.Visible OrElse frm.LinkLabel5.Visible)

            ' TextBox24 is changed first so the reset by Button30 is visible; Button31 resets the
            ' check URL that Serve had put in TextBox25.
            frm.TextBox24.Text = "x"
            ClickOn(frm.Button30)
            ClickOn(frm.Button31)
            Assert.Equal({ApplicationSupportUrl, ApplicationCheckUrl}, {frm.TextBox24.Text, frm.TextBox25.Text})
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Timer2_checks_only_after_the_set_days_and_then_writes_the_date_and_reports()
        Dim ini As String = Path.Combine(NewFolder(), "AutoLogGetter.ini")
        Dim frm As Form1 = StartMain(Path.GetDirectoryName(ini))
        Try
            frm.TextBox25.Text = Serve()
            files("/version.txt") = "AutoLogGetter,stage,1.13,http://home.example/,http://info.example/"
            frm.NumericUpDown1.Value = 7
            ' 6.9 days is under the 7 set, so a tick must show nothing and write no ini file.
            VersionCheckDate = Now.AddDays(-6.9)
            frm.CheckBox6.Checked = True
            Assert.True(frm.Timer2.Enabled)
            Dim tick As Action = Sub() CallPrivate(frm, "Timer2_Tick", frm.Timer2, EventArgs.Empty)
            Assert.Empty(WithDialogs(tick))
            Assert.False(File.Exists(ini))

            ' 7.1 days passes the threshold; Reply answers the one dialog with OK, and Single
            ' fails if more than one appears.
            VersionCheckDate = Now.AddDays(-7.1)
            Assert.Contains("最新バージョンVersion1.13が見つかりました", WithDialogs(tick, Reply(DialogResult.OK)).Single())
            Assert.InRange(VersionCheckDate, Now.AddMinutes(-1), Now)
            ' The check date is kept both in memory and under this ini key, each set to the time
            ' of this check.
            Assert.InRange(Date.Parse(read_ini_str(ini, "common.ver_check_date.str")), Now.AddMinutes(-1), Now)
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Versions_compare_major_then_minor_as_numbers_on_this_programs_line_only()
        Dim chk As New LANVOLIX.Version.ClassCheck()
        chk.application_name = ApplicationName
        chk.application_version = "1.12"
        Dim v As String = "", home As String = "", info As String = ""
        ' Major and minor compare as numbers, so 1.9 has minor 9 below 12 and is not newer, though
        ' it would sort above 1.12 as text.
        Assert.False(chk.check_contents("AutoLogGetter,s,1.9,h,i", v, home, info))
        ' Major 0 is below 1, so the larger minor 99 does not count.
        Assert.False(chk.check_contents("AutoLogGetter,s,0.99,h,i", v, home, info))
        ' The Other line is ignored despite 9.9; the program's own 2.0 line wins on major 2 and
        ' fills the three out values.
        Assert.True(chk.check_contents("Other,s,9.9,x,y" & vbCrLf & "AutoLogGetter,s,2.0,h,i", v, home, info))
        Assert.Equal({"2.0", "h", "i"}, {v, home, info})
    End Sub

    <Fact>
    Public Sub A_missing_version_txt_falls_back_to_version_bak_and_a_dead_server_clears_the_links()
        Dim frm As Form1 = StartMain(NewFolder())
        Try
            frm.TabControl1.SelectedTab = frm.TabPage5
            frm.TextBox25.Text = Serve()
            ' Only version.bak is present, so version.txt gets a 404 and the check must fall back
            ' to the backup file.
            files("/version.bak") = "AutoLogGetter,stage,1.13,http://home.example/,http://info.example/"
            ClickOn(frm.Button18)
            Assert.Equal("最新バージョンVersion1.13があります", frm.Label20.Text)

            ' Nothing is served at this address, so the check fails; the links must be hidden and
            ' the button enabled again afterwards.
            frm.TextBox25.Text = "http://127.0.0.1:1/"
            ClickOn(frm.Button18)
            Assert.False(frm.LinkLabel4.Visible OrElse frm.LinkLabel5.Visible)
            Assert.True(frm.Button18.Enabled)
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Web_manual_and_version_file_buttons_hand_their_urls_to_xdg_open()
        Dim bin As String = NewFolder()
        Dim opened As String = Path.Combine(bin, "opened.txt")
        ' A fake xdg-open script that appends its first argument to opened.txt; put first on PATH,
        ' it catches each URL the program opens.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> " & opened & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim oldPath As String = Environment.GetEnvironmentVariable("PATH")
        Dim frm As Form1 = StartMain(NewFolder())
        Try
            Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
            frm.TextBox24.Text = "http://127.0.0.1/manual/"
            ' No trailing slash here, yet the expected URL below has one added before version.txt.
            frm.TextBox25.Text = "http://127.0.0.1/ver"
            ClickOn(frm.ToolStripMenuItem5)
            ClickOn(frm.Button29)
            frm.TextBox24.Text = ""
            ClickOn(frm.Button22)
            Dim until As Date = Now.AddSeconds(5)
            ' The launches run outside the test, so the file is polled for up to 5 seconds until
            ' it holds two lines.
            While Now < until AndAlso Not (File.Exists(opened) AndAlso File.ReadAllLines(opened).Length >= 2)
                Threading.Thread.Sleep(50)
            End While
            ' Extra wait so that any late third write lands; exactly two lines are expected from
            ' three clicks, so one click must open nothing.
            Threading.Thread.Sleep(200)
            Assert.True(File.Exists(opened), "xdg-open was not run")
            ' Sorting makes the check ignore the order in which the launches finished.
            Assert.Equal({"http://127.0.0.1/manual/", "http://127.0.0.1/ver/version.txt"}, File.ReadAllLines(opened).OrderBy(Function(s) s))
        Finally
            ' PATH is process-wide, so it is restored even when an assertion fails.
            Environment.SetEnvironmentVariable("PATH", oldPath)
            Quit(frm)
        End Try
    End Sub
End Class
