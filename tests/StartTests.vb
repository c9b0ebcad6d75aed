Public Class StartTests
    <Fact>
    Public Sub Start_without_ini_shows_default_urls_and_save_disabled()
        Dim frm As Form1 = StartMain(NewFolder())
        Try
            Assert.Equal(ApplicationSupportUrl, frm.TextBox24.Text)
            Assert.Equal(ApplicationCheckUrl, frm.TextBox25.Text)
            Assert.False(frm.Button9.Enabled)
        Finally
            Quit(frm)
        End Try
    End Sub
End Class
