''' <summary>
''' Checks that a fetch for an account without a host writes its lines to the message window, and
''' that closing that window does not lose it: reopening it from the menu shows the same text.
''' </summary>
Public Class MessageLogTests
    <Fact>
    Public Sub Fetch_lines_show_in_the_message_window_which_opens_again_after_closing()
        Dim dir As String = NewFolder()
        Dim frm As Form1 = StartMain(dir)
        Try
            Dim log As String = FetchWithoutHost(frm, dir)
            Assert.Contains("<<< nohostのログをダウンロードします >>>", log)
            Assert.Contains("接続条件が設定されていません：ホスト名", log)

            ClickOn(frm.メッセージを表示ToolStripMenuItem)
            Assert.True(frm.frm_message.Visible)
            frm.frm_message.Close()
            Assert.False(frm.frm_message.Visible)
            ClickOn(frm.メッセージを表示ToolStripMenuItem)
            Assert.True(frm.frm_message.Visible)
            Assert.Equal(log, frm.frm_message.TextBox1.Text)
        Finally
            Quit(frm)
        End Try
    End Sub
End Class
