Public Class FrmMessage

    Public Sub write_log(ByVal msg As String)
        TextBox1.AppendText(msg & vbCrLf)
    End Sub

    Public Function get_message() As String
        Return TextBox1.Text
    End Function

    Public Sub clear_message()
        TextBox1.Clear()
    End Sub

    ''' <summary>
    ''' A user close only hides the window, so the menu can show it again.
    ''' </summary>
    Private Sub FrmMessage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub
End Class
