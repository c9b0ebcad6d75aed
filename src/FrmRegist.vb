Public Class FrmRegist

    ''' <summary>
    ''' Only a key that passes check_key is taken and kept in the ini file; any other key is
    ''' refused and nothing changes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not check_key(TextBox1.Text) Then
            MessageBox.Show("ライセンスキーが正しくありません", ApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ApplicationLicenseKey = TextBox1.Text
        ApplicationLicenseEmail = TextBox2.Text
        ApplicationLicenseMode = True
        Dim hash As New Collections.Hashtable()
        hash.Add("license.key.str", ApplicationLicenseKey)
        hash.Add("license.email.str", ApplicationLicenseEmail)
        write_ini_file(IO.Path.Combine(ApplicationPath, ApplicationName & ".ini"), hash)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
