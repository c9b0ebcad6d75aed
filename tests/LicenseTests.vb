''' <summary>
''' Drives the license parts of the main window through their dialogs. One test seeds the ini with a
''' key that does not register, walks the version dialog into the registration dialog and back, and
''' checks that the program stays in trial mode. The other types wrong keys into the registration
''' form and checks that each is refused by a message box and that nothing reaches the ini. Both
''' start the main form in a new folder and quit it in Finally, so a failed assertion does not leave
''' the window running.
''' </summary>
Public Class LicenseTests
    <Fact>
    Public Sub Version_dialog_shows_trial_and_version_and_opens_registration_with_the_stored_key()
        Dim dir As String = NewFolder()
        ' The seeded key does not pass the check, so the version dialog must show the trial label
        ' and ApplicationLicenseMode stays False; company.sum.int -1 is how the ini stores no
        ' accounts.
        write_ini_file(Path.Combine(dir, "AutoLogGetter.ini"), New Hashtable From {{"license.key.str", "WRONGKEY00"}, {"license.email.str", "a@example.com"}, {"company.sum.int", -1}})
        Dim frm As Form1 = StartMain(dir)
        Try
            Dim texts As New List(Of String)
            ' Each handler takes the next dialog that opens, and texts gathers the labels and
            ' fields in the order they are read, which is the order the Assert.Equal below
            ' expects.
            WithDialogs(Sub() ClickOn(frm.ToolStripMenuItem4),
                        Sub(f As Form)
                            Dim ver As FrmVersion = CType(f, FrmVersion)
                            texts.Add(ver.Label5.Text)
                            texts.Add(ver.Label3.Text)
                            ' The version dialog stays open under the registration dialog, so it is passed over.
                            WithDialogs(Sub() ClickOn(ver.Button2), Sub(v As Form) Return,
                                        Sub(r As Form)
                                            texts.Add(CType(r, FrmRegist).TextBox1.Text)
                                            texts.Add(CType(r, FrmRegist).TextBox2.Text)
                                            ' Cancelling leaves the registration unsubmitted, so
                                            ' the stored key and trial mode are still in force
                                            ' when the asserts run.
                                            r.DialogResult = DialogResult.Cancel
                                        End Sub)
                            ' Closing the version dialog ends the outer handler; the frm.Enabled
                            ' check below fails if the main window is still disabled afterwards.
                            ClickOn(ver.Button1)
                        End Sub)
            Assert.Equal({"評価版", "Version1.12", "WRONGKEY00", "a@example.com"}, texts)
            Assert.False(ApplicationLicenseMode)
            Assert.True(frm.バージョンToolStripMenuItem.Enabled)
            Assert.True(frm.Enabled, "the main window was left disabled")
            ' The same dialog opens again.
            WithDialogs(Sub() ClickOn(frm.ToolStripMenuItem4), Sub(f As Form) ClickOn(CType(f, FrmVersion).Button1))
            Assert.True(frm.Enabled)
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub A_wrong_key_of_any_length_is_refused_and_nothing_is_stored()
        Dim dir As String = NewFolder()
        Dim frm As Form1 = StartMain(dir)
        Try
            ' Editing a field and pressing Button9 writes the ini before any key is tried, so the
            ' DoesNotContain check at the end reads a real file.
            frm.TextBox18.Text = "x"
            ClickOn(frm.Button9)
            Dim reg As New FrmRegist()
            ' Two attempts, first a three-character key and then a ten-character one with an
            ' email, are each answered by one OK reply; seen collects the two message texts.
            Dim seen As List(Of String) = WithDialogs(Sub()
                                                          reg.TextBox1.Text = "ABC"
                                                          ClickOn(reg.Button1)
                                                          reg.TextBox1.Text = "0123456789"
                                                          reg.TextBox2.Text = "b@example.com"
                                                          ClickOn(reg.Button1)
                                                      End Sub, Reply(DialogResult.OK), Reply(DialogResult.OK))
            Assert.Equal({"ライセンスキーが正しくありません", "ライセンスキーが正しくありません"}, seen)
            Assert.False(ApplicationLicenseMode)
            Assert.NotEqual("0123456789", ApplicationLicenseKey)
            Assert.DoesNotContain("0123456789", File.ReadAllText(Path.Combine(dir, "AutoLogGetter.ini")))
        Finally
            Quit(frm)
        End Try
    End Sub
End Class
