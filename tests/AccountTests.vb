''' <summary>
''' Drives the account tab of Form1 through adding, editing by double-click, unchecking, a cancelled
''' edit and a delete. After each step it checks that the global CompanyList and ListView2 hold the
''' same accounts in the same order. Each modal dialog that a click opens goes to the next
''' WithDialogs handler, in the order the dialogs appear.
''' </summary>
Public Class AccountTests
    <Fact>
    Public Sub Add_edit_uncheck_and_delete_keep_the_list_and_CompanyList_in_step()
        Dim dir As String = NewFolder()
        Dim frm As Form1 = StartMain(dir)
        Try
            frm.TabControl1.SelectedTab = frm.TabPage7
            ' FillAccount's protocol defaults to 1, which selects editor tab 0 and is stored as
            ' ftp. Its log_type defaults to 0, which shows as the .log.gz pattern checked below.
            WithDialogs(Sub() ClickOn(frm.Button28), FillAccount("ftp1", host:="127.0.0.1:2121", user:="u", pass:="p", folder:="logs", save_folder:=dir))
            ' Protocol 2 selects tab index 1 and is stored as smb. Log type 1 shows as the
            ' access_log.X pattern in column 1.
            WithDialogs(Sub() ClickOn(frm.Button28), FillAccount("unc1", protocol:=2, unc_path:="\\tmp\share", save_folder:=dir, log_type:=1))
            Assert.Equal(2, CompanyList.Count)
            Assert.Equal(ENUM_CONNECT_PROTOCOL.ftp, CType(CompanyList(0).connect_protocol, ENUM_CONNECT_PROTOCOL))
            Assert.Equal(ENUM_CONNECT_PROTOCOL.smb, CType(CompanyList(1).connect_protocol, ENUM_CONNECT_PROTOCOL))
            Assert.Equal("access_YYYYMMDD.log.gz", frm.ListView2.Items(0).SubItems(1).Text)
            Assert.Equal("access_log.X", frm.ListView2.Items(1).SubItems(1).Text)

            ' Edit by double-click: the editor opens on the stored fields; OK stores the new name.
            ' The double-click's own toggle of the check comes first, as on Windows.
            frm.ListView2.Items(1).Selected = True
            ' Although the item is unchecked here, the editor must still show the account as in
            ' use, and use_flag must be True after OK.
            frm.ListView2.Items(1).Checked = False
            WithDialogs(Sub() CallPrivate(frm.ListView2, "OnDoubleClick", EventArgs.Empty),
                        Sub(f As Form)
                            Dim ed As FrmEditAccount = CType(f, FrmEditAccount)
                            Assert.Equal("\\tmp\share", ed.TextBox9.Text)
                            Assert.Equal(1, ed.TabControl1.SelectedIndex)
                            Assert.True(ed.CheckBox1.Checked)
                            ed.TextBox1.Text = "unc2"
                            ClickOn(ed.Button1)
                        End Sub)
            Assert.Equal("unc2", CompanyList(1).account_name)
            Assert.Equal("unc2", frm.ListView2.Items(1).Text)
            Assert.True(CompanyList(1).use_flag)

            ' Unchecking a row writes straight through to the account's use_flag, with no dialog.
            frm.ListView2.Items(0).Checked = False
            Assert.False(CompanyList(0).use_flag)

            ' A cancelled editor changes nothing.
            frm.ListView2.Items(0).Selected = True
            ' Button27 edits the selected row, and Button2 closes the editor without storing.
            WithDialogs(Sub() ClickOn(frm.Button27), Sub(f As Form) ClickOn(CType(f, FrmEditAccount).Button2))
            Assert.Equal("ftp1", CompanyList(0).account_name)

            ' Button26 asks for confirmation, answered Yes. The entry that survives, moved to
            ' index 0 in both lists, is unc2.
            WithDialogs(Sub() ClickOn(frm.Button26), Reply(DialogResult.Yes))
            Assert.Equal(1, CompanyList.Count)
            Assert.Equal(1, frm.ListView2.Items.Count)
            Assert.Equal("unc2", CompanyList(0).account_name)
            Assert.Equal("unc2", frm.ListView2.Items(0).Text)
        Finally
            Quit(frm)
        End Try
    End Sub
End Class
