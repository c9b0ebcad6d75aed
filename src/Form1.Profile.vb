' Loads saved settings from an INI file in the application folder into the form's controls and
' into the CompanyList and DeleteIpList collections. At a chosen time of day, Timer1 downloads
' logs for each enabled company entry and can then mail a report. Form1_Load runs the startup
' once: it creates frm_message, which write_log, get_message and clear_message all forward to,
' then calls load_profile, fills in default URLs, starts Timer1 and creates frm_version. Closing
' the window is turned into minimizing unless force_exit is set or the application or system is
' ending. Before a download, check_condition picks the FTP or SMB settings check, whose result
' lists any missing settings.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns without touching any control when the INI file is absent or the first read fails, so
    ''' controls keep their designer values. If the second, per-company read fails, the common
    ''' settings stay applied but no companies are loaded.
    ''' </summary>
    Public Sub load_profile()
        Dim inifile_path As String = IO.Path.Combine(ApplicationPath, ApplicationName & ".ini")

        If Not IO.File.Exists(inifile_path) Then
            Return
        End If

        Dim CommonConfig As New Collections.Hashtable
        ' The first read asks only for the fixed keys. The per-company keys depend on company.sum
        ' and are read in a second pass below.
        Dim keyStr() As String = get_config_keys()

        If Not read_ini_file(inifile_path, keyStr, CommonConfig) Then
            Exit Sub
        End If

        ApplicationLicenseKey = CStr(CommonConfig("license.key.str"))
        ApplicationLicenseEmail = CStr(CommonConfig("license.email.str"))

        ' ApplicationLicenseMode, set from check_key here, is read by set_version, by the
        ' unsaved-changes prompt on close and by the trial reminder in Timer1_Tick.
        If check_key(ApplicationLicenseKey) Then
            ApplicationLicenseMode = True
        Else
            ApplicationLicenseMode = False
        End If

        CheckBox5.Checked = CBool(CommonConfig("common.minimum.bool"))

        Dim cur_time As DateTime = Now
        ' Builds today's year/month/day followed by the stored time text, such as "09:30". Only
        ' the hour and minute matter later, because the picker shows HH:mm.
        Dim tmp_date_str As String = String.Format("{0}/{1}/{2} {3}", cur_time.Year, cur_time.Month, cur_time.Day, CStr(CommonConfig("common.get_time.str")))
        Dim tmp_date As DateTime

        ' If the text does not parse, tmp_date stays DateTime.MinValue. That value is below the
        ' picker's MinDate, so the assignment throws and the empty Catch keeps the picker's
        ' current value.
        DateTime.TryParse(tmp_date_str, tmp_date)

        Try
            DateTimePicker16.Value = tmp_date
        Catch ex As Exception

        End Try
        CheckBox74.Checked = CBool(CommonConfig("common.notify.bool"))
        TextBox9.Text = CStr(CommonConfig("common.email.str"))
        CheckBox3.Checked = CBool(CommonConfig("common.clear.bool"))
        CheckBox4.Checked = CBool(CommonConfig("common.play_sound.bool"))
        TextBox16.Text = CStr(CommonConfig("common.sound_fname.str"))
        CheckBox7.Checked = CBool(CommonConfig("common.delete_ip.bool"))
        CheckBox1.Checked = CBool(CommonConfig("common.delete_log.bool"))

        ListView1.Items.Clear()
        ' Entries are separated by tabs, each as "flag,address,comment", and a flag of "1" means
        ' checked. For example "1,a,x<tab>0,b,y" gives two rows, the first checked. Entries with
        ' fewer than three comma fields are skipped, and a comment containing a comma is cut at
        ' that comma.
        Dim ip_list As String = CStr(CommonConfig("common.delete_list.str"))

        If ip_list <> "" Then
            Dim ip_list_arr() As String
            ip_list_arr = Split(ip_list, vbTab)
            Dim i As Integer
            Dim ip_info_arr() As String
            If ip_list_arr.Length > 0 Then
                For i = 0 To ip_list_arr.Length - 1
                    ip_info_arr = Split(ip_list_arr(i), ",")
                    If ip_info_arr.Length >= 3 Then
                        Dim enable As Boolean = False
                        If ip_info_arr(0) = "1" Then
                            enable = True
                        End If
                        Dim lvi As New ListViewItem(ip_info_arr(1))
                        lvi.Checked = enable
                        lvi.SubItems.Add(ip_info_arr(2))
                        ListView1.Items.Add(lvi)

                        ' Each row added to ListView1 gets a matching DeleteStruct appended to
                        ' DeleteIpList, so their indexes line up. This method does not clear
                        ' DeleteIpList, so callers must clear it first, as Form1_Load does.
                        Dim del_ip As DeleteStruct
                        del_ip = New DeleteStruct
                        del_ip.use_flag = enable
                        del_ip.ip_address = ip_info_arr(1)
                        del_ip.comment = ip_info_arr(2)
                        del_ip.load_flag = False
                        DeleteIpList.Add(del_ip)

                    End If
                Next
            End If
        End If

        TextBox18.Text = CStr(CommonConfig("common.subject.str"))
        TextBox17.Text = CStr(CommonConfig("common.from.str"))
        TextBox20.Text = CStr(CommonConfig("common.smtp_server.str"))
        ' Any value other than 2 or 3, such as 0 from a missing key, is normalised to 1 and
        ' selects RadioButton1. As a result set_auth_panel only receives 1, 2 or 3.
        Dim smtp_auth As Integer = CInt(CommonConfig("common.smtp_auth.int"))
        Select Case smtp_auth
            Case 2
                RadioButton2.Checked = True
            Case 3
                RadioButton3.Checked = True
            Case Else
                smtp_auth = 1
                RadioButton1.Checked = True
        End Select
        set_auth_panel(smtp_auth)
        TextBox23.Text = CStr(CommonConfig("common.pop_server.str"))
        TextBox22.Text = CStr(CommonConfig("common.smtp_user.str"))
        TextBox21.Text = CStr(CommonConfig("common.smtp_pass.str"))
        CheckBox6.Checked = CBool(CommonConfig("common.ver_check_flag.bool"))
        ' Out-of-range day counts fall back to VersionCheckDefaultDays, because assigning a value
        ' outside Minimum..Maximum to a NumericUpDown throws.
        Dim ver_check_term As Integer = CInt(CommonConfig("common.ver_check_term.int"))
        If ver_check_term > NumericUpDown1.Maximum Then
            ver_check_term = VersionCheckDefaultDays
        ElseIf ver_check_term < NumericUpDown1.Minimum Then
            ver_check_term = VersionCheckDefaultDays
        End If
        NumericUpDown1.Value = ver_check_term
        Dim ver_check_date_str As String = CStr(CommonConfig("common.ver_check_date.str"))
        ' An empty or unparseable stored date resets VersionCheckDate to the current time.
        If ver_check_date_str = "" Then
            VersionCheckDate = Now
        Else
            Try
                If Not DateTime.TryParse(ver_check_date_str, VersionCheckDate) Then VersionCheckDate = Now
            Catch ex As Exception
                VersionCheckDate = Now
            End Try
        End If
        ' Timer2's interval comes from VersionCheckDateTerm, not from the day count in
        ' NumericUpDown1. The timer runs only while the version-check option is on.
        Timer2.Interval = VersionCheckDateTerm
        Timer2.Enabled = CBool(CommonConfig("common.ver_check_flag.bool"))

        TextBox24.Text = CStr(CommonConfig("common.support_url.str"))
        TextBox25.Text = CStr(CommonConfig("common.version_url.str"))

        Dim log_type As Integer = 0
        ' A count of 0, which is also what a missing key gives, becomes 2 so a fresh configuration
        ' still gets two company slots. Negative counts become 0 and skip the company section
        ' entirely.
        Dim sum As Integer = CInt(CommonConfig("company.sum.int"))
        If sum = 0 Then
            sum = 2
        ElseIf sum < 0 Then
            sum = 0
        End If

        CompanyList.Clear()
        ListView2.Items.Clear()

        If sum > 0 Then

            ' Each company has fifteen keys, so sum 2 gives indices 0–29: company 1 uses 0–14 and
            ' company 2 uses 15–29. tmp_pos advances once per key, so adding a key means changing
            ' the 15 as well.
            Dim key_str((sum * 15) - 1) As String
            Dim tmp_pos As Integer
            Dim tmp_idx As Integer
            tmp_pos = 0

            For tmp_idx = 1 To sum
                key_str(tmp_pos) = "company.enable" & tmp_idx & ".bool"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.tabname" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.title" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.type" & tmp_idx & ".int"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.save_folder" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.connect_protocol" & tmp_idx & ".int"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.header_flag" & tmp_idx & ".bool"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.header_name" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.ftp_host" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.ftp_user" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.ftp_pass" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.ftp_folder" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.unc_path" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.unc_user" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
                key_str(tmp_pos) = "company.unc_pass" & tmp_idx & ".str"
                tmp_pos = tmp_pos + 1
            Next

            Dim CompanyConfig As New Collections.Hashtable
            If Not read_ini_file(inifile_path, key_str, CompanyConfig) Then
                Exit Sub
            End If

            For tmp_idx = 1 To sum
                Dim tmp_company As CompanyStruct
                tmp_company = New CompanyStruct

                tmp_company.use_flag = CBool(CompanyConfig("company.enable" & tmp_idx & ".bool"))
                tmp_company.account_name = CStr(CompanyConfig("company.tabname" & tmp_idx & ".str"))
                tmp_company.title = CStr(CompanyConfig("company.title" & tmp_idx & ".str"))
                log_type = CInt(CompanyConfig("company.type" & tmp_idx & ".int"))
                ' A type outside 0..LogTypeName.Length-1 becomes 0, so log_type stays a valid
                ' index into LogTypeName.
                If log_type < 0 Or log_type >= LogTypeName.Length Then
                    log_type = 0
                End If
                tmp_company.log_type = log_type
                tmp_company.save_folder = CStr(CompanyConfig("company.save_folder" & tmp_idx & ".str"))
                tmp_company.connect_protocol = CInt(CompanyConfig("company.connect_protocol" & tmp_idx & ".int"))
                ' A protocol of zero or below defaults to FTP. Positive values are kept even when
                ' they are neither FTP nor SMB; check_condition then reports that no protocol is
                ' set.
                If tmp_company.connect_protocol <= 0 Then
                    tmp_company.connect_protocol = ENUM_CONNECT_PROTOCOL.ftp
                End If
                tmp_company.header_flag = CBool(CompanyConfig("company.header_flag" & tmp_idx & ".bool"))
                tmp_company.header_name = CStr(CompanyConfig("company.header_name" & tmp_idx & ".str"))
                tmp_company.ftp_host = CStr(CompanyConfig("company.ftp_host" & tmp_idx & ".str"))
                tmp_company.ftp_user = CStr(CompanyConfig("company.ftp_user" & tmp_idx & ".str"))
                tmp_company.ftp_pass = CStr(CompanyConfig("company.ftp_pass" & tmp_idx & ".str"))
                tmp_company.ftp_folder = CStr(CompanyConfig("company.ftp_folder" & tmp_idx & ".str"))
                tmp_company.unc_path = CStr(CompanyConfig("company.unc_path" & tmp_idx & ".str"))
                tmp_company.unc_user = CStr(CompanyConfig("company.unc_user" & tmp_idx & ".str"))
                tmp_company.unc_pass = CStr(CompanyConfig("company.unc_pass" & tmp_idx & ".str"))
                tmp_company.load_flag = False

                ' CompanyList and ListView2 are filled in the same order, so row i of the list
                ' view is CompanyList(i).
                CompanyList.Add(tmp_company)

                Dim lvi As New ListViewItem(tmp_company.account_name)
                lvi.Checked = tmp_company.use_flag
                lvi.SubItems.Add(get_logname(tmp_company))
                ListView2.Items.Add(lvi)
            Next

        End If

    End Sub

    ''' <summary>
    ''' frm_version must already exist, so this runs only after Form1_Load creates it. The label is
    ''' green for licensed mode and red for evaluation mode.
    ''' </summary>
    Friend Sub set_version()
        If ApplicationLicenseMode Then
            frm_version.Label5.Text = "製品版"
            frm_version.Label5.ForeColor = Color.Green
        Else
            frm_version.Label5.Text = "評価版"
            frm_version.Label5.ForeColor = Color.Red
        End If

        frm_version.Label2.Text = ApplicationCopyright
        frm_version.Label3.Text = "Version" & ApplicationVersion
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Closes for any reason other than Application.Exit, Task Manager or Windows shutdown are
        ' cancelled and turned into a minimize. A set force_exit skips this check and lets the
        ' close continue.
        If force_exit Then
            '何もしない
        ElseIf e.CloseReason <> CloseReason.ApplicationExitCall AndAlso e.CloseReason <> CloseReason.TaskManagerClosing AndAlso e.CloseReason <> CloseReason.WindowsShutDown Then

            e.Cancel = True
            WindowState = FormWindowState.Minimized
            after_minimize(True)
            Return

        End If

        ' Button9 being enabled serves as the unsaved-changes indicator (see
        ' enable_save/disable_save), and the prompt appears only in licensed mode. Answering No
        ' cancels the close and clears force_exit, so a later close goes back to minimizing.
        If ApplicationLicenseMode AndAlso Button9.Enabled Then
            Dim tmp_msg As String = "設定を保存していませんが、終了してもよろしいですか?"
            Dim ret As DialogResult = MessageBox.Show(tmp_msg, ApplicationName, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If ret = Windows.Forms.DialogResult.No Then
                e.Cancel = True
                force_exit = False
                Exit Sub
            End If
        End If

        ' The tray icon is hidden only when the close really goes ahead.
        NotifyIcon1.Visible = False
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mono raises Load again each time it recreates the window (Visible, ShowInTaskbar); the
        ' work below is done once, as on Windows.
        If frm_message IsNot Nothing Then Exit Sub

        ' enable_save_button is False while load_profile fills the controls and is set True only
        ' after all startup filling is done.
        enable_save_button = False

        ' frm_message has to exist before Timer1 starts, because write_log and the other wrappers
        ' call it without a null check.
        frm_message = New FrmMessage

        ' With the custom HH:mm format and up/down arrows, the picker becomes an hour-minute
        ' selector. Timer1_Tick reads only its Hour and Minute.
        DateTimePicker16.Format = DateTimePickerFormat.Custom
        DateTimePicker16.CustomFormat = "HH:mm"
        DateTimePicker16.ShowUpDown = True

        ' Clearing here is needed because load_profile appends to DeleteIpList without clearing
        ' it.
        CompanyList.Clear()
        ListView2.Items.Clear()
        DeleteIpList.Clear()
        ListView1.Items.Clear()

        load_profile()

        If TextBox24.Text = "" Then
            TextBox24.Text = ApplicationSupportUrl
        End If

        ' A stored version-check URL without a trailing slash gets one appended. An empty value
        ' takes ApplicationCheckUrl as it is.
        If TextBox25.Text = "" Then
            TextBox25.Text = ApplicationCheckUrl
        ElseIf Not TextBox25.Text.EndsWith("/") Then
            TextBox25.AppendText("/")
        End If

        ' Minimized once the form is shown: under Mono, hiding it from inside Show makes Show wait
        ' forever for the recreated window.
        If CheckBox5.Checked Then
            BeginInvoke(New EventHandler(AddressOf 最小化ToolStripMenuItem_Click), Me, EventArgs.Empty)
        End If

        NotifyIcon1.Text = ApplicationName & " " & ApplicationVersion

        ' The scheduled run fires only on a tick inside the chosen minute. An interval of a minute
        ' or more could skip that minute and miss the day's run.
        Timer1.Interval = ApplicationIntervalTime

        Timer1.Start()

        TabControl1.SelectedIndex = 0

        enable_save_button = True

        ' frm_version is created last and given this form as p_form before set_version fills its
        ' labels.
        frm_version = New FrmVersion
        frm_version.p_form = Me
        set_version()
    End Sub

    ''' <summary>
    ''' write_log, get_message and clear_message only forward to frm_message. Timer1_Tick mails
    ''' get_message's text as the report body and may empty it with clear_message after a successful
    ''' send.
    ''' </summary>
    Private Sub write_log(ByVal msg As String)
        frm_message.write_log(msg)
    End Sub

    Private Function get_message() As String
        Return frm_message.get_message()
    End Function

    Private Sub clear_message()
        frm_message.clear_message()
    End Sub

    ''' <summary>
    ''' Returns an empty string when the chosen protocol's settings are complete, otherwise a
    ''' message. Timer1_Tick calls get_log only when the result is empty.
    ''' </summary>
    Private Function check_condition(ByVal company As CompanyStruct) As String
        Dim msg As String = ""

        If company.connect_protocol = ENUM_CONNECT_PROTOCOL.ftp Then
            msg = check_ftp_condition(company.ftp_host, company.ftp_user, company.ftp_pass, company.ftp_folder, company.save_folder)
        ElseIf company.connect_protocol = ENUM_CONNECT_PROTOCOL.smb Then
            msg = check_smb_condition(company.unc_path, company.unc_user, company.unc_pass, company.save_folder)
        Else
            msg = "接続プロトコルが指定されていません"
        End If

        Return msg
    End Function

    ''' <summary>
    ''' Each blank field adds its label to one list, separated by the Japanese comma, so all gaps
    ''' are reported together. For example, a blank user and password give "…：ユーザ名、パスワード".
    ''' save_folder reports either blank or nonexistent, never both, and the function returns ""
    ''' when everything is set.
    ''' </summary>
    Public Function check_ftp_condition(ByVal ftp_host As String, ByVal ftp_user As String, ByVal ftp_pass As String, ByVal ftp_folder As String, ByVal save_folder As String) As String

        Dim condition_error As String
        Dim condition_msg As String
        condition_msg = ""
        condition_error = ""

        If ftp_host = "" Then
            If condition_error <> "" Then
                condition_error += "、"
            End If
            condition_error += "ホスト名"
        End If
        If ftp_user = "" Then
            If condition_error <> "" Then
                condition_error += "、"
            End If
            condition_error += "ユーザ名"
        End If
        If ftp_pass = "" Then
            If condition_error <> "" Then
                condition_error += "、"
            End If
            condition_error += "パスワード"
        End If
        If ftp_folder = "" Then
            If condition_error <> "" Then
                condition_error += "、"
            End If
            condition_error += "ホストの初期フォルダ"
        End If
        If save_folder = "" Then
            If condition_error <> "" Then
                condition_error += "、"
            End If
            condition_error += "保存先フォルダ"
        ElseIf Not IO.Directory.Exists(save_folder) Then
            If condition_error <> "" Then
                condition_error += "、"
            End If
            condition_error += "保存先フォルダが存在しません"
        End If

        If condition_error <> "" Then
            condition_msg = "接続条件が設定されていません：" & condition_error
        End If

        Return condition_msg

    End Function

    ''' <summary>
    ''' Only the UNC path and the local save folder are checked, so unc_user and unc_pass may be
    ''' blank.
    ''' </summary>
    Public Function check_smb_condition(ByVal unc_path As String, ByVal unc_user As String, ByVal unc_pass As String, ByVal save_folder As String) As String

        Dim condition_error As String
        Dim condition_msg As String
        condition_msg = ""
        condition_error = ""

        If unc_path = "" Then
            If condition_error <> "" Then
                condition_error += "、"
            End If
            condition_error += "UNCパス名"
        End If
        If save_folder = "" Then
            If condition_error <> "" Then
                condition_error += "、"
            End If
            condition_error += "保存先フォルダ"
        ElseIf Not IO.Directory.Exists(save_folder) Then
            If condition_error <> "" Then
                condition_error += "、"
            End If
            condition_error += "保存先フォルダが存在しません"
        End If

        If condition_error <> "" Then
            condition_msg = "接続条件が設定されていません：" & condition_error
        End If

        Return condition_msg
    End Function

    ''' <summary>
    ''' Logs a success line with download_log's count or a failure line with its error text. It
    ''' returns download_log's result so Timer1_Tick can stop processing the remaining companies.
    ''' </summary>
    Private Function get_log(ByVal company As CompanyStruct) As Boolean
        Dim record_msg As String = ""

        Dim error_msg As String = ""
        Dim log_sum As Integer = 0
        Dim result As Boolean

        result = download_log(error_msg, log_sum, company)

        If result Then
            record_msg = "(o)" & log_sum & "個のログを取得しました"
        Else
            record_msg = "(x)取得できませんでした(" & error_msg & ")"
        End If

        write_log(record_msg)

        Return result
    End Function

    ''' <summary>
    ''' Checks the mail settings first: sender and SMTP server always, the POP server plus user and
    ''' password for POP before SMTP, and user and password for SMTP AUTH. Any gap is logged and
    ''' returns False with sent_sum 0.
    ''' </summary>
    Private Function send_report(ByVal email_str As String, ByVal msg As String, ByRef sent_sum As Integer) As Boolean

        sent_sum = 0

        If TextBox17.Text = "" Then
            write_log("メール送信する時は「メール＞差出人のアドレス」を設定してください")
            Return False
        End If

        If TextBox20.Text = "" Then
            write_log("メール送信する時は「メール＞SMTPサーバー名」を設定してください")
            Return False
        End If

        If RadioButton2.Checked Then
            '「POP before SMTP」の時
            If TextBox23.Text = "" Then
                write_log("POP before SMTPを利用する場合は、「メール＞送信方法＞POPサーバー名」を設定してください")
                Return False
            ElseIf TextBox22.Text = "" OrElse TextBox21.Text = "" Then
                write_log("POP before SMTPを利用する場合はユーザ名とパスワードを設定してください")
                Return False
            End If
        End If

        If RadioButton3.Checked Then
            '「SMTP AUTH」の時
            If TextBox22.Text = "" OrElse TextBox21.Text = "" Then
                write_log("SMTP AUTHを利用する場合はユーザ名とパスワードを設定してください")
                Return False
            End If
        End If


        Dim tmp_msg As String

        Dim to_adr() As String
        ' Recipients come from get_email_arr; blank entries in the result are skipped below rather
        ' than treated as errors.
        to_adr = get_email_arr(email_str)

        Dim result As Boolean = True

        Dim subject As String = TextBox18.Text
        If subject = "" Then
            subject = ApplicationName
        End If

        ' The subject always gets the fixed suffix; an empty subject first falls back to
        ' ApplicationName.
        subject = subject & "(ログ自動取得結果)"

        tmp_msg = ""
        tmp_msg = tmp_msg & ApplicationName & " " & ApplicationVersion & vbCrLf
        tmp_msg = tmp_msg & "ログの自動取得を完了しました" & vbCrLf
        tmp_msg = tmp_msg & vbCrLf
        tmp_msg = tmp_msg & msg

        result = True
        Dim idx As Integer
        Dim tmp_result As String

        ' One mail goes to each non-blank address, and sent_sum counts attempts including a
        ' failing one. The first failure logs its error and stops, so three addresses with the
        ' second failing return False with sent_sum 2.
        For idx = 0 To to_adr.GetUpperBound(0)
            If to_adr(idx) <> "" Then
                sent_sum += 1
                tmp_result = ""
                result = send_attach_email(Nothing, subject, tmp_msg, to_adr(idx), tmp_result)
                If Not result Then
                    write_log(tmp_result)
                    result = False
                    Exit For
                End If
            End If
        Next

        Return result

    End Function


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Static locals keep state across ticks. check_watch_start holds the scheduled time
        ' already run, so many ticks in the matching minute still give one run per day.
        Static check_watch_start As DateTime

        Static checktime1 As Stopwatch = Nothing
        Static checkerror As Stopwatch = Nothing

        If checktime1 Is Nothing Then
            checktime1 = New Stopwatch
            checktime1.Start()
        End If

        ' In evaluation mode, once 50 minutes have passed since the first tick, a reminder appears
        ' every 10 minutes. checkerror is reset before the modal box, so ticks arriving while it
        ' is open find under 10 minutes and show no second box; the next 10 minutes count from
        ' when it is closed.
        If Not ApplicationLicenseMode Then
            If checktime1.ElapsedMilliseconds > (50 * 60 * 1000) Then
                If checkerror Is Nothing Then
                    checkerror = New Stopwatch
                    checkerror.Start()
                End If
                If checkerror.ElapsedMilliseconds > (10 * 60 * 1000) Then
                    checkerror.Reset()
                    checkerror.Stop()
                    MessageBox.Show("現在ご使用中のAutoLogGetterは試用版です。" & vbCrLf & "継続してご利用いただくにはライセンスをお買い求めください。" & vbCrLf & vbCrLf & "ご購入方法は、弊社Webページをご参照ください。" & vbCrLf & "ツールメニュー「ヘルプ(H)」→「Webマニュアル(W)」で開けます。" & vbCrLf & vbCrLf & "よろしくお願いいたします。", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    checkerror.Start()
                End If
            End If
        Else
            ' In licensed mode both stopwatches are stopped, which freezes the reminder countdown.
            If Not checktime1 Is Nothing Then
                checktime1.Stop()
            End If
            If Not checkerror Is Nothing Then
                checkerror.Stop()
            End If
        End If

        Dim current_datetime As DateTime = DateTime.Now
        ' Both values are cut to the minute and parsed back, so they are equal only during the
        ' picker's hour:minute. With the picker at 09:30, any tick from 09:30:00 to 09:30:59
        ' matches.
        Dim current_date_str As String = String.Format("{0}/{1}/{2} {3}:{4}:00", current_datetime.Year, current_datetime.Month, current_datetime.Day, current_datetime.Hour, current_datetime.Minute)
        Dim send_datetime As DateTime = DateTime.Parse(current_date_str)

        Dim get_date_str As String = String.Format("{0}/{1}/{2} {3}:{4}:00", current_datetime.Year, current_datetime.Month, current_datetime.Day, DateTimePicker16.Value.Hour, DateTimePicker16.Value.Minute)
        Dim get_datetime As DateTime = DateTime.Parse(get_date_str)

        ' get_datetime includes today's date, so it differs from check_watch_start the next day
        ' and the run repeats daily. Within one minute, the second condition blocks repeats.
        If send_datetime = get_datetime And get_datetime <> check_watch_start Then
            check_watch_start = get_datetime
            Dim result As Boolean = False

            Dim proc_idx As Integer
            Dim tmp_str As String

            ' Disabled entries are only logged, and entries with incomplete settings are logged
            ' and skipped without stopping. The first failed download ends the loop for the
            ' remaining companies.
            For proc_idx = 0 To CompanyList.Count - 1
                If CompanyList(proc_idx).use_flag Then
                    write_log("<<< " & CompanyList(proc_idx).account_name & "のログをダウンロードします >>>")
                    tmp_str = check_condition(CompanyList(proc_idx))
                    If tmp_str <> "" Then
                        write_log(tmp_str)
                    Else
                        result = get_log(CompanyList(proc_idx))
                        If Not result Then
                            Exit For
                        End If
                    End If
                Else
                    write_log("<<< " & CompanyList(proc_idx).account_name & "のログは自動取得しません >>>")
                End If
            Next

            ' The sound and the report follow the loop whatever the download results were.
            If CheckBox4.Checked Then
                play_done_sound()
            End If

            If CheckBox74.Checked Then
                ' レポートメールを送る
                Dim sent_sum As Integer = 0
                ' The report body is the whole message text. It is cleared only after a successful
                ' send with CheckBox3 on, so text from a failed send is included again next time.
                result = send_report(TextBox9.Text, get_message(), sent_sum)
                If result Then
                    If CheckBox3.Checked Then
                        clear_message()
                    End If
                    write_log(sent_sum & "通のレポートメールを送信しました")
                Else
                    write_log("レポートメールの送信に失敗しました(送信数:" & sent_sum & ")")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Button9's enabled state is what FormClosing treats as unsaved changes; the func argument is
    ''' not used.
    ''' </summary>
    Public Sub enable_save(Optional ByVal func As String = "")
        Button9.Enabled = True
    End Sub

    Public Sub disable_save()
        Button9.Enabled = False
    End Sub
    ''' <summary>
    ''' Mode 1 disables the POP server, user and password boxes, mode 2 enables all three, and mode
    ''' 3 enables user and password only, matching what send_report requires. Button17 is enabled in
    ''' each case, and other values change nothing.
    ''' </summary>
    Private Sub set_auth_panel(ByVal auth_type As Integer)

        Select Case auth_type
            Case 1
                TextBox23.Enabled = False
                TextBox22.Enabled = False
                TextBox21.Enabled = False
                Button17.Enabled = True
            Case 2
                TextBox23.Enabled = True
                TextBox22.Enabled = True
                TextBox21.Enabled = True
                Button17.Enabled = True
            Case 3
                TextBox23.Enabled = False
                TextBox22.Enabled = True
                TextBox21.Enabled = True
                Button17.Enabled = True
        End Select

    End Sub
End Class
