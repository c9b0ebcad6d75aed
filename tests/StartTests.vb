''' <summary>
''' Checks start-up. A folder without an ini shows the built-in URLs with save disabled. A second
''' process of the built program, started under Mono while the first runs, exits at once with code 0
''' and leaves the first one running.
''' </summary>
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

    ''' <summary>Starts the built program under Mono in a folder of its own, as a user does.</summary>
    Private Shared Function StartCopy() As Process
        Dim psi As New ProcessStartInfo("mono", """" & GetType(Form1).Assembly.Location & """")
        psi.WorkingDirectory = NewFolder()
        psi.UseShellExecute = False
        Return Process.Start(psi)
    End Function

    <Fact>
    Public Sub A_second_copy_ends_at_once_while_the_first_runs_on()
        Dim first As Process = StartCopy()
        Try
            ' Three seconds give the first copy time to start before the second is launched.
            Threading.Thread.Sleep(3000)
            Assert.False(first.HasExited)
            Dim second As Process = StartCopy()
            ' A copy that has not ended within five seconds is killed, which makes the exit-code
            ' assert fail.
            If Not second.WaitForExit(5000) Then second.Kill()
            Assert.True(second.HasExited AndAlso second.ExitCode = 0)
            Assert.False(first.HasExited)
        Finally
            first.Kill()
        End Try
    End Sub
End Class
