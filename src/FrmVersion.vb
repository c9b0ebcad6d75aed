Public Class FrmVersion
    Friend p_form As Form1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.p_form.バージョンToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' A user close re-enables the menu item. The form is only ever shown modally, and a modal form
    ''' is hidden, not disposed, when it closes, so the same instance can be shown again. Hiding it
    ''' instead of closing would leave the main window disabled under Mono.
    ''' </summary>
    Private Sub FrmVersion_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            Me.p_form.バージョンToolStripMenuItem.Enabled = True
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim frm As New FrmRegist
        frm.TextBox1.Text = ApplicationLicenseKey
        frm.TextBox2.Text = ApplicationLicenseEmail
        frm.ShowDialog()
        ' The main form is refreshed only if ApplicationLicenseMode is set once the registration
        ' dialog returns.
        If ApplicationLicenseMode Then
            Me.p_form.set_version()
        End If
    End Sub

    ''' <summary>
    ''' This runs on both show and hide, so the main form's version display is refreshed each time.
    ''' </summary>
    Private Sub FrmVersion_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        Me.p_form.set_version()
    End Sub

    Private Sub FrmVersion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
