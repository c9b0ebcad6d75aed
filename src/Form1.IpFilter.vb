' Filters downloaded server logs by dropping every line that begins with a checked IP address or
' host name. The same form also runs the tray icon, the SMTP connection test, the new-version
' check and the link buttons. The prefix list is kept twice: as rows of ListView1 and as
' DeleteIpList entries at the same indexes, and the add, edit, delete and import handlers keep
' both in step. Applying the filter runs Button25, then del_ip_hostname_from_file, extract_gz for
' .gz files, delete_ip_host for the checked prefixes, and finally delete_line, which writes the
' kept lines. after_minimize runs on resize, minimize and restore; it hides the form to the tray
' and clears load_flag on every CompanyList and DeleteIpList entry.
Imports System.IO
Imports System.IO.Compression
Imports AutoLogGetter.Valritia.Mail

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '（ログファイルの）不要行削除
    Private Sub del_ip_hostname_from_file(ByVal ListFname As List(Of String), ByVal delete_original As Boolean, Optional ByVal log_flag As Boolean = True)

        ' Handles each file name in turn. A .gz is expanded to name+.tmp, filtered into the name
        ' without .gz, and the .tmp is then removed. Any other file is filtered into name+.log and
        ' left in place. With delete_original the input file is removed afterwards. Problems with
        ' one file are gathered in warning_message and written to the log only when log_flag is
        ' True, and the loop carries on with the next file.
        Dim one_fname As String

        Dim gzflag As Boolean
        Dim org_fname As String
        Dim out_fname As String

        '-------------------------------------------------------------------------------------------

        For i As Integer = 0 To ListFname.Count - 1
            one_fname = ListFname.Item(i)

            'いろいろ準備
            gzflag = False
            org_fname = ""
            out_fname = ""

            If one_fname.EndsWith(".gz", StringComparison.CurrentCultureIgnoreCase) = True Then
                '*.gzファイル
                '展開して適用、.tmpに適用後削除

                Dim gzcheck_flag As Boolean
                gzcheck_flag = False

                ' Example: for logs\access.gz, org_fname becomes logs\access and out_fname becomes
                ' logs\access.tmp; Len(".gz") is 3, so exactly the suffix is cut, whatever its
                ' letter case.
                org_fname = one_fname.Substring(0, one_fname.Length - Len(".gz")) '保存するオリジナル名を作成
                out_fname = org_fname + ".tmp"     '保存する編集後ファイルを作成

                'ファイル展開
                gzcheck_flag = extract_gz(one_fname, out_fname)

                ' extract_gz has already shown its own error box, and a partly written .tmp may be
                ' left behind. That file is removed and the file is skipped without any log entry.
                If gzcheck_flag = False Then
                    'gzファイル展開失敗
                    If (System.IO.File.Exists(out_fname) = True) Then
                        Try
                            System.IO.File.Delete(out_fname)
                        Catch ex As Exception
                            MessageBox.Show("gzファイルを展開した中間ファイルの削除に失敗しました" & vbCrLf & ex.Message, ApplicationName)
                        End Try
                    End If
                    '対象外ファイルなのでloop継続
                    Continue For
                End If

                gzflag = True   '*.gzファイルの場合はgzflag=trueに（この時のみtrue）
            Else
                ' Example: access_log.1 is read as it is and its kept lines go to
                ' access_log.1.log; the input file itself is not rewritten.
                org_fname = one_fname + ".log" 'ログファイル名で保存
                out_fname = one_fname '元のログファイルから当該行を削除する
                gzflag = False
            End If

            ' Warnings start empty for each file, so each log entry only describes the current
            ' file.
            Dim warning_message As String
            warning_message = ""

            Dim line_cnt As Integer


            Dim sub_prefix() As String
            ' The checked rows are taken from ListView1 again for every file, so each file uses
            ' the rows shown at that moment. If the list is empty this returns Nothing and delete_line
            ' keeps every line.
            sub_prefix = delete_ip_host()

            ' delete_line reads its first argument and writes its second. Here the expanded or
            ' original file is the input and org_fname receives the kept lines; line_cnt is the
            ' number of lines written.
            line_cnt = delete_line(out_fname, org_fname, sub_prefix, False)

            'gzファイルの場合は、解凍ファイル（out_fname）の削除
            If gzflag = True Then
                'gzファイルである場合はout_fnameに該当する展開中間ファイルを削除
                If File.Exists(out_fname) = True Then


                    '消せない場合があるのでtry
                    Try
                        ' The expanded .tmp is only an intermediate; after filtering, only
                        ' org_fname holds the result.
                        File.Delete(out_fname)
                    Catch ex As Exception
                        warning_message = warning_message + "作業用ファイルの削除に失敗しました" + vbCrLf
                        warning_message = warning_message + ex.Message + vbCrLf
                    End Try
                Else
                    warning_message = warning_message + "作業用ファイル(" + out_fname + ")が存在しないため削除できません" + vbCrLf
                End If
            End If
            'オリジナルを削除する場合
            If delete_original = True Then
                ' For a .gz this removes the compressed file; for a plain log it removes the
                ' unfiltered input. The filtered output written above stays in either case.
                If (System.IO.File.Exists(one_fname) = True) Then
                    Try
                        '消せない場合があるのでtry
                        System.IO.File.Delete(one_fname)
                    Catch ex As Exception
                        warning_message = warning_message + "オリジナルログファイルの削除に失敗しました" + vbCrLf
                        warning_message = warning_message + ex.Message + vbCrLf
                    End Try
                Else
                    warning_message = warning_message + "オリジナルログファイル(" + one_fname + ")が存在しないため削除できません" + vbCrLf
                End If
            End If
            ' When log_flag is False, the gathered warnings are dropped rather than shown.
            If log_flag = True Then
                '駆除内容をログファイルに追記
                write_log("IP/ホスト名除外済:" & org_fname & "に" & line_cnt & "行のデータを書き出しました")

                If warning_message <> "" Then write_log(warning_message)
            End If


        Next
    End Sub

    Private Sub 終了ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 終了ToolStripMenuItem.Click, ToolStripMenuItem2.Click
        ' force_exit is set before Close is called, so it already reads True while the form's
        ' closing events run.
        force_exit = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Brings the form back from the tray: visible, normal size and on the taskbar. after_minimize
    ''' then sees a state other than Minimized, re-enables the minimize menu item and clears the
    ''' load flags before the window is activated.
    ''' </summary>
    Private Sub active_form()
        Me.Visible = True
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
        after_minimize()
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Resets the tray tooltip to the application name and version whenever they differ. Because
    ''' the text is set before the message box, the notice appears once per mismatch and not on
    ''' every mouse move.
    ''' </summary>
    Private Sub NotifyIcon1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseMove
        Dim current_product As String = ApplicationName + " " + ApplicationVersion
        If current_product <> NotifyIcon1.Text Then
            NotifyIcon1.Text = current_product
            MessageBox.Show("タスクトレイの名称が更新されていなかったので修正しました" + vbCrLf + _
                            "本メッセージをご覧になった方は、" + ApplicationAdminEmail + "までお知らせください", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub

    Private Sub NotifyIcon1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon1.MouseDoubleClick
        active_form()
    End Sub

    Private Sub 表示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 表示ToolStripMenuItem.Click
        active_form()
    End Sub
    ' ・SMTPサーバに接続できるか試してみる

    Private Function connect_smtp_server(ByVal auth As Boolean, ByVal server As String, ByVal user As String, ByVal pass As String, ByRef reason As String) As Boolean
        ' Returns True when the server can be reached and, when auth is set, the login succeeds;
        ' reason carries the text for the caller's error dialog. An empty server, or with auth an
        ' empty user or password, fails before any connection is tried.
        reason = ""


        ' The test message is only sent on the auth path, where sending it drives the
        ' authentication check.
        Dim m As SmtpMailMessage = New SmtpMailMessage
        '************************************************************************************************************

        m.From = "xxx@xxx.xxx"
        m.To = "xxx@xxx.xxx"

        m.Subject = "テスト"
        m.Body = "これはテストです。"

        Dim success_flag As Boolean
        Dim smtp_client As Smtp = New Smtp
        If server = "" Then
            reason = "SMTPサーバー名を指定してください" & vbCrLf
            Return False
        End If
        If auth = True Then
            If user = "" OrElse pass = "" Then
                reason = "ユーザ名とパスワードを指定してください" & vbCrLf
                Return False
            End If
        End If

        '************************************************************************************************************

        smtp_client.SmtpServer = server

        If auth = True Then
            ' Authenticated checks use port 587 and unauthenticated ones port 25; this port number
            ' is also quoted in the failure text below.
            smtp_client.SmtpPort = 587
        Else
            smtp_client.SmtpPort = 25
        End If


        smtp_client.sendtimeout = APPLICATION_DEFAULT_TIMEOUT
        smtp_client.readtimeout = APPLICATION_DEFAULT_TIMEOUT
        If auth = True Then
            smtp_client.AuthUserName = user
            smtp_client.AuthPassword = pass

            ' PLAIN is the only login method set here.
            smtp_client.AuthMethod = Smtp.SmtpAuthMethod.Plain
        End If

        success_flag = False

        'まず接続
        Dim connect_flag As Boolean
        ' The connection is tried once, and disconnect is only called after connect returned True.
        connect_flag = smtp_client.connect()
        ' With auth, the outcome is AuthResult after the test send; without auth, connect_result()
        ' decides.
        If connect_flag = True Then
            'メールサーバと接続できた場合の処理
            If auth = True Then
                '認証チェックが必要の場合

                smtp_client.AuthCheck = True

                '送信してみる
                smtp_client.Send(m)

                'SMTP認証の結果
                success_flag = smtp_client.AuthResult

            Else
                '認証チェックせず、サーバへの接続が確認できればＯK
                If smtp_client.connect_result() = True Then
                    success_flag = True
                Else

                    reason = "SMTPサーバに接続できませんでした" & vbCrLf & "(" & _
                    smtp_client.SmtpPort & "番ポートがネットワークにより遮断されている可能性があります)"
                    ' The client's own message follows the port hint, so the dialog shows both.
                    reason = reason + vbCrLf + smtp_client.message
                End If
            End If
            smtp_client.disconnect()
        Else
            '失敗した時
            reason = "SMTPサーバに接続できませんでした" & vbCrLf & "(" & _
            smtp_client.SmtpPort & "番ポートがネットワークにより遮断されている可能性があります)"
            reason = reason + vbCrLf + smtp_client.message
        End If
        Return success_flag

    End Function
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click
        Dim backup As String
        ' The original caption is saved so it can be put back once the check returns. The button
        ' stays disabled meanwhile, because the check runs inside this UI event.
        backup = Button17.Text
        Button17.Text = "接続中"
        Button17.Enabled = False
        Dim reason As String
        Dim success_flag As Boolean
        reason = ""
        success_flag = False
        ' RadioButton1 means no authentication, RadioButton2 POP before SMTP, and RadioButton3
        ' SMTP authentication. If none is checked, success_flag stays False and the error dialog
        ' shows an empty reason.
        If RadioButton1.Checked = True Then
            '認証なし
            success_flag = connect_smtp_server(False, TextBox20.Text, TextBox22.Text, TextBox21.Text, reason)
        ElseIf RadioButton2.Checked = True Then
            'POP before SMTP
            'pop存在確認
            success_flag = ModulePop3.connect_pop3_server(110, TextBox23.Text, TextBox22.Text, TextBox21.Text, reason)
            ' POP before SMTP: a POP3 login with the same user and password against the TextBox23
            ' server must succeed first; only then is SMTP tried without auth. A POP failure keeps
            ' its own reason and skips SMTP.
            If success_flag = True Then
                '成功したら認証なしでsmtp
                success_flag = connect_smtp_server(False, TextBox20.Text, TextBox22.Text, TextBox21.Text, reason)
            End If
        ElseIf RadioButton3.Checked = True Then
            '通常SMTP認証あり
            success_flag = connect_smtp_server(True, TextBox20.Text, TextBox22.Text, TextBox21.Text, reason)
        End If
        Button17.Text = backup
        Button17.Enabled = True

        If success_flag = True Then
            Windows.Forms.MessageBox.Show("(o)接続は成功しました", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            Windows.Forms.MessageBox.Show("(x)接続は失敗しました" + vbCrLf + reason, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub バージョンToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles バージョンToolStripMenuItem.Click, ToolStripMenuItem4.Click
        バージョンToolStripMenuItem.Enabled = False 'すでに表示中の場合は表示させない（メニューを使用不可に）
        frm_version.ShowDialog()
    End Sub

    Private Sub after_minimize(Optional ByVal minimize As Boolean = False)
        ' When minimized, the form leaves the taskbar and is hidden, so only the tray icon stays.
        ' Minimize is disabled while already minimized. Callers that have just asked for Minimized
        ' pass True: without a window manager (Mono on X) WindowState still reads Normal.
        If minimize OrElse Me.WindowState = FormWindowState.Minimized Then
            ' ShowInTaskbar recreates the window, and under Mono the new window is shown even if
            ' the form was already hidden, so it is changed before hiding.
            Me.ShowInTaskbar = False
            Me.Visible = False
            Me.Hide()
            最小化ToolStripMenuItem.Enabled = False
        Else
            最小化ToolStripMenuItem.Enabled = True
        End If

        '********************************************************************************************
        ' 各タブの読み込み済フラグを解除する

        '/*************************/
        '/* 送信先会社データの読込抑止 */
        '/*************************/
        For cnt As Integer = 0 To CompanyList.Count - 1
            ' The entry is copied out, changed and stored back, so the change reaches the list
            ' even when CompanyStruct is a value type. This clearing runs on every call, not only
            ' when minimizing.
            Dim one_st As CompanyStruct
            one_st = CompanyList.Item(cnt)
            one_st.load_flag = False
            CompanyList.Item(cnt) = one_st
        Next

        '/*********************/
        '/* 削除IP/ホスト抑止 */
        '/*********************/
        For cnt As Integer = 0 To DeleteIpList.Count - 1
            ' Same copy, change and store-back as above, for each DeleteIpList entry.
            Dim one_st As DeleteStruct
            one_st = DeleteIpList.Item(cnt)
            one_st.load_flag = False
            DeleteIpList.Item(cnt) = one_st
        Next
    End Sub


    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' A resize raised while ShowInTaskbar recreates the window is skipped: hiding from there
        ' would be undone when the new window is shown.
        If Not RecreatingHandle Then after_minimize()
    End Sub

    Private Sub 最小化ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 最小化ToolStripMenuItem.Click, ToolStripMenuItem3.Click
        Me.WindowState = FormWindowState.Minimized
        after_minimize(True)
    End Sub

    ''' <summary>
    ''' 新バージョンのチェック結果を返す
    ''' </summary>
    Public Function check_new_version() As String
        ' Returns the newer version string found at the TextBox25 URL, or "" when none is found.
        ' Button18 is disabled and Label20 repainted right away, because the check blocks until it
        ' returns. Each link label and its caption label are shown only when the matching URL is
        ' non-empty.
        Dim check_version As String
        Dim st_now As DateTime
        Dim check_date As String


        Dim check_class As LANVOLIX.Version.ClassCheck = New LANVOLIX.Version.ClassCheck
        check_class.check_url = TextBox25.Text
        check_class.application_name = ApplicationName
        check_class.application_version = ApplicationVersion
        Dim new_version As String
        Dim home_url As String
        Dim info_url As String
        new_version = ""
        home_url = ""
        info_url = ""
        Button18.Enabled = False
        Label24.Visible = True
        Label20.Visible = True
        Label22.Visible = False
        Label23.Visible = False
        LinkLabel4.Visible = False
        LinkLabel5.Visible = False
        Label20.Text = "最新バージョンを確認中です"
        Label20.Refresh()

        check_version = ""
        st_now = Now
        ' The year is padded to four digits and the other fields to two, so month 3 and minute 5
        ' show as 03 and 05. This is the time the check started, and it is shown whatever the
        ' result.
        check_date = String.Format("{0:D4}/{1:D2}/{2:D2} {3:D2}:{4:D2}", st_now.Year, st_now.Month, st_now.Day, st_now.Hour, st_now.Minute)
        Label24.Text = "(最終確認日時：" & check_date & ")"
        ' is_exist_new_version fills new_version, home_url and info_url by reference. Label22 and
        ' Label23 are shown and hidden together with LinkLabel4 and LinkLabel5.
        If check_class.is_exist_new_version(new_version, home_url, info_url) = True Then
            check_version = new_version
            Label20.Text = "最新バージョンVersion" & new_version & "があります"

            If home_url <> "" Then
                LinkLabel4.Text = home_url
                LinkLabel4.Visible = True
                Label22.Visible = True
            Else
                LinkLabel4.Visible = False
                Label22.Visible = False
            End If

            If info_url <> "" Then
                LinkLabel5.Text = info_url
                LinkLabel5.Visible = True
                Label23.Visible = True
            Else
                LinkLabel5.Visible = False
                Label23.Visible = False
            End If
        Else
            ' The link labels stay hidden here from the reset at the top of the method.
            Label20.Text = "最新バージョンのプログラムです"
            Label22.Visible = False
            Label23.Visible = False
        End If
        Button18.Enabled = True


        Return check_version
    End Function

    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        check_new_version()
    End Sub

    ''' <summary>
    ''' Hands url to the browser. Mono's shell execute does not pass a URL on to xdg-open, so
    ''' outside Windows xdg-open is started with the URL. Callers swallow any error.
    ''' </summary>
    Private Sub open_url(ByVal url As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' The URL is wrapped in double quotes so that xdg-open gets it as one argument even
            ' when it contains spaces.
            System.Diagnostics.Process.Start("xdg-open", """" & url & """")
        Else
            System.Diagnostics.Process.Start(url)
        End If
    End Sub

    Private Sub LinkLabel4_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        Dim url As String
        url = LinkLabel4.Text

        ' Any failure to start a browser is ignored, and the click then does nothing.
        Try
            open_url(url)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LinkLabel5_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel5.LinkClicked
        Dim url As String
        url = LinkLabel5.Text

        Try
            open_url(url)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        ' Example: with NumericUpDown1 at 7, a check runs on the first tick more than seven days
        ' after VersionCheckDate. The new date is stored and written to the ini file before the
        ' check, so a failed or slow check is not retried on the next tick.
        If VersionCheckDate.AddDays(NumericUpDown1.Value) < Now Then
            '前回確認した時刻から(Numeric1)日経過
            '→新バージョンチェック
            VersionCheckDate = Now
            '新バージョンチェック時刻を書き込み
            Dim ini_fname As String
            ini_fname = Path.Combine(ApplicationPath, ApplicationName + ".ini")
            Dim param_hash As New Hashtable
            ' These fields are not zero-padded, so month 3 is written as 3.
            param_hash("common.ver_check_date.str") = String.Format("{0}/{1}/{2} {3}:{4}:{5}", VersionCheckDate.Year, VersionCheckDate.Month, VersionCheckDate.Day, VersionCheckDate.Hour, VersionCheckDate.Minute, VersionCheckDate.Second)
            write_ini_file(ini_fname, param_hash)

            Dim new_version As String
            new_version = ""

            new_version = check_new_version()
            ' A message only appears when check_new_version found a version; that call has already
            ' refreshed the version labels.
            If new_version <> "" Then
                Dim message As String
                message = ""
                message = message + "最新バージョンVersion" + new_version + "が見つかりました" + vbCrLf
                message = message + "「その他」タブを開き最新バージョンをチェックしてください" + vbCrLf
                MessageBox.Show(message, ApplicationName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows fixed help text on how filtering treats plain and .gz logs, and on the option to
    ''' delete originals.
    ''' </summary>
    Private Sub LinkLabel6_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel6.LinkClicked
        Dim msg As String
        msg = ""
        msg = msg + "【ダウンロード時に適用】" + vbCrLf
        msg = msg + "(1)「*.YYYYMMDD」は該当する行を削除し「*.YYYYMMDD.log」で保存、オリジナルはそのまま保存" + vbCrLf
        msg = msg + vbCrLf

        msg = msg + "(2)「*.gz」は展開したログ(*.log)から該当する行を削除し保存、オリジナルはそのまま保存" + vbCrLf
        msg = msg + vbCrLf
        msg = msg + "「出力後にダウンロードしたオリジナルログファイルを削除する」にチェックを入れている場合は、" + vbCrLf

        msg = msg + "保存したログファイル(*.log)を残し、オリジナルファイルを削除しますので、ご注意ください。" + vbCrLf
        msg = msg + "---------------------------------------------------------------------------------------" + vbCrLf
        msg = msg + vbCrLf

        msg = msg + "【読込済ログファイルに適用】" + vbCrLf
        msg = msg + "ダウンロード時と同じ処理を行う" + vbCrLf
        MessageBox.Show(msg, ApplicationName, MessageBoxButtons.OK)

    End Sub

    ''' <summary>
    ''' Decompresses in_fname into out_fname, which is created or overwritten. Returns True only
    ''' when the whole stream was copied. On any error it shows a message box and returns False,
    ''' leaving whatever was already written for the caller to remove.
    ''' </summary>
    Public Function extract_gz(ByVal in_fname As String, ByVal out_fname As String) As Boolean
        Dim success_flag As Boolean
        success_flag = False
        'ファイルを開く
        Dim infile As FileStream = Nothing
        Dim gzip_stream As GZipStream = Nothing
        Dim outfile As FileStream = Nothing

        Try
            infile = New FileStream(in_fname, FileMode.Open, FileAccess.Read)
            gzip_stream = New GZipStream(infile, CompressionMode.Decompress)
            outfile = New FileStream(out_fname, FileMode.Create, FileAccess.Write)

            'gzipを展開しながら、ファイルに書き込む
            Dim buffer As Byte() = New Byte(1024) {}
            ' New Byte(1024) makes 1025 bytes. Read returns 0 only at the end of the decompressed
            ' data and may return fewer bytes than asked, so only size bytes are written each
            ' time.
            While True
                Dim size As Integer = gzip_stream.Read(buffer, 0, buffer.Length)
                If size = 0 Then
                    'データがない時は終了
                    Exit While
                End If
                outfile.Write(buffer, 0, size)
            End While
            success_flag = True
        Catch ex As Exception
            MessageBox.Show(in_fname + "の展開でエラーが発生しました" & vbCrLf + ex.Message, ApplicationName)
        Finally
            '閉じる
            If Not outfile Is Nothing Then outfile.Close()
            ' Each stream is closed only if it was opened, so a failure while opening a later
            ' stream still closes the earlier ones.
            If Not gzip_stream Is Nothing Then gzip_stream.Close()
            If Not infile Is Nothing Then infile.Close()

        End Try

        Return success_flag

    End Function
    ''' <summary>
    ''' 指定された文字列から始まるログを削除する
    ''' </summary>
    ''' <param name="in_fname">入力ファイル名</param>
    ''' <param name="out_fname">出力ファイル名</param>
    ''' <param name="ip">ログ中でマッチする行頭の文字列</param>
    ''' <returns>残った出力レコード数</returns>
    ''' <remarks></remarks>
    Public Function delete_line(ByVal in_fname As String, ByVal out_fname As String, ByVal ip() As String, Optional ByVal delete_flag As Boolean = True) As Integer

        ' Both the reader and the writer use Latin-1 (one character per byte, no byte order mark
        ' taken), so every byte of a kept log line is written back unchanged.
        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(in_fname, System.Text.Encoding.GetEncoding(28591), False)
        '書き込み用のファイル
        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(out_fname, False, System.Text.Encoding.GetEncoding(28591))


        ' Each line is kept unless it starts with one of the ip prefixes, compared ignoring case
        ' under the current culture; with ip set to Nothing, every line is kept. Example: with
        ' prefix host1, the line HOST1 - - GET is dropped but xhost1 - - GET is kept, since only
        ' the start of the line is tested. WriteLine ends each kept line with the platform
        ' newline.
        Dim row_count As Integer
        Dim logline As String
        Dim write_flag As Boolean
        '読み込み時にホスト/ipで始まっているレコードは削除
        row_count = 0
        ' Peek returns -1 at end of file, so the loop runs until the input is used up; row_count
        ' counts only the lines written.
        Do While sr.Peek() > -1
            logline = sr.ReadLine()

            '一旦書き込むのでオン
            write_flag = True

            If Not ip Is Nothing Then
                For ix As Integer = 0 To ip.Length - 1
                    If logline.StartsWith(ip(ix), StringComparison.CurrentCultureIgnoreCase) = True Then
                        '書き込み抑止
                        write_flag = False
                        ' The first matching prefix is enough, and the remaining prefixes are not
                        ' tested.
                        Exit For
                    End If
                Next
            End If

            If write_flag = True Then
                sw.WriteLine(logline)
                row_count += 1
            End If
        Loop
        sr.Close()
        ' Closing the writer flushes the last kept lines into out_fname.
        sw.Close()
        Return row_count
    End Function

    ''' <summary>
    ''' Returns the column 0 text of each checked ListView1 row, in list order. The array is first
    ''' sized for every row and then cut to the checked count, so five rows with two checked end as
    ''' two elements. With rows present but none checked, cnt stays 0 and ReDim Preserve ip(-1)
    ''' leaves an empty array, for which delete_line keeps every line.
    ''' </summary>
    Public Function delete_ip_host() As String()
        Dim ip() As String
        ip = Nothing
        Dim rows As Integer
        rows = ListView1.Items.Count
        If rows <= 0 Then Return Nothing
        ReDim ip(rows - 1)
        Dim cnt As Integer = 0
        For i As Integer = 0 To rows - 1
            ' Only checked rows filter.
            If ListView1.Items.Item(i).Checked Then
                ip(cnt) = ListView1.Items.Item(i).SubItems(0).Text
                cnt += 1
            End If
        Next
        ReDim Preserve ip(cnt - 1)
        Return ip

    End Function
    ''' <summary>
    ''' すでにＩＰアドレス/ホスト名が登録されている場合Trueを返す
    ''' </summary>
    ''' <param name="ip">ＩＰアドレス（ホスト名）</param>
    ''' <returns>True:すでに存在（上書きすると消える可能性あり）</returns>
    ''' <remarks></remarks>
    Private Function is_exist_ip(ByVal ip As String) As Boolean
        ' Compares ip with column 0 of every row, checked or not, after ToUpper on both, so Host1
        ' and HOST1 count as the same entry.
        is_exist_ip = False
        Dim rows As Integer
        rows = ListView1.Items.Count
        If rows <= 0 Then
            Return is_exist_ip
        End If

        For i As Integer = 0 To rows - 1
            If ip.ToUpper = ListView1.Items.Item(i).SubItems(0).Text.ToUpper Then
                is_exist_ip = True
                Exit For
            End If
        Next

        Return is_exist_ip
    End Function
    ''' <summary>
    ''' IPアドレス/ホスト名の編集ダイアログを表示する
    ''' </summary>
    ''' <param name="use_flag"></param>
    ''' <param name="ip"></param>
    ''' <param name="comment"></param>
    ''' <returns>True:ユーザーがOKした</returns>
    ''' <remarks></remarks>
    Private Function disp_frm_edit_ip(ByRef use_flag As Boolean, ByRef ip As String, ByRef comment As String) As Boolean
        ' Hands the three values to FrmEditIp and writes the edited values back through the ByRef
        ' parameters only on OK. On Cancel the parameters keep what the caller passed, and the
        ' dialog is disposed either way.
        disp_frm_edit_ip = False


        Dim frm_ip = New FrmEditIp
        frm_ip.use_flag = use_flag
        frm_ip.ip = ip
        frm_ip.comment = comment

        Dim ret As DialogResult
        ret = frm_ip.ShowDialog()

        If ret = DialogResult.OK Then
            disp_frm_edit_ip = True

            use_flag = frm_ip.use_flag
            ip = frm_ip.ip
            comment = frm_ip.comment

            '空白なし
            If ip <> "" Then
                ' StrConv Narrow turns full-width characters into half-width. Commas then become
                ' periods, and spaces and tabs are removed, so a typed " host1 , a" ends as
                ' "host1.a" and can never split the comma-separated export lines.
                ip = StrConv(ip, VbStrConv.Narrow)
                ip = Replace(ip, ",", ".")

                ip = Replace(ip, " ", "")
                ip = Replace(ip, vbTab, "")
            End If

            If comment <> "" Then
                ' Tabs are dropped and ASCII commas become full-width commas. This keeps the
                ' comment from adding fields to the three-field lines that Button24 writes and
                ' Button23 reads.
                comment = Replace(comment, vbTab, "")
                comment = Replace(comment, ",", "，")

            End If


        Else
            disp_frm_edit_ip = False

        End If
        frm_ip.Dispose()
        Return disp_frm_edit_ip
    End Function
    ''' <summary>
    ''' Adds a new entry through the dialog, which opens checked and empty. A case-insensitive
    ''' duplicate of an existing row is only added after a Yes. The entry is appended to
    ''' DeleteIpList and ListView1 together, so their indexes stay aligned.
    ''' </summary>
    Private Sub Button19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button19.Click
        'ip/ホスト名 追加

        Dim use_flag As Boolean
        Dim ip As String
        Dim comment As String
        use_flag = True
        ip = ""
        comment = ""

        'ダイアログ表示
        Dim ok_flag As Boolean
        ok_flag = disp_frm_edit_ip(use_flag, ip, comment)
        If ok_flag = False Then Return

        '追加して問題はないか
        Dim append_flag As Boolean
        append_flag = False
        If is_exist_ip(ip) = True Then
            Dim mes As String
            mes = ip + "は既に登録されています。" + vbCrLf + "追加登録しますか？"
            If MessageBox.Show(mes, ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                append_flag = True
            End If

        Else
            append_flag = True
        End If

        '入力データを追加する
        If append_flag = True Then
            Dim st_ip As DeleteStruct
            st_ip = New DeleteStruct
            st_ip.use_flag = use_flag
            st_ip.ip_address = ip
            st_ip.comment = comment
            st_ip.load_flag = True

            DeleteIpList.Add(st_ip)

            'リストに追加
            Dim up_item As ListViewItem = New ListViewItem(ip)
            up_item.Checked = use_flag
            up_item.SubItems.Add(comment)
            ListView1.Items.Add(up_item)
            enable_save("Button19_Click")
        End If


    End Sub

    ''' <summary>
    ''' Edits the first selected row. edit_ix is a ListView1 index and is used directly on
    ''' DeleteIpList, which works only while both lists hold the same entries in the same order. The
    ''' dialog starts from the stored DeleteIpList values. Nothing changes on Cancel or when no row
    ''' is selected.
    ''' </summary>
    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        'ip/ホスト名 編集
        Dim use_flag As Boolean
        Dim ip As String
        Dim comment As String
        use_flag = True
        ip = ""
        comment = ""
        If ListView1.SelectedItems.Count > 0 Then
            Dim edit_ix As Integer
            edit_ix = ListView1.SelectedItems.Item(0).Index

            Dim st_ip As DeleteStruct
            st_ip = New DeleteStruct
            '現在の情報
            st_ip = DeleteIpList.Item(edit_ix)
            use_flag = st_ip.use_flag
            ip = st_ip.ip_address
            comment = st_ip.comment

            'ダイアログ表示
            Dim ok_flag As Boolean
            ok_flag = disp_frm_edit_ip(use_flag, ip, comment)
            If ok_flag = False Then Return

            st_ip.use_flag = use_flag
            st_ip.ip_address = ip
            st_ip.comment = comment
            DeleteIpList.Item(edit_ix) = st_ip

            'リストを更新
            ListView1.Items.Item(edit_ix).Checked = use_flag
            ListView1.Items.Item(edit_ix).SubItems.Item(0).Text = ip
            ListView1.Items.Item(edit_ix).SubItems.Item(1).Text = comment
            enable_save("Button20_Click")
        End If

    End Sub

    Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
        '選択されていれば削除
        If ListView1.SelectedItems.Count > 0 Then
            Dim ip As String
            Dim comment As String
            Dim mes As String
            Dim del_index As Integer


            ip = ListView1.SelectedItems.Item(0).SubItems(0).Text
            comment = ListView1.SelectedItems.Item(0).SubItems(1).Text
            mes = "IPアドレス：" + ip + "を削除しますか？" + vbCrLf + _
                        "コメント：" + comment + vbCrLf + _
                        "削除すると元には戻せません"

            If MessageBox.Show(mes, ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                'リスト内のデータを削除
                del_index = ListView1.SelectedItems.Item(0).Index
                ' del_index was read before Remove, so RemoveAt below drops the DeleteIpList entry
                ' at the position the row had.
                ListView1.SelectedItems.Item(0).Remove()
                'リストのデータを削除
                DeleteIpList.RemoveAt(del_index)
                enable_save("Button21_Click")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the check of the selected row, then opens the edit dialog for it. The dialog starts
    ''' from the DeleteIpList value; on OK the row's check is set from the dialog, and on Cancel the
    ''' toggled check remains.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count > 0 Then
            'チェックのon/offを行う
            ListView1.SelectedItems.Item(0).Checked = Not ListView1.SelectedItems.Item(0).Checked
        End If
        Call Button20_Click(sender, e)
    End Sub

    Private Sub Button23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button23.Click
        ' Replaces the whole list from a text file read with code page 932. Each non-empty line
        ' must have exactly three comma-separated fields: use flag, prefix and comment. A first
        ' field of "1" means checked and any other value unchecked. Example: 1,host1,memo adds a
        ' checked row, while 0,host2,a,b has four fields and is skipped.
        Dim ofd As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()

        '初期表示するファイル名
        ofd.FileName = "ip_hostname.txt"
        'デフォルトの拡張子
        ofd.DefaultExt = "txt"
        'ファイルの種類
        ofd.Filter = "すべてのファイル(*.*)|*.*|txtファイル(*.txt)|*.txt"
        '「ファイルの種類」の初期表示
        ofd.FilterIndex = 2

        Dim result As System.Windows.Forms.DialogResult
        result = ofd.ShowDialog()

        If result <> Windows.Forms.DialogResult.OK Then Return

        '改行単位読込

        enable_save_button = False

        Dim read_file As String
        read_file = ofd.FileName

        ' Both lists are cleared before reading so they refill in the same order.
        ' enable_save_button was set False above and is set back before enable_save is called.
        ListView1.Items.Clear()
        DeleteIpList.Clear()

        Dim sr As System.IO.StreamReader = New System.IO.StreamReader(read_file, System.Text.Encoding.GetEncoding(932))
        Dim row_str As String
        Dim row_datas() As String

        Do While sr.Peek() > -1
            row_str = sr.ReadLine()
            If row_str = "" Then Continue Do
            row_datas = Split(row_str, ",")
            If row_datas.Length <> 3 Then Continue Do

            '１つ追加する
            Dim use_flag As Boolean
            use_flag = False
            If row_datas(0) = "1" Then use_flag = True
            Dim listitem As System.Windows.Forms.ListViewItem
            listitem = New System.Windows.Forms.ListViewItem(row_datas(1))
            listitem.Checked = use_flag
            listitem.SubItems.Add(row_datas(2))
            ListView1.Items.Add(listitem)

            Dim del_ip As New DeleteStruct
            del_ip.use_flag = use_flag
            del_ip.ip_address = row_datas(1)
            del_ip.comment = row_datas(2)
            ' Imported entries get load_flag False, unlike entries added through Button19.
            del_ip.load_flag = False
            DeleteIpList.Add(del_ip)

        Loop
        sr.Close()

        enable_save_button = True
        enable_save("Button23_Click")
    End Sub

    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        ' Writes every ListView1 row, checked or not, as flag,prefix,comment in code page 932, the
        ' format Button23 reads back. With an empty list it returns before any dialog opens.
        If ListView1.Items.Count <= 0 Then Exit Sub

        '上書き確認は、savefiledialogにお任せ
        Dim sfd As System.Windows.Forms.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()

        '初期表示するファイル名
        sfd.FileName = "ip_hostname.txt"
        'デフォルトの拡張子
        sfd.DefaultExt = "txt"
        'ファイルの種類
        sfd.Filter = "すべてのファイル(*.*)|*.*|txtファイル(*.txt)|*.txt"
        '「ファイルの種類」の初期表示
        sfd.FilterIndex = 2

        Dim result As System.Windows.Forms.DialogResult
        result = sfd.ShowDialog()

        If result <> Windows.Forms.DialogResult.OK Then Exit Sub

        Dim wr_file As String
        wr_file = sfd.FileName

        '改行単位書き込み

        Dim sw As System.IO.StreamWriter = New System.IO.StreamWriter(wr_file, False, System.Text.Encoding.GetEncoding(932))
        Dim row_str As String


        For i As Integer = 0 To ListView1.Items.Count - 1
            row_str = ""

            If ListView1.Items.Item(i).Checked = True Then
                row_str = row_str + "1"
            Else
                row_str = row_str + "0"
            End If

            row_str = row_str + "," + ListView1.Items.Item(i).SubItems(0).Text
            row_str = row_str + "," + ListView1.Items.Item(i).SubItems(1).Text
            sw.WriteLine(row_str)
        Next

        sw.Close()
    End Sub

    Private Sub Button25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button25.Click
        ' For each company whose save_folder exists, collects the .gz files and the files not
        ' ending in .log, so the .log files written for plain logs are not filtered again. It
        ' passes them to del_ip_hostname_from_file, with CheckBox1 deciding whether the inputs are
        ' deleted. The button is disabled and recaptioned during the run and restored afterwards.
        Dim caption As String
        caption = Button25.Text
        Button25.Enabled = False
        Button25.Text = "適用中"
        Button25.Refresh()

        For i As Integer = 0 To CompanyList.Count - 1
            '保存先フォルダからファイルを取得して置き換える

            If Directory.Exists(CompanyList.Item(i).save_folder) = False Then
                '存在してない場合は何もしない
                Continue For
            End If


            Dim get_file_pattern As String
            get_file_pattern = "*.*"
            Dim file_list As List(Of String)
            file_list = New List(Of String)

            Dim one_file As String
            ' GetFiles with *.* lists only the folder itself, not its subfolders.
            For Each one_file In Directory.GetFiles(CompanyList.Item(i).save_folder, get_file_pattern)
                If one_file.EndsWith(".gz", StringComparison.CurrentCultureIgnoreCase) = True Then
                    file_list.Add(one_file)
                Else
                    If one_file.EndsWith(".log", StringComparison.CurrentCultureIgnoreCase) = False Then
                        file_list.Add(one_file)
                    End If
                End If

            Next

            '--------------------------------------------------------------------------

            If file_list.Count > 0 Then
                del_ip_hostname_from_file(file_list, CheckBox1.Checked, True) 'hostname/ipで始まっている行を削除する
            End If

            file_list.Clear()

        Next
        Button25.Enabled = True
        Button25.Text = caption
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click, ToolStripMenuItem1.Click
        ' Both menu items reuse the support button's handler.
        Call Button22_Click(sender, e)
    End Sub

    Private Sub Button22_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button22.Click
        Dim support_url As String
        support_url = TextBox24.Text
        ' An empty support URL does nothing, and errors from opening it are ignored.
        If support_url = "" Then Exit Sub
        Try
            open_url(support_url)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button29_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button29.Click
        '最新バージョンのファイルを探しにいく
        Dim url As String
        url = TextBox25.Text
        If url = "" Then Exit Sub
        ' A slash is added only when missing, so a base ending in check or check/ both lead to
        ' check/ followed by ApplicationVersionTxt.
        If url.EndsWith("/") = False Then url = url + "/"
        url = url + ApplicationVersionTxt

        Try
            open_url(url)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button30_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button30.Click
        ' Puts the built-in support URL back into TextBox24.
        TextBox24.Text = ApplicationSupportUrl
    End Sub

    Private Sub Button31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button31.Click
        ' Puts the built-in version check URL back into TextBox25.
        TextBox25.Text = ApplicationCheckUrl
    End Sub

    'tabPageの保存ボタン


    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' The result of save_config decides the outcome. On success disable_save runs; on failure
        ' an error box is shown and the save state is left as it is.
        Dim save_success As Boolean
        save_success = save_config()
        If save_success = False Then
            MessageBox.Show("設定情報を書き込めませんでした", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            disable_save()
        End If
    End Sub


    ''' <summary>
    ''' すでにアカウントが登録されている場合Trueを返す
    ''' </summary>
    ''' <param name="account_name">アカウント名</param>
    ''' <returns>True:すでに存在（上書きすると消える可能性あり）</returns>
    ''' <remarks></remarks>
    Private Function is_exist_account(ByVal account_name As String) As Boolean
        ' Same test as is_exist_ip, but over column 0 of ListView2: names that differ only in
        ' letter case count as already registered.
        is_exist_account = False
        Dim rows As Integer
        rows = ListView2.Items.Count
        If rows <= 0 Then
            Return is_exist_account
        End If

        For i As Integer = 0 To rows - 1
            If account_name.ToUpper = ListView2.Items.Item(i).SubItems(0).Text.ToUpper Then
                is_exist_account = True
                Exit For
            End If
        Next

        Return is_exist_account
    End Function
End Class
