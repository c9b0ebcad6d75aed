Option Strict Off
Option Explicit On

Imports System.Security.Permissions
Imports System.IO
Imports System.Text

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "通常処理"
    ''' <summary>
    ''' Shared change handler for the general settings controls. While enable_save_button is False
    ''' every change is ignored entirely, including the Timer2 and auth panel side effects.
    ''' Otherwise it applies a per-control action and then always calls enable_save.
    ''' </summary>
    Private Sub panel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton3.CheckedChanged, RadioButton2.CheckedChanged, CheckBox7.CheckedChanged, CheckBox6.CheckedChanged, CheckBox5.CheckedChanged, CheckBox4.CheckedChanged, CheckBox74.CheckedChanged, CheckBox3.CheckedChanged, NumericUpDown1.ValueChanged, DateTimePicker16.ValueChanged, TextBox9.TextChanged, TextBox16.TextChanged, TextBox17.TextChanged, TextBox18.TextChanged, TextBox20.TextChanged, TextBox21.TextChanged, TextBox22.TextChanged, TextBox23.TextChanged, TextBox24.TextChanged, TextBox25.TextChanged
        '全体設定画面の値の変更後のイベント
        If enable_save_button = False Then Exit Sub
        ' Type checks compare the runtime class name as a string, so a control derived from
        ' CheckBox or RadioButton would not match these branches.
        If sender.GetType().Name = "CheckBox" Then
            Dim cb As CheckBox = sender
            ' Only CheckBox6 acts immediately: checking it starts Timer2 and unchecking stops it.
            ' The same checkbox is saved as common.ver_check_flag.bool in panel2keys.
            If cb.Name = "CheckBox6" Then
                'バージョンチェック
                If cb.Checked = True Then
                    Timer2.Start()
                Else
                    Timer2.Stop()
                End If
            End If
        End If
        If sender.GetType().Name = "DateTimePicker" Then
            '何もしない
        ElseIf sender.GetType().Name = "RadioButton" Then
            'ラジオボタン　認証状態
            Dim rb As RadioButton = sender
            ' flag stays False for any other RadioButton name, so set_auth_panel is only called
            ' for the three known buttons. Their auth_type values 1 to 3 match the values
            ' panel2keys writes as common.smtp_auth.int. CheckedChanged fires for the button
            ' losing its check as well as the one gaining it, so set_auth_panel can be called for
            ' both on one switch.
            Dim flag As Boolean = False
            Dim auth_type As Integer = 0
            Select Case rb.Name
                Case "RadioButton1"
                    flag = True : auth_type = 1
                Case "RadioButton2"
                    flag = True : auth_type = 2
                Case "RadioButton3"
                    flag = True : auth_type = 3
                Case Else
                    '不明
            End Select
            If flag = True Then Call set_auth_panel(auth_type)
        ElseIf sender.GetType().Name = "TextBox" Then
            '何もしない
        End If
        ' Reached for every sender type, including DateTimePicker and TextBox, which have no
        ' action of their own above.
        Call enable_save("panel_ValueChanged")
    End Sub
    ''' <summary>
    ''' Builds the complete settings snapshot as a Hashtable with keys of the form
    ''' "section.name.kind", where the .str, .bool or .int suffix records the value's kind. Values
    ''' come from the form controls, the application license, version and check-date fields, and
    ''' CompanyList. Hashtable.Add throws on a duplicate key, so every key written here must be
    ''' unique.
    ''' </summary>
    Private Function panel2keys() As Collections.Hashtable
        Dim hash As New Collections.Hashtable()
        hash.Add("license.key.str", ApplicationLicenseKey)
        hash.Add("license.email.str", ApplicationLicenseEmail)

        hash.Add("common.minimum.bool", CheckBox5.Checked)
        Dim get_time As DateTime = DateTimePicker16.Value
        ' Hour and minute are written without zero padding, so 7:05 becomes "7:5:00".
        hash.Add("common.get_time.str", String.Format("{0}:{1}:00", get_time.Hour, get_time.Minute))
        hash.Add("common.notify.bool", CheckBox74.Checked)
        hash.Add("common.email.str", TextBox9.Text)
        hash.Add("common.clear.bool", CheckBox3.Checked)
        hash.Add("common.play_sound.bool", CheckBox4.Checked)
        hash.Add("common.sound_fname.str", TextBox16.Text)
        hash.Add("common.version.str", ApplicationVersion)
        hash.Add("common.delete_ip.bool", CheckBox7.Checked)
        hash.Add("common.delete_log.bool", CheckBox1.Checked)

        Const SEPTAB_STR As String = ControlChars.Tab
        Const SEPCOMMA_STR As String = ","
        '対象IP/HOST名リスト作成
        Dim ip_list As String = ""
        If Me.ListView1.Items.Count > 0 Then
            Dim i As Integer
            For i = 0 To Me.ListView1.Items.Count - 1
                ' The tab is prepended before every row except the first. The first row is
                ' recognised by ip_list still being empty, which works because each row adds at
                ' least "0" or "1".
                If ip_list <> "" Then ip_list &= SEPTAB_STR
                If Me.ListView1.Items(i).Checked = True Then
                    ip_list &= "1"
                Else
                    ip_list &= "0"
                End If
                ip_list &= SEPCOMMA_STR & Me.ListView1.Items(i).SubItems.Item(0).Text
                ip_list &= SEPCOMMA_STR & Me.ListView1.Items(i).SubItems.Item(1).Text
            Next i
        End If
        hash.Add("common.delete_list.str", ip_list)

        hash.Add("common.subject.str", TextBox18.Text)
        hash.Add("common.from.str", TextBox17.Text)
        hash.Add("common.smtp_server.str", TextBox20.Text)
        ' auth falls back to 1 when neither RadioButton2 nor RadioButton3 is checked, which covers
        ' RadioButton1 and the case of no button being checked.
        Dim auth As Integer = 1
        If Me.RadioButton2.Checked = True Then
            auth = 2
        ElseIf Me.RadioButton3.Checked = True Then
            auth = 3
        Else
            auth = 1
        End If
        hash.Add("common.smtp_auth.int", auth)
        hash.Add("common.pop_server.str", TextBox23.Text)
        hash.Add("common.smtp_user.str", TextBox22.Text)
        hash.Add("common.smtp_pass.str", TextBox21.Text)
        hash.Add("common.ver_check_flag.bool", CheckBox6.Checked)
        ' NumericUpDown.Value is a Decimal and is stored as that, even though the key is marked
        ' .int.
        hash.Add("common.ver_check_term.int", NumericUpDown1.Value)
        ' Every date and time part is written unpadded, as year/month/day hour:minute:second,
        ' separated by slashes and colons.
        hash.Add("common.ver_check_date.str", String.Format("{0}/{1}/{2} {3}:{4}:{5}", VersionCheckDate.Year, VersionCheckDate.Month, VersionCheckDate.Day, VersionCheckDate.Hour, VersionCheckDate.Minute, VersionCheckDate.Second))
        hash.Add("common.support_url.str", TextBox24.Text)
        hash.Add("common.version_url.str", TextBox25.Text)
        '企業リスト
        If CompanyList.Count > 0 Then
            hash.Add("company.sum.int", CompanyList.Count)
            Dim i As Integer
            For i = 1 To CompanyList.Count
                hash.Add(String.Format("company.enable{0:d}.bool", i), CompanyList.Item(i - 1).use_flag)
                hash.Add(String.Format("company.tabname{0:d}.str", i), CompanyList.Item(i - 1).account_name)
                hash.Add(String.Format("company.title{0:d}.str", i), CompanyList.Item(i - 1).title)
                hash.Add(String.Format("company.type{0:d}.int", i), CompanyList.Item(i - 1).log_type)
                hash.Add(String.Format("company.save_folder{0:d}.str", i), CompanyList.Item(i - 1).save_folder)
                hash.Add(String.Format("company.header_flag{0:d}.bool", i), CompanyList.Item(i - 1).header_flag)
                hash.Add(String.Format("company.connect_protocol{0:d}.int", i), CompanyList.Item(i - 1).connect_protocol)
                hash.Add(String.Format("company.header_name{0:d}.str", i), CompanyList.Item(i - 1).header_name)
                hash.Add(String.Format("company.ftp_host{0:d}.str", i), CompanyList.Item(i - 1).ftp_host)
                hash.Add(String.Format("company.ftp_user{0:d}.str", i), CompanyList.Item(i - 1).ftp_user)
                hash.Add(String.Format("company.ftp_pass{0:d}.str", i), CompanyList.Item(i - 1).ftp_pass)
                hash.Add(String.Format("company.ftp_folder{0:d}.str", i), CompanyList.Item(i - 1).ftp_folder)
                hash.Add(String.Format("company.unc_path{0:d}.str", i), CompanyList.Item(i - 1).unc_path)
                hash.Add(String.Format("company.unc_user{0:d}.str", i), CompanyList.Item(i - 1).unc_user)
                hash.Add(String.Format("company.unc_pass{0:d}.str", i), CompanyList.Item(i - 1).unc_pass)

            Next i
        Else
            hash.Add("company.sum.int", -1)
        End If
        Return hash
    End Function
    ''' <summary>
    ''' Saves the settings by writing the panel2keys snapshot to ApplicationName.ini in
    ''' ApplicationPath and returns write_ini_file's result. Before writing, any existing ini is
    ''' renamed to .bak, so exactly one previous generation is kept. If the write then fails, the
    ''' earlier settings survive only in the .bak file.
    ''' </summary>
    Private Function save_config() As Boolean
        'ini fileに設定を保存する
        '保存する項目をhashに生成
        Dim hash As Collections.Hashtable = panel2keys()
        '保存する
        Dim ini_fpath As String = Path.Combine(ApplicationPath, String.Format("{0:S}.ini", ApplicationName))
        If System.IO.File.Exists(ini_fpath) = True Then
            Dim bak_fpath As String = Path.Combine(ApplicationPath, String.Format("{0:S}.bak", ApplicationName))
            ' The old .bak must be deleted first because File.Move throws when the destination
            ' file already exists.
            If System.IO.File.Exists(bak_fpath) = True Then
                System.IO.File.Delete(bak_fpath)
            End If
            System.IO.File.Move(ini_fpath, bak_fpath)
        End If
        Return write_ini_file(ini_fpath, hash)
    End Function
    ''' <summary>
    ''' Tests an FTP login. It succeeds when GetFtpDirectoryList returns at least one entry for the
    ''' host, optionally inside host_folder, and any error text comes back through err_msg. It
    ''' overwrites the shared ftpCredential field, the same object that download_ftp later refills
    ''' with a company's user and password.
    ''' </summary>
    Public Function connect_ftp_test(ByRef err_msg As String, ByVal host As String, ByVal user As String, ByVal pass As String, Optional ByVal host_folder As String = "") As Boolean
        Dim flag_ret As Boolean = False
        If ftpCredential Is Nothing Then
            ftpCredential = New System.Net.NetworkCredential(user, pass)
        Else
            ftpCredential.UserName = user
            ftpCredential.Password = pass
        End If
        Dim uri As String = ""
        If host_folder <> "" Then
            uri = host & "/" & host_folder & "/"
        Else
            uri = host & "/"
        End If
        uri = uri.Replace("//", "/")
        uri = "ftp://" & uri
        Dim flists() As String = GetFtpDirectoryList(err_msg, uri)
        If flists.Length > 0 Then
            flag_ret = True
        End If

        Return flag_ret
    End Function
#End Region

#Region "サブルーチン"
    'サウンドを再生する
    Private Sub play_done_sound()
        ' Plays whatever path is currently in TextBox16, not the saved setting. It returns
        ' silently when that path does not exist, which includes an empty box.
        Dim fname As String = Me.TextBox16.Text
        If System.IO.File.Exists(fname) = False Then Exit Sub
        Dim sclass As New SoundClass
        sclass.PlaySoundFile(fname)
    End Sub
    Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click
        Call play_done_sound()
    End Sub
    '完了時のサウンドファイルを設定
    Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' FilterIndex is 1-based, so 2 preselects the wav filter, the second pair in the Filter
        ' string.
        Dim ofd As OpenFileDialog = New OpenFileDialog()
        With ofd
            .RestoreDirectory = True
            .FileName = ""
            .Filter = "すべてのファイル(*.*)|*.*|wavファイル(*.wav)|*.wav"
            .FilterIndex = 2
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.TextBox16.Text = .FileName
            End If
        End With
    End Sub
    Private Function get_email_arr(ByVal email_str As String) As String()
        'メールアドレスを配列にして戻す
        Const SEPSTR As String = ","
        If email_str = "" Then Return Nothing
        Dim eml() As String = Split(email_str, SEPSTR)
        Dim i As Integer
        For i = 0 To eml.GetUpperBound(0)
            eml(i) = eml(i).Replace(" ", "")
        Next i
        Return eml
    End Function
    ''' <summary>
    ''' Sends a test mail using the values currently on screen. It checks the sender, the SMTP
    ''' server and the recipients in that order. It then sends one separate message per recipient
    ''' through send_attach_email and stops at the first failure, after logging its error text.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button12.Click
        'メール通知テスト
        If TextBox17.Text = "" Then
            MessageBox.Show("メール送信する時は「メール＞差出人のメールアドレス」を設定してください", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If TextBox20.Text = "" Then
            MessageBox.Show("メール送信する時は「メール＞SMTPサーバー名」を設定してください", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If TextBox9.Text = "" Then
            MessageBox.Show("メール送信する時は「通知先のメールアドレス」を設定してください", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' The original caption is saved so it can be restored afterwards. Refresh repaints the
        ' button before the send, because sending blocks the UI thread until it finishes.
        Dim bName As String = Button12.Text
        Button12.Text = "送信中"
        Button12.Enabled = False
        Button12.Refresh()

        Dim eml() As String = get_email_arr(TextBox9.Text)
        Dim ret_mes As String
        Dim eml_cnt As Integer = 0
        Dim txt_subject As String = TextBox18.Text
        If txt_subject = "" Then
            txt_subject = ApplicationName
        End If
        txt_subject &= "(メールテスト送信)"
        Dim txt_body As String = ""
        txt_body &= "メール通知テストです"
        txt_body &= vbCrLf
        ' flag_send stays False when every entry is empty, for example when the box holds only " "
        ' or ",". In that case the failure message is shown even though nothing was attempted.
        Dim flag_send As Boolean = False
        For Each eml_str As String In eml
            If eml_str <> "" Then
                eml_cnt += 1
                Dim err_msg As String = ""
                flag_send = send_attach_email(Nothing, txt_subject, txt_body, eml_str, err_msg)
                If flag_send = False Then
                    Call write_log(err_msg)
                    Exit For
                End If
            End If
        Next
        If flag_send = True Then
            ret_mes = String.Format("{0:d}通のメールをテスト送信しました", eml_cnt)
            Call write_log(ret_mes)
        Else
            ret_mes = "送信に失敗しました"
        End If
        Button12.Text = bName
        Button12.Enabled = True
        MessageBox.Show(ret_mes, ApplicationName)
    End Sub
    ''' <summary>
    ''' Builds a header encoded-word "=?charset?B?base64?=" from enc.BodyName and the Base64 of the
    ''' string's bytes. For example, "abc" with UTF-8 gives "=?utf-8?B?YWJj?=". An empty string
    ''' still produces the wrapper with an empty payload.
    ''' </summary>
    Public Function EncodeMailHeader(ByVal str As String, ByVal enc As Encoding) As String
        Dim str64 As String = System.Convert.ToBase64String( _
            enc.GetBytes(str))

        '右端に?=を付ける
        Return String.Format("=?{0}?B?{1}?=", _
            enc.BodyName, str64)
    End Function
    ''' <summary>
    ''' Builds and sends one message to e_to, attaching any listed files that exist. It optionally
    ''' performs POP before SMTP, then sends over SMTP. The sender, servers, credentials and auth
    ''' mode are read straight from the form controls, so unsaved on-screen values are used. On
    ''' return, message holds "(o)completed,port:N" on success or "(x)" plus the error text, and the
    ''' Boolean matches.
    ''' </summary>
    Public Function send_attach_email(ByVal fname() As String, ByVal subject As String, ByVal body As String, ByVal e_to As String, ByRef message As String) As Boolean
        message = ""
        '送信するメッセージを作成
        'MailMessageオブジェクトを作成
        Dim e_from As String = TextBox17.Text
        ' When no sender address is configured, the recipient address is also used as the sender.
        If e_from = "" Then e_from = e_to

        ' The same code page 50220 encoding is used both for the encoded headers and for the body.
        Dim enc_jis As Encoding = Encoding.GetEncoding(50220)

        Dim msg As New System.Net.Mail.MailMessage()
        Dim app_name As String
        Dim bError As Boolean
        Dim e_msg As String
        bError = False
        e_msg = ""
        app_name = ApplicationName
        app_name = app_name.Replace("""", "")
        ' Malformed sender or recipient addresses make the MailAddress constructors throw. That is
        ' caught here and returned as "(x)" text before any attachment or network work begins.
        Try
            msg.From = New System.Net.Mail.MailAddress(e_from, EncodeMailHeader(app_name, enc_jis))
            msg.To.Add(New System.Net.Mail.MailAddress(e_to, EncodeMailHeader("", enc_jis)))
            msg.Subject = EncodeMailHeader(subject, enc_jis)
        Catch ex As Exception
            bError = True
            e_msg = ex.Message
        End Try
        If bError = True Then
            message = "(x)" & e_msg
            Return False
        End If
        msg.BodyEncoding = enc_jis
        msg.Body = body

        '添付ファイル
        Dim flag_attach As Boolean = False
        Dim att_max_cnt As Integer = 0
        Dim att_sum As Integer = 0
        ' att gets one slot per entry in fname, and existing non-empty names are packed from slot
        ' 0 upward through att_sum. For example, {"a.log","gone.log","b.log"} with gone.log absent
        ' fills att(0) and att(1), and ReDim Preserve then trims att to those two slots. With
        ' fname Nothing, att briefly has one empty slot and is then set to Nothing.
        If fname Is Nothing = False Then
            If fname.Length > 0 Then
                att_max_cnt = fname.GetUpperBound(0)
                flag_attach = True
            End If
        End If
        Dim att(att_max_cnt) As System.Net.Mail.Attachment
        If flag_attach = True Then
            For i As Integer = 0 To att.GetUpperBound(0)
                If fname(i) <> "" And File.Exists(fname(i)) Then
                    att(att_sum) = New System.Net.Mail.Attachment(fname(i))
                    msg.Attachments.Add(att(att_sum))
                    att_sum += 1
                End If
            Next
        End If
        ' After trimming, att holds only created attachments, so the Finally loop never calls
        ' Dispose on an empty slot.
        If att_sum > 0 Then
            ReDim Preserve att(att_sum - 1)
        Else
            att = Nothing
        End If

        'POPBEFORESMTP認証の場合
        If RadioButton2.Checked = True Then
            Dim err_msg As String = ""
            If Not connect_pop3_server(110, TextBox23.Text, TextBox22.Text, TextBox21.Text, err_msg) Then
                message = "(x)" & err_msg
                msg.Dispose()
                Return False
            End If
        End If

        'SmtpClientオブジェクトを作成
        Dim sc As New System.Net.Mail.SmtpClient()
        ' Port 25 is the default. RadioButton3 switches to port 587 with credentials and TLS, and
        ' the success message reports whichever port was used.
        sc.Port = 25
        'メールを送信する
        Try
            sc.Host = TextBox20.Text
            ' Mono's SmtpClient has no ServicePoint: it throws NotImplementedException there.
            If Type.GetType("Mono.Runtime") Is Nothing Then sc.ServicePoint.MaxIdleTime = 1
            If Me.RadioButton3.Checked = True Then
                Dim auth As New System.Net.NetworkCredential(TextBox22.Text, TextBox21.Text)
                sc.Port = 587
                sc.Credentials = auth

            End If
            ' SMTP AUTH sends the credentials only after STARTTLS.
            sc.EnableSsl = Me.RadioButton3.Checked
            ' SmtpClient.Timeout is in milliseconds.
            sc.Timeout = APPLICATION_DEFAULT_TIMEOUT
            sc.Send(msg)
        Catch ex As Exception
            bError = True
            e_msg = ex.Message
        Finally
            '後始末
            msg.Dispose()
            ' Attachments are disposed after both success and failure, but only when at least one
            ' file was actually attached.
            If flag_attach = True Then
                If att Is Nothing = False Then
                    For i As Integer = 0 To att.GetUpperBound(0)
                        att(i).Dispose()
                    Next
                End If
            End If
        End Try
        If bError = True Then
            message = "(x)" & e_msg
        Else
            ' sc is still readable here because only the message and the attachments were
            ' disposed.
            message = "(o)completed,port:" & sc.Port
        End If
        Return Not bError
    End Function
    ''' <summary>
    ''' Copies files whose names start with header (case-insensitive, current culture) from a local
    ''' folder or a UNC share into company.save_folder, adding each copied path to ListFname. For a
    ''' "\\" path it connects with WNetAddConnection2 and afterwards cancels only a connection that
    ''' this call created. It returns False on a bad path, a failed connect, a failed timestamp read
    ''' or copy, or a failed disconnect, and err_msg accumulates the messages.
    ''' </summary>
    Friend Function download_smb(ByRef err_msg As String, ByRef ListFname As List(Of String), ByVal header As String, ByVal company As CompanyStruct) As Boolean
        Dim ret As Boolean
        err_msg = ""
        Dim flag As Boolean
        ret = False

        If company.unc_path = "" Then
            err_msg &= "UNCパス名が指定されていません"
            Return ret
        End If

        Dim NR As NETRESOURCE
        NR.dwUsage = RESOURCEUSAGE_CONTAINER
        NR.dwType = RESOURCETYPE_DISK
        NR.lpRemoteName = company.unc_path '共有フォルダーのパス
        NR.lpLocalName = ""		'ローカルのドライブ
        NR.lpProvider = Nothing
        NR.lpComment = Nothing          'コメント（使用不可？）

        Dim flag_dismount As Boolean
        flag_dismount = False
        flag = False
        ' A second character of ":" (for example "D:\logs") is read as a local path and needs no
        ' connection. "\\server\share" triggers a network connection. Anything else, or a path
        ' shorter than two characters, is rejected.
        If company.unc_path.Length >= 2 Then
            If company.unc_path.Substring(1, 1) = ":" Then
                'ローカルドライブ
                flag = True
            ElseIf company.unc_path.StartsWith("\\") Then
                'ネットワークパス
                Const ERROR_SESSION_CREDENTIAL_CONFLICT As Integer = 1219 '指定されたユーザー名に対して、同じ名前で 2 つ以上の UNC 名、または別のユーザー名が既に接続されています
                Dim ret_num As Integer
                ' Only result 0 sets flag_dismount. A session that already exists (1219) is used
                ' as it is and left connected afterwards.
                ret_num = WNetAddConnection2(NR, company.unc_pass, company.unc_user, CONNECT_UPDATE_PROFILE) '接続
                Select Case ret_num
                    Case 0
                        'OK
                        flag_dismount = True
                        flag = True
                    Case 53
                        '(x)サーバーが見つかりません
                        err_msg &= "サーバーが見つかりません"
                    Case 67
                        '(x)指定の Windows パスが正しくありません
                        'サーバーが存在しない時、67になる場合もある
                        err_msg &= "pathが共有になっていません"
                    Case 85
                        '(x)既に接続多です
                        err_msg &= "既に接続済みです"
                    Case ERROR_SESSION_CREDENTIAL_CONFLICT
                        flag = True
                    Case Else
                        err_msg &= "接続できませんでした、エラーコード:" & ret_num.ToString
                End Select
            Else
                err_msg &= "UNCパス名の指定が誤っています"
                Return ret
            End If
        Else
            err_msg &= "UNCパス名の指定が不正です"
            Return ret
        End If
        'ローカルドライブのサーバー、またはマウントに成功した場合
        If flag = False Then
            Return ret
        End If
        ' ret is set True before the listing, so it stays True unless a later step clears it. An
        ' empty folder or one with no matching files still returns True.
        ret = True
        Try
            If IO.Directory.Exists(company.unc_path) = True Then
                'UNCパスをPATHとみなす

                'ファイルを取得
                Dim filters As String
                filters = "*.*"
                ' GetFiles with "*.*" lists only the top level of the folder; subfolders are not
                ' searched.
                Dim flist As String() = System.IO.Directory.GetFiles(company.unc_path, filters)
                Dim fp As String
                Dim fname As String
                Dim ftimestamp As DateTime
                Dim flag_header As Boolean

                For Each fp In flist
                    'ヘッダー＋アクセスログか調べる
                    fname = System.IO.Path.GetFileName(fp)
                    flag_header = False
                    If fname.StartsWith(header, StringComparison.CurrentCultureIgnoreCase) Then
                        ftimestamp = Nothing
                        Try
                            ftimestamp = System.IO.File.GetCreationTime(fp)
                            flag_header = True
                        Catch ex As Exception
                            Me.write_log("(x)" & fname & "のタイムスタンプ取得に失敗しました(" & ex.Message & ")")
                            ret = False
                            Exit For
                        End Try
                    End If
                    If flag_header = True Then
                        Dim fsaveAsName As String
                        Dim fname_full As String = ""
                        ' When save_folder is empty or does not exist, matching files are skipped
                        ' without any log entry and ret stays True.
                        If company.save_folder <> "" Then
                            If IO.Directory.Exists(company.save_folder) = True Then
                                fsaveAsName = fname
                                ' For log_type 1, the saved name is header plus the creation
                                ' time's zero-padded four-digit year, two-digit month and
                                ' two-digit day. Files created on the same day therefore map to
                                ' one name, and only the first of them is copied.
                                If company.log_type = 1 Then
                                    fsaveAsName = header & String.Format("{0:d4}{1:d2}{2:d2}", ftimestamp.Year, ftimestamp.Month, ftimestamp.Day)
                                End If
                                fname_full = IO.Path.Combine(company.save_folder, fsaveAsName)
                                ' An existing destination file counts as already downloaded. File
                                ' contents are not compared.
                                If IO.File.Exists(fname_full) = False Then

                                    err_msg = ""
                                    Try
                                        IO.File.Copy(fp, fname_full)
                                    Catch ex As Exception
                                        err_msg = ex.Message
                                    End Try
                                    If err_msg <> "" Then
                                        'ファイル作成に失敗した
                                        Me.write_log("(x)" & fname & "のダウンロードに失敗しました(" & err_msg & ")")
                                        ret = False
                                        Exit For
                                    End If

                                    'ファイル作成に成功した
                                    '作成時刻変更する
                                    Call IO.File.SetCreationTime(fname_full, ftimestamp)
                                    '最終書き込み日時を変更する
                                    Call IO.File.SetLastWriteTime(fname_full, ftimestamp)
                                    Me.write_log("(o)" & fname & "をダウンロードしました")
                                    ListFname.Add(fname_full)
                                Else
                                    Me.write_log("(-)" & fname & "はダウンロード済みなのでダウンロードしません")
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                '指定ディレクトリはなかった
                err_msg &= "指定UNCパスにアクセスできません"
                ret = False
            End If
        Catch ex As Exception
            '指定PATHへのアクセス失敗
            err_msg &= "指定UNCパスへのアクセスでエラーが発生しました(" & ex.Message & ")"
            ret = False
        End Try
        ' Disconnects only when this call made the connection, forcing it closed. A failure here
        ' sets ret False even if every copy succeeded.
        If flag_dismount = True Then
            Dim ret_num As Integer
            Try
                '接続したマウントを切断する
                ret_num = WNetCancelConnection2(company.unc_path, CONNECT_UPDATE_PROFILE, True)
                Select Case ret_num
                    Case 0
                        'OK
                    Case 2250
                        ret = False
                        err_msg &= "指定したUNCパスでの接続がないため、切断できませんでした"
                    Case Else
                        ret = False
                        err_msg &= "切断に失敗しました、原因コード:" & ret_num.ToString
                End Select
            Catch ex As Exception
                ret = False
                err_msg &= "指定UNCパスの切断でエラーが発生しました、" & ex.Message
            End Try
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Performs the same prefix match, naming and skip rules as download_smb, but over FTP through
    ''' the ModuleFtp helpers, using server timestamps from GetFtpTimeStamp. Names from the server
    ''' listing are also passed through is_inside_folder before saving. It returns False when the
    ''' listing is empty or when a timestamp read or download fails, and the first such failure
    ''' stops the loop.
    ''' </summary>
    Friend Function download_ftp(ByRef err_msg As String, ByRef ListFname As List(Of String), ByVal header As String, ByVal company As CompanyStruct) As Boolean
        'FTPダウンロードを実行する
        If ftpCredential Is Nothing Then
            ftpCredential = New System.Net.NetworkCredential(company.ftp_user, company.ftp_pass)
        Else
            ftpCredential.UserName = company.ftp_user
            ftpCredential.Password = company.ftp_pass
        End If
        Dim flists() As String
        Dim fname, uri As String
        uri = ""
        If company.ftp_folder <> "" Then
            uri = company.ftp_host & "/" & company.ftp_folder & "/"
        Else
            uri = company.ftp_host & "/"
        End If
        uri = uri.Replace("//", "/")
        uri = "ftp://" & uri
        flists = ModuleFtp.GetFtpDirectoryList(err_msg, uri)
        ' An empty listing is treated as a failure, the same as a listing error.
        If flists.Length <= 0 Then
            Call Me.write_log("(x)ファイルリスト取得に失敗しました(" & err_msg & ")")
            Return False
        End If
        Dim ftimestamp As DateTime
        Dim fname_full As String
        Dim fsaveAsName As String
        Dim uri_full As String
        Dim ret_flag As Boolean = True


        For Each fname In flists
            If fname = "." Or fname = ".." Then Continue For
            'ヘッダー＋アクセスログか調べる
            If fname.StartsWith(header, StringComparison.CurrentCultureIgnoreCase) Then
                uri_full = uri & fname
                ' Any non-empty err_msg after this call is treated as a timestamp failure. It ends
                ' the whole loop, and the function returns False.
                ftimestamp = ModuleFtp.GetFtpTimeStamp(uri_full, err_msg)
                If err_msg <> "" Then
                    'タイムスタンプ取得ならず
                    Me.write_log("(x)" & fname & "のタイムスタンプ取得に失敗しました(" & err_msg & ")")
                    ret_flag = False
                    Exit For
                End If

                If company.save_folder <> "" Then
                    If IO.Directory.Exists(company.save_folder) = True Then

                        fsaveAsName = fname
                        If company.log_type = 1 Then
                            '統合ログ
                            fsaveAsName = header & String.Format("{0:d4}{1:d2}{2:d2}", ftimestamp.Year, ftimestamp.Month, ftimestamp.Day)
                        End If
                        fname_full = IO.Path.Combine(company.save_folder, fsaveAsName)
                        ' Path.Combine returns the second argument unchanged when it is rooted,
                        ' and ".." segments can climb out of the folder. A listed name that
                        ' resolves outside save_folder is logged and skipped, and ret_flag is left
                        ' unchanged.
                        If is_inside_folder(company.save_folder, fname_full) = False Then
                            Me.write_log("(x)" & fname & "は保存先フォルダー外を指すため保存しません")
                            Continue For
                        End If
                        If IO.File.Exists(fname_full) = False Then

                            ' A non-empty return from DownloadFtp is treated as a failed download.
                            err_msg = ModuleFtp.DownloadFtp(uri_full, fname_full)
                            If err_msg <> "" Then
                                'ファイル作成に失敗した
                                'タイムスタンプの取得を中止
                                Me.write_log("(x)" & fname & "のダウンロードに失敗しました(" & err_msg & ")")
                                ret_flag = False
                                Exit For
                            End If

                            'ファイル作成に成功した
                            '作成時刻変更する
                            Call IO.File.SetCreationTime(fname_full, ftimestamp)
                            '最終書き込み日時を変更する
                            Call IO.File.SetLastWriteTime(fname_full, ftimestamp)
                            Me.write_log("(o)" & fname & "をダウンロードしました")
                            ListFname.Add(fname_full)
                        Else
                            Me.write_log("(-)" & fname & "はダウンロード済みなのでダウンロードしません")
                        End If
                    End If
                End If
            End If
        Next
        Return ret_flag
    End Function
    ''' <summary>
    ''' Normalises both paths with GetFullPath and appends exactly one separator to the base. That
    ''' separator stops "C:\logs" from matching "C:\logs2\x". For example, base "C:\logs" and target
    ''' "C:\logs\..\x" resolve to "C:\logs\" and "C:\x", giving False. The comparison ignores case.
    ''' A target equal to the base itself also returns False, and any exception, such as invalid
    ''' path characters, returns False.
    ''' </summary>
    Private Function is_inside_folder(ByVal base_folder As String, ByVal target As String) As Boolean
        '保存先フォルダー内のパスか調べる
        Try
            Dim base_full As String = IO.Path.GetFullPath(base_folder).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            Dim target_full As String = IO.Path.GetFullPath(target)
            Return target_full.StartsWith(base_full, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Picks the file-name prefix, downloads through FTP or SMB according to connect_protocol, and
    ''' reports in log_sum how many files were newly copied, including copies made before a failure.
    ''' When CheckBox7 is checked, those files are then passed to del_ip_hostname_from_file along
    ''' with the current CheckBox1 state.
    ''' </summary>
    Friend Function download_log(ByRef err_msg As String, ByRef log_sum As Integer, ByVal company As CompanyStruct) As Boolean
        'ログをダウンロードする
        Dim ret As Boolean
        err_msg = ""
        '統合の場合はロテ、月日を付加する、
        Dim header As String = ""   'ファイルの開始文字列
        ' A non-empty header_name overrides the default prefix only when header_flag is set.
        ' Otherwise log_type 0, 1 or 2 chooses the prefix.
        If company.header_flag = True Then
            header = company.header_name
        End If
        If header = "" Then
            '自動で指定するAccessLog系のファイル名を付与
            If company.log_type = 0 Then
                header = "access_"
            ElseIf company.log_type = 1 Then
                header = "access_log."
            ElseIf company.log_type = 2 Then
                header = "access_log_"
            Else
                ' Returns before log_sum is reset, so on this path log_sum keeps whatever value
                ' the caller passed in.
                MessageBox.Show("ログタイプ(" & company.log_type & ")の指定が異常です", ApplicationName)
                Return False
            End If
        End If
        Dim ListFname As New List(Of String)
        log_sum = 0
        ret = False
        ' A connect_protocol other than ftp or smb leaves ret False, ListFname empty and err_msg
        ' "", so the result is False with log_sum 0.
        If company.connect_protocol = ENUM_CONNECT_PROTOCOL.ftp Then
            'ftp
            ret = download_ftp(err_msg, ListFname, header, company)
        ElseIf company.connect_protocol = ENUM_CONNECT_PROTOCOL.smb Then
            'UNC
            ret = download_smb(err_msg, ListFname, header, company)
        End If
        log_sum = ListFname.Count
        ' Only files copied in this run are post-processed. Files skipped as already downloaded
        ' are not touched.
        If CheckBox7.Checked = True AndAlso ListFname.Count > 0 Then
            Call del_ip_hostname_from_file(ListFname, CheckBox1.Checked, False)
        End If
        ListFname.Clear()
        Return ret
    End Function

#End Region

End Class
