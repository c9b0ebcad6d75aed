''' <summary>
''' Round-trips settings through the ini. Each test changes controls, saves with Button9, quits,
''' then starts a new main form on the same folder and reads the values back. The first test also
''' saves a second time and checks that a .bak appears. CheckTests checks that ticking a loaded
''' account or IP row enables save and sets the flag in the shared lists.
''' </summary>
Public Class SettingsTests
    <Fact>
    Public Sub Save_writes_ini_and_bak_and_a_restart_loads_everything_back()
        Dim dir As String = NewFolder()
        Dim frm As Form1 = StartMain(dir)
        Try
            frm.TextBox18.Text = "ログ取得結果"
            frm.TextBox17.Text = "from@example.com"
            frm.TextBox20.Text = "127.0.0.1"
            frm.RadioButton3.Checked = True
            frm.TextBox22.Text = "user"
            frm.TextBox21.Text = "pass"
            frm.TextBox9.Text = "a@example.com,b@example.com"
            frm.CheckBox74.Checked = True
            frm.CheckBox7.Checked = True
            frm.NumericUpDown1.Value = 30
            frm.DateTimePicker16.Value = Today.AddHours(3).AddMinutes(45)
            frm.TextBox24.Text = "http://127.0.0.1/support/"
            ' After these edits save is enabled; it turns off again once the ini is written.
            Assert.True(frm.Button9.Enabled)
            WithDialogs(Sub() ClickOn(frm.Button19), EditIp("192.168.0.1", "社内", True))
            ' The account uses log_type 1, which the list shows after restart as the access_log.X
            ' name.
            WithDialogs(Sub() ClickOn(frm.Button28), FillAccount("web1", host:="127.0.0.1:2121", user:="u", pass:="p", folder:="logs", save_folder:=dir, log_type:=1))

            ClickOn(frm.Button9)
            Assert.False(frm.Button9.Enabled)
            Assert.True(File.Exists(Path.Combine(dir, "AutoLogGetter.ini")))
            ' The .bak is only checked after a second save, once an ini already exists.
            frm.TextBox23.Text = "pop.example.com"
            ClickOn(frm.Button9)
            Assert.True(File.Exists(Path.Combine(dir, "AutoLogGetter.bak")))
        Finally
            Quit(frm)
        End Try

        ' A new form on the same folder means every value below must come from the saved ini.
        frm = StartMain(dir)
        Try
            Assert.Equal("ログ取得結果", frm.TextBox18.Text)
            Assert.Equal("from@example.com", frm.TextBox17.Text)
            Assert.True(frm.RadioButton3.Checked)
            Assert.Equal("pass", frm.TextBox21.Text)
            Assert.Equal("pop.example.com", frm.TextBox23.Text)
            Assert.Equal("a@example.com,b@example.com", frm.TextBox9.Text)
            Assert.True(frm.CheckBox74.Checked)
            Assert.True(frm.CheckBox7.Checked)
            Assert.Equal(30D, frm.NumericUpDown1.Value)
            ' Only the time of day is compared, not the picker's date.
            Assert.Equal(3, frm.DateTimePicker16.Value.Hour)
            Assert.Equal(45, frm.DateTimePicker16.Value.Minute)
            Assert.Equal("http://127.0.0.1/support/", frm.TextBox24.Text)
            Assert.Equal("192.168.0.1", frm.ListView1.Items(0).Text)
            Assert.Equal("社内", frm.ListView1.Items(0).SubItems(1).Text)
            Assert.True(frm.ListView1.Items(0).Checked)
            Assert.Equal(1, CompanyList.Count)
            Assert.Equal("web1", frm.ListView2.Items(0).Text)
            Assert.Equal("access_log.X", frm.ListView2.Items(0).SubItems(1).Text)
            Assert.Equal("127.0.0.1:2121", CompanyList(0).ftp_host)
            Assert.Equal(1, CompanyList(0).log_type)
            ' Freshly loaded settings count as saved, so save starts disabled.
            Assert.False(frm.Button9.Enabled)
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub No_accounts_are_saved_as_minus_one_and_load_as_none()
        Dim dir As String = NewFolder()
        Dim frm As Form1 = StartMain(dir)
        Try
            frm.TextBox18.Text = "x"
            ClickOn(frm.Button9)
        Finally
            Quit(frm)
        End Try
        ' Zero accounts are written as -1, the same value LicenseTests seeds, and load back as an
        ' empty list.
        Assert.Equal(-1, read_ini_int(Path.Combine(dir, "AutoLogGetter.ini"), "company.sum.int"))
        frm = StartMain(dir)
        Try
            Assert.Equal(0, frm.ListView2.Items.Count)
        Finally
            Quit(frm)
        End Try
    End Sub
End Class

Public Class CheckTests
    <Fact>
    Public Sub The_first_tick_on_a_loaded_row_enables_save_and_is_stored()
        Dim dir As String = NewFolder()
        Dim frm As Form1 = StartMain(dir)
        Try
            WithDialogs(Sub() ClickOn(frm.Button28), FillAccount("on", save_folder:=dir))
            WithDialogs(Sub() ClickOn(frm.Button28), FillAccount("off", save_folder:=dir))
            ' Unticked before saving, so the restart loads this row off and the tick below is its
            ' first change.
            frm.ListView2.Items(1).Checked = False
            WithDialogs(Sub() ClickOn(frm.Button19), EditIp("10.0.0.1", "", False))
            ClickOn(frm.Button9)
        Finally
            Quit(frm)
        End Try

        frm = StartMain(dir)
        Try
            frm.TabControl1.SelectedTab = frm.TabPage7
            frm.ListView2.Items(1).Checked = True
            ' A tick on a freshly loaded row counts as an unsaved change and is copied into
            ' CompanyList.
            Assert.True(frm.Button9.Enabled)
            Assert.True(CompanyList(1).use_flag)
            frm.TabControl1.SelectedTab = frm.TabPage6
            frm.ListView1.Items(0).Checked = True
            ' IP rows behave the same way, with DeleteIpList holding the flag.
            Assert.True(DeleteIpList(0).use_flag)
        Finally
            Quit(frm)
        End Try
    End Sub
End Class
