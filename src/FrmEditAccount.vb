''' <summary>
''' Shows one account's settings in a dialog and hands the edited values back through public fields.
''' The caller fills the fields, and Load copies them into the controls. OK copies the controls back
''' and sets result to OK; Cancel sets result to Cancel and leaves the fields as they were. The
''' caller reads result after the form closes. p_frm must be set before the connection test button
''' is pressed, because the test calls its FTP check and connect methods.
''' </summary>
Public Class FrmEditAccount
    Friend p_frm As Form1
    ''' <summary>
    ''' Only the OK and Cancel buttons set this, so closing the window any other way leaves the
    ''' value it already held.
    ''' </summary>
    Public result As DialogResult

    Public use_flag As Boolean
    Public account_name As String
    Public title As String
    Public log_type As Integer
    Public save_folder As String
    ''' <summary>
    ''' OK sets this to the selected tab index plus one, so the first tab gives 1; Load never reads
    ''' it.
    ''' </summary>
    Public connect_protocol As Integer
    Public header_flag As Boolean
    Public header_name As String
    Public ftp_host As String
    Public ftp_user As String
    Public ftp_pass As String
    Public ftp_folder As String
    Public unc_path As String
    Public unc_user As String
    Public unc_pass As String

    Private Sub FrmEditAccount_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBox1.Items.AddRange(LogTypeName)
        CheckBox1.Checked = use_flag
        TextBox1.Text = account_name
        TextBox2.Text = title
        ' log_type must be -1 or a valid index into LogTypeName, otherwise setting SelectedIndex
        ' throws.
        ComboBox1.SelectedIndex = log_type
        TextBox3.Text = save_folder
        CheckBox2.Checked = header_flag
        TextBox4.Text = header_name
        TextBox5.Text = ftp_host
        TextBox6.Text = ftp_user
        TextBox7.Text = ftp_pass
        TextBox8.Text = ftp_folder
        TextBox9.Text = unc_path
        TextBox10.Text = unc_user
        TextBox11.Text = unc_pass
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        use_flag = CheckBox1.Checked
        account_name = TextBox1.Text
        title = TextBox2.Text
        log_type = ComboBox1.SelectedIndex
        save_folder = TextBox3.Text
        connect_protocol = TabControl1.SelectedIndex + 1
        header_flag = CheckBox2.Checked
        header_name = TextBox4.Text
        ftp_host = TextBox5.Text
        ftp_user = TextBox6.Text
        ftp_pass = TextBox7.Text
        ftp_folder = TextBox8.Text
        unc_path = TextBox9.Text
        unc_user = TextBox10.Text
        unc_pass = TextBox11.Text
        result = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        result = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fbd As New FolderBrowserDialog
        ' The folder browser opens at the folder already typed, and the text box changes only when
        ' the user confirms.
        fbd.SelectedPath = TextBox3.Text
        If fbd.ShowDialog() = DialogResult.OK Then
            TextBox3.Text = fbd.SelectedPath
        End If
    End Sub

    '接続テスト
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The test reads the text boxes rather than the saved fields, so it works before OK; if
        ' the check returns any message, the test stops before connecting.
        Dim msg As String = p_frm.check_ftp_condition(TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text, TextBox3.Text)
        If msg <> "" Then
            MessageBox.Show(msg, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim err_msg As String = ""
        If p_frm.connect_ftp_test(err_msg, TextBox5.Text, TextBox6.Text, TextBox7.Text, TextBox8.Text) Then
            MessageBox.Show("(o)接続は成功しました", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("(x)接続は失敗しました" & vbCrLf & err_msg, ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
End Class
