''' <summary>
''' Splash window that appends ApplicationVersion to Label3's text on load and closes itself on the
''' first Timer1 tick.
''' </summary>
Public Class FrmSplash

    Private Sub frm_splash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Label3.Text += " " & ApplicationVersion
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Close()
    End Sub
End Class
