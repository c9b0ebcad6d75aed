''' <summary>Jobs 5 to 7: the FTP connection test, and the daily fetch over FTP and from a share.</summary>
Public Class FetchTests
    ''' <summary>
    ''' CreateDirectory also succeeds on an existing folder, so calls can be nested to build a path
    ''' such as srv/logs.
    ''' </summary>
    Private Shared Function Folder(ByVal parent As String, ByVal name As String) As String
        Return Directory.CreateDirectory(Path.Combine(parent, name)).FullName
    End Function

    ''' <summary>A log on the server side, with the server's timestamp (2026-03-day 12:00).</summary>
    Private Shared Sub ServerLog(ByVal dir As String, ByVal name As String, ByVal day As Integer, ParamArray lines() As String)
        File.WriteAllLines(Path.Combine(dir, name), lines)
        ' Every server log gets noon of a given day in one fixed month, so the date in the saved
        ' name and the kept write time can be predicted.
        File.SetLastWriteTime(Path.Combine(dir, name), New DateTime(2026, 3, day, 12, 0, 0))
    End Sub

    ''' <summary>Form1 with its own timer stopped, so that only the test's ticks fetch.</summary>
    Private Shared Function Start(ByVal dir As String) As Form1
        Dim frm As Form1 = StartMain(dir)
        ' Without this, the form's own timer could start a fetch between the test's steps.
        frm.Timer1.Stop()
        Return frm
    End Function

    Private Shared Sub AddAccount(ByVal frm As Form1, ByVal fill As Action(Of Form))
        WithDialogs(Sub() ClickOn(frm.Button28), fill)
    End Sub

    Private Shared Function Ftp(ByVal name As String, ByVal host As String, ByVal dir As String, ByVal save As String, Optional ByVal log_type As Integer = 1) As Action(Of Form)
        Return FillAccount(name, host:=host, user:="u", pass:="pw", folder:=dir, save_folder:=save, log_type:=log_type)
    End Function

    Private Shared Sub Tick(ByVal frm As Form1)
        ' Calls the Private tick handler through reflection, with the arguments its event would
        ' pass.
        CallPrivate(frm, "Timer1_Tick", frm.Timer1, EventArgs.Empty)
    End Sub

    ''' <summary>Sets the fetch time to this minute and ticks, away from the minute's end.</summary>
    Private Shared Sub FetchNow(ByVal frm As Form1)
        ' The picker value and the tick must fall in the same minute. Within the last two seconds,
        ' for example at :58, the sleep of 2.5 s moves both into the next minute.
        If Now.Second >= 58 Then Threading.Thread.Sleep(2500)
        frm.DateTimePicker16.Value = Now
        Tick(frm)
    End Sub

    Private Shared Function LogLines(ByVal frm As Form1) As String()
        ' RemoveEmptyEntries drops the blank piece after the final line break.
        Return frm.frm_message.get_message().Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub Connection_test_in_the_editor_reports_success_refusal_with_reason_and_missing_items()
        Dim dir As String = NewFolder()
        ServerLog(Folder(dir, "logs"), "access_log.1", 4, "x")
        Dim seen As New List(Of String)
        Using srv As New FtpServer(dir, "u", "pw")
            Dim frm As Form1 = Start(dir)
            Try
                AddAccount(frm,
                    Sub(f As Form)
                        Dim ed As FrmEditAccount = CType(f, FrmEditAccount)
                        ed.TextBox3.Text = dir
                        ed.TextBox6.Text = "u"
                        ed.TextBox8.Text = "logs"
                        ' There are three tries: the right password, a wrong one, and an empty
                        ' host. Each click on Button4 yields one message box, collected and then
                        ' cancelled because no handler is given.
                        For Each host_pass() As String In {({srv.Host, "pw"}), ({srv.Host, "bad"}), ({"", "pw"})}
                            ed.TextBox5.Text = host_pass(0)
                            ed.TextBox7.Text = host_pass(1)
                            seen.AddRange(WithDialogs(Sub() ClickOn(ed.Button4)))
                        Next
                        ' Button2 cancels the editor, so the tries add no account.
                        ClickOn(ed.Button2)
                    End Sub)
            Finally
                Quit(frm)
            End Try
        End Using
        Assert.Equal(3, seen.Count)
        Assert.Equal("(o)接続は成功しました", seen(0))
        ' A refusal adds, after a line break, the server's reply, which holds the 530 code.
        Assert.StartsWith("(x)接続は失敗しました" & vbCrLf, seen(1))
        Assert.Contains("530", seen(1))
        ' An empty host gives only the line naming the missing item, with no failure line.
        Assert.Equal("接続条件が設定されていません：ホスト名", seen(2))
    End Sub

    <Fact>
    Public Sub Daily_ftp_fetch_logs_each_account_renames_skips_saved_files_filters_and_plays()
        Dim dir As String = NewFolder()
        Dim logs As String = Folder(Folder(dir, "srv"), "logs")
        Dim save As String = Folder(dir, "save")
        ServerLog(logs, "access_log.1", 4, "10.0.0.1 - - GET /a", "10.0.0.2 - - GET /b")
        ServerLog(logs, "access_log.2", 5, "new")
        ServerLog(logs, "error_log", 4, "e")
        ' This name matches the one that access_log.2's server day would produce, so that log must
        ' be skipped and this text left untouched.
        File.WriteAllText(Path.Combine(save, "access_log.20260305"), "saved before")
        ' A sound device for the test: ALSA's file plugin writes what is played, a part at a time.
        Dim played As String = Path.Combine(dir, "played.raw")
        ' ALSA's file plugin writes the raw bytes sent to the default device into played.raw,
        ' while the null slave discards the sound.
        File.WriteAllText(Path.Combine(dir, "asound.conf"), "pcm.!default { type file slave.pcm { type null } file """ & played & """ format ""raw"" }")
        Environment.SetEnvironmentVariable("ALSA_CONFIG_PATH", Path.Combine(dir, "asound.conf"))
        ' A pattern of i Mod 251 lets the played bytes be matched position by position against the
        ' data chunk.
        Dim samples() As Byte = Enumerable.Range(0, 16000).Select(Function(i) CByte(i Mod 251)).ToArray()
        Using w As New BinaryWriter(File.Create(Path.Combine(dir, "done.wav")))
            ' Builds a WAV header for PCM format 1: mono, 8000 Hz, byte rate 16000, block align 2,
            ' 16 bits. The 16000 data bytes are 8000 samples, one second.
            w.Write("RIFF".ToCharArray()) : w.Write(36 + samples.Length) : w.Write("WAVEfmt ".ToCharArray()) : w.Write(16)
            w.Write(CShort(1)) : w.Write(CShort(1)) : w.Write(8000) : w.Write(16000) : w.Write(CShort(2)) : w.Write(CShort(16))
            w.Write("data".ToCharArray()) : w.Write(samples.Length) : w.Write(samples)
        End Using
        Using srv As New FtpServer(Path.Combine(dir, "srv"), "u", "pw")
            Dim frm As Form1 = Start(dir)
            Try
                AddAccount(frm, Ftp("off", srv.Host, "logs", save))
                ' "off" stays in the list but with use_flag False, so the fetch names it and skips
                ' it.
                frm.ListView2.Items(0).Checked = False
                AddAccount(frm, Ftp("unset", "", "logs", save))
                AddAccount(frm, Ftp("web", srv.Host, "logs", save))
                ' Adds one IP entry. The filtered .log copy checked below lacks exactly the line
                ' of that address.
                WithDialogs(Sub() ClickOn(frm.Button19),
                    Sub(f As Form)
                        CType(f, FrmEditIp).TextBox1.Text = "10.0.0.1"
                        ClickOn(CType(f, FrmEditIp).Button1)
                    End Sub)
                frm.CheckBox7.Checked = True
                frm.CheckBox4.Checked = True
                ' With both boxes on and this path set, the run is expected to write a filtered
                ' .log copy and to play done.wav.
                frm.TextBox16.Text = Path.Combine(dir, "done.wav")

                FetchNow(frm)
                ' A second tick in the same minute must add nothing. Lines.Skip(6) holds only the
                ' summary line.
                Tick(frm)
                Dim lines() As String = LogLines(frm)
                ' Accounts run in list order. The unset host is reported, and the run still goes
                ' on to "web".
                Assert.Equal({"<<< offのログは自動取得しません >>>", "<<< unsetのログをダウンロードします >>>", "接続条件が設定されていません：ホスト名", "<<< webのログをダウンロードします >>>"}, lines.Take(4))
                ' Sorted because the two file lines may come in either order. error_log does not
                ' appear at all, and the final count counts only the download.
                Assert.Equal({"(-)access_log.2はダウンロード済みなのでダウンロードしません", "(o)access_log.1をダウンロードしました"}, lines.Skip(4).Take(2).OrderBy(Function(l) l))
                Assert.Equal({"(o)1個のログを取得しました"}, lines.Skip(6))
            Finally
                Quit(frm)
            End Try
        End Using
        Dim got As String = Path.Combine(save, "access_log.20260304")
        Assert.Equal({"10.0.0.1 - - GET /a", "10.0.0.2 - - GET /b"}, File.ReadAllLines(got))
        ' The saved copy keeps the server's write time.
        Assert.Equal(New DateTime(2026, 3, 4, 12, 0, 0), File.GetLastWriteTime(got))
        Assert.Equal({"10.0.0.2 - - GET /b"}, File.ReadAllLines(got & ".log"))
        Assert.Equal("saved before", File.ReadAllText(Path.Combine(save, "access_log.20260305")))
        ' The three files are the one saved before, the download and its .log copy.
        Assert.Equal(3, Directory.GetFiles(save).Length)
        ' Polls up to 50 times, 100 ms apart, until the plugin has written some bytes.
        For i As Integer = 1 To 50
            If File.Exists(played) AndAlso New FileInfo(played).Length > 0 Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Dim heard() As Byte = File.ReadAllBytes(played)
        Assert.NotEmpty(heard)
        ' The plugin may have written only part of the sound, so only a prefix of the data chunk
        ' of the same length is compared. The header bytes are not part of the expectation.
        Assert.Equal(samples.Take(heard.Length), heard)
    End Sub

    <Fact>
    Public Sub A_failed_account_ends_the_run_and_other_minutes_fetch_nothing()
        Dim dir As String = NewFolder()
        ServerLog(Folder(dir, "logs"), "access_log.1", 4, "x")
        Using srv As New FtpServer(dir, "u", "pw")
            Dim frm As Form1 = Start(dir)
            Try
                AddAccount(frm, Ftp("gone", srv.Host, "nologs", dir))
                AddAccount(frm, Ftp("web", srv.Host, "logs", dir))
                ' A picker a minute behind the current time must fetch nothing and leave the log
                ' empty.
                frm.DateTimePicker16.Value = Now.AddMinutes(-1)
                Tick(frm)
                Assert.Equal("", frm.frm_message.get_message())

                FetchNow(frm)
                Dim log As String = frm.frm_message.get_message()
                ' The missing folder fails the listing with a 550 reply, and the run stops there,
                ' so "web" is never reached.
                Assert.StartsWith("<<< goneのログをダウンロードします >>>" & vbCrLf & "(x)ファイルリスト取得に失敗しました(", log)
                Assert.Contains("550", log)
                Assert.Contains(vbCrLf & "(x)取得できませんでした(", log)
                Assert.DoesNotContain("web", log)
            Finally
                Quit(frm)
            End Try
        End Using
        Assert.False(File.Exists(Path.Combine(dir, "access_log.20260304")))
    End Sub

    <Fact>
    Public Sub Log_type_0_keeps_the_server_names_and_a_set_header_replaces_the_default()
        Dim dir As String = NewFolder()
        ' With log type 0, three of these are kept under their server names, including upper-case
        ' ACCESS_2.log, and error_log is not taken.
        For Each name As String In {"access_1.log.gz", "ACCESS_2.log", "access_log.1", "error_log"}
            ServerLog(Folder(dir, "a"), name, 4, "x")
        Next
        ServerLog(Folder(dir, "b"), "ex_1", 6, "x")
        ServerLog(Folder(dir, "b"), "access_log.1", 6, "x")
        Using srv As New FtpServer(dir, "u", "pw")
            Dim frm As Form1 = Start(dir)
            Try
                AddAccount(frm, Ftp("t0", srv.Host, "a", Folder(dir, "saveA"), 0))
                AddAccount(frm,
                    Sub(f As Form)
                        CType(f, FrmEditAccount).CheckBox2.Checked = True
                        CType(f, FrmEditAccount).TextBox4.Text = "ex_"
                        ' The header box and text are set before Ftp fills and confirms the
                        ' editor. "ex_" then replaces the default, so only ex_1 is taken, renamed
                        ' with its server date, and access_log.1 in the same folder is left.
                        Ftp("ex", srv.Host, "b", Folder(dir, "saveB"))(f)
                    End Sub)
                FetchNow(frm)
            Finally
                Quit(frm)
            End Try
        End Using
        ' Ordinal order puts upper-case names first.
        Dim saved = Function(d As String) Directory.GetFiles(Path.Combine(dir, d)).Select(Function(p) Path.GetFileName(p)).OrderBy(Function(n) n, StringComparer.Ordinal)
        Assert.Equal({"ACCESS_2.log", "access_1.log.gz", "access_log.1"}, saved("saveA"))
        Assert.Equal({"ex_20260306"}, saved("saveB"))
    End Sub

    <Fact>
    Public Sub Daily_fetch_from_a_share_copies_its_logs_and_logs_a_share_that_is_not_there()
        Dim dir As String = NewFolder()
        Dim share As String = Folder(dir, "share")
        ServerLog(share, "access_log.1", 4, "10.0.0.1 - - GET /a")
        ServerLog(share, "error_log", 4, "e")
        Dim save As String = Folder(dir, "save")
        ' Turns the local path into a UNC-style one: "/tmp/x/share" becomes "\\tmp\x\share".
        Dim unc As String = "\" & share.Replace("/", "\")
        Dim frm As Form1 = Start(dir)
        Try
            AddAccount(frm, FillAccount("share", protocol:=2, unc_path:=unc, save_folder:=save, log_type:=1))
            AddAccount(frm, FillAccount("gone", protocol:=2, unc_path:=unc & "_x", save_folder:=save, log_type:=1))
            FetchNow(frm)
            ' The share account copies only access_log.1. The account whose path does not exist
            ' gets a failure line with its reason.
            Assert.Equal({"<<< shareのログをダウンロードします >>>", "(o)access_log.1をダウンロードしました", "(o)1個のログを取得しました",
                          "<<< goneのログをダウンロードします >>>", "(x)取得できませんでした(pathが共有になっていません)"}, LogLines(frm))
        Finally
            Quit(frm)
        End Try
        Dim got As String = Path.Combine(save, "access_log.20260304")
        ' The save folder holds only the renamed copy.
        Assert.Equal({got}, Directory.GetFiles(save))
        Assert.Equal({"10.0.0.1 - - GET /a"}, File.ReadAllLines(got))
    End Sub
End Class
