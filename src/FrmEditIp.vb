''' <summary>
''' Edits one IP entry: the caller sets the three fields, Load shows them, and OK writes the edited
''' values back for the caller to read.
''' </summary>
Public Class FrmEditIp
    Public use_flag As Boolean
    Public ip As String
    Public comment As String

    Private Sub FrmEditIp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CheckBox1.Checked = use_flag
        TextBox1.Text = ip
        TextBox2.Text = comment
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        use_flag = CheckBox1.Checked
        ip = TextBox1.Text
        comment = TextBox2.Text
    End Sub
End Class
