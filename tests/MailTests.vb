''' <summary>
''' Runs the main form's mail features against three local MailServer instances that share one
''' events list. POP3 and submission both take one user and password, and plain SMTP on port 25
''' takes anyone. Mailer sets up a new form for one of the three sending methods, Daily fires the
''' timer's handler directly, and the tests compare the recorded commands, the stored mails and the
''' message log or dialog texts. xUnit builds a new instance per test and disposes it, so each test
''' gets new servers and an empty events list.
''' </summary>
Public Class MailTests
    Implements IDisposable

    ' POP3 on 110 and SMTP AUTH on 587 take user/secret; SMTP on 25 takes anyone. One trail of events.
    Private ReadOnly events As New List(Of String)
    Private ReadOnly pop As New MailServer(110, "user", "secret", events)
    Private ReadOnly smtp As New MailServer(25, events:=events)
    Private ReadOnly submission As New MailServer(587, "user", "secret", events)

    Public Sub Dispose() Implements IDisposable.Dispose
        pop.Dispose() : smtp.Dispose() : submission.Dispose()
    End Sub

    ''' <summary>
    ''' Fills every mail setting the three methods use, then overrides one control when field is
    ''' given. Method 1, 2 or 3 ticks RadioButton1 to 3; the trails show these as plain SMTP on 25,
    ''' POP before SMTP, and SMTP AUTH on 587.
    ''' </summary>
    Private Function Mailer(ByVal method As Integer, Optional ByVal field As String = "", Optional ByVal value As String = "") As Form1
        Dim frm As Form1 = StartMain(NewFolder())
        frm.Timer1.Stop() ' the daily fetch runs only when Daily ticks
        frm.TextBox17.Text = "from@example.com"
        frm.TextBox20.Text = "127.0.0.1"
        frm.TextBox23.Text = "127.0.0.1"
        frm.TextBox22.Text = "user" : frm.TextBox21.Text = "secret"
        frm.TextBox9.Text = "a@example.com, b@example.com"
        frm.TextBox18.Text = "ログ報告"
        ' Controls.Find searches nested containers, so the field can sit on any tab; leaving value
        ' empty clears that field.
        If field <> "" Then frm.Controls.Find(field, True)(0).Text = value
        Dim rb() As RadioButton = {frm.RadioButton1, frm.RadioButton2, frm.RadioButton3}
        rb(method - 1).Checked = True
        ' This turns the report on; Daily_fetch_with_the_report_off_mails_nothing unticks it
        ' again.
        frm.CheckBox74.Checked = True
        Return frm
    End Function

    ''' <summary>A Timer1 tick with the fetch time set to at (or to this minute).</summary>
    Private Sub Daily(ByVal frm As Form1, Optional ByVal at As Date = Nothing)
        ' Nothing stands for now; a time two minutes ahead lets a test check that an early tick
        ' sends nothing.
        frm.DateTimePicker16.Value = If(at = Nothing, Now, at)
        ' The private handler is called directly, which acts as one tick without waiting for the
        ' stopped timer.
        CallPrivate(frm, "Timer1_Tick", frm.Timer1, EventArgs.Empty)
    End Sub

    Private Function Mails() As List(Of MailServer.Mail)
        Return smtp.Mails.Concat(submission.Mails).ToList()
    End Function

    ''' <summary>
    ''' Keeps only login outcomes and MAIL commands and drops the mechanism name, so "587 AUTH PLAIN
    ''' ok" reads "587 AUTH ok" whichever mechanism the client picks.
    ''' </summary>
    Private Function Steps() As String
        Dim kept = events.Where(Function(e) e.EndsWith(" ok") OrElse e.EndsWith(" fail") OrElse e.EndsWith(" MAIL"))
        Return String.Join(",", kept).Replace(" PLAIN", "").Replace(" LOGIN", "")
    End Function

    ''' <summary>
    ''' Each trail holds one send per recipient: method 2 logs in to POP3 before each SMTP MAIL, and
    ''' method 3 authenticates on 587 before each. clear ticks CheckBox3, and the last assert shows
    ''' the earlier log removed when it is set.
    ''' </summary>
    <Theory>
    <InlineData(1, False, "25 MAIL,25 MAIL")>
    <InlineData(2, True, "110 PASS ok,25 MAIL,110 PASS ok,25 MAIL")>
    <InlineData(3, True, "587 AUTH ok,587 MAIL,587 AUTH ok,587 MAIL")>
    Public Sub Daily_fetch_mails_the_report_once_to_each_recipient_by_each_method(ByVal method As Integer, ByVal clear As Boolean, ByVal trail As String)
        Dim frm As Form1 = Mailer(method)
        Try
            frm.CheckBox3.Checked = clear
            frm.frm_message.write_log(".前回の記録")
            ' A tick two minutes before the set time must do nothing, so no server sees any
            ' command.
            Daily(frm, Now.AddMinutes(2))
            Assert.Empty(events)
            ' Two ticks in the same minute still give exactly two MAILs in the trail, one per
            ' recipient.
            Daily(frm)
            Daily(frm)
            Assert.Equal(trail, Steps())
            Assert.Equal({"a@example.com", "b@example.com"}, Mails().Select(Function(m) String.Join(";", m.Recipients)))
            Assert.Equal("ログ報告(ログ自動取得結果)", MailServer.Decode(Mails()(0), "Subject"))
            ' The earlier log line starts with a dot, so this also checks that the dot survives
            ' the server removing one leading dot.
            Assert.Contains("ログの自動取得を完了しました" & vbCrLf & vbCrLf & ".前回の記録", MailServer.Decode(Mails()(1)))
            Assert.Equal(If(clear, "", ".前回の記録" & vbCrLf) & "2通のレポートメールを送信しました" & vbCrLf, frm.frm_message.get_message())
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Daily_fetch_with_the_report_off_mails_nothing()
        Dim frm As Form1 = Mailer(1)
        Try
            frm.CheckBox74.Checked = False
            Daily(frm)
            Assert.Empty(events)
            Assert.Equal("", frm.frm_message.get_message())
        Finally
            Quit(frm)
        End Try
    End Sub

    ''' <summary>
    ''' Each row blanks one setting that its method needs. The test expects the reason to be logged,
    ''' a send count of 0 at the end, and no connection to any server.
    ''' </summary>
    <Theory>
    <InlineData(1, "TextBox17", "「メール＞差出人のアドレス」を設定")>
    <InlineData(1, "TextBox20", "「メール＞SMTPサーバー名」を設定")>
    <InlineData(2, "TextBox23", "「メール＞送信方法＞POPサーバー名」を設定")>
    <InlineData(2, "TextBox21", "POP before SMTPを利用する場合はユーザ名とパスワード")>
    <InlineData(3, "TextBox22", "SMTP AUTHを利用する場合はユーザ名とパスワード")>
    Public Sub Report_with_a_setting_missing_is_logged_and_not_sent(ByVal method As Integer, ByVal field As String, ByVal said As String)
        Dim frm As Form1 = Mailer(method, field)
        Try
            Daily(frm)
            Assert.Contains(said, frm.frm_message.get_message())
            Assert.EndsWith("レポートメールの送信に失敗しました(送信数:0)" & vbCrLf, frm.frm_message.get_message())
            Assert.Empty(events)
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Report_stops_at_a_refused_address_and_keeps_the_log()
        ' Only two RCPT commands arrive, for the first address and the refused one: the blank
        ' entry produces none, and sending stops before the last address.
        Dim frm As Form1 = Mailer(1, "TextBox9", "a@example.com, ,reject@example.com,c@example.com")
        Try
            frm.CheckBox3.Checked = True
            frm.frm_message.write_log(".前回の記録")
            Daily(frm)
            Assert.Equal({"a@example.com"}, Mails().Select(Function(m) m.Recipients(0)))
            Assert.Equal(2, events.FindAll(Function(e) e = "25 RCPT").Count)
            Dim log As String = frm.frm_message.get_message()
            ' Although CheckBox3 is ticked, the failed report leaves the earlier log in place,
            ' followed by an (x) line and the count.
            Assert.StartsWith(".前回の記録" & vbCrLf, log)
            Assert.Contains(vbCrLf & "(x)", log)
            Assert.EndsWith("レポートメールの送信に失敗しました(送信数:2)" & vbCrLf, log)
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Mail_test_sends_to_each_address_and_says_how_many()
        Dim frm As Form1 = Mailer(3)
        Try
            ' Button12 sends the test mails through submission, and one OK reply dismisses the
            ' single summary box.
            Dim said As List(Of String) = WithDialogs(Sub() ClickOn(frm.Button12), Reply(DialogResult.OK))
            Assert.Equal({"2通のメールをテスト送信しました"}, said)
            Assert.Equal({"a@example.com", "b@example.com"}, submission.Mails.Select(Function(m) m.Recipients(0)))
            Assert.Equal("ログ報告(メールテスト送信)", MailServer.Decode(submission.Mails(1), "Subject"))
            Assert.Equal("メール通知テストです" & vbCrLf, MailServer.Decode(submission.Mails(1)))
            Assert.Equal("2通のメールをテスト送信しました" & vbCrLf, frm.frm_message.get_message())
            Assert.True(frm.Button12.Enabled)
        Finally
            Quit(frm)
        End Try
    End Sub

    <Theory>
    <InlineData(1, "TextBox17", "", "「メール＞差出人のメールアドレス」を設定", "")>
    <InlineData(1, "TextBox20", "", "「メール＞SMTPサーバー名」を設定", "")>
    <InlineData(1, "TextBox9", "", "「通知先のメールアドレス」を設定", "")>
    <InlineData(2, "TextBox21", "wrong", "送信に失敗しました", "110 USER,110 PASS fail,110 QUIT")>
    Public Sub Mail_test_that_cannot_send_says_why(ByVal method As Integer, ByVal field As String, ByVal value As String, ByVal said As String, ByVal trail As String)
        Dim frm As Form1 = Mailer(method, field, value)
        Try
            Dim box As List(Of String) = WithDialogs(Sub() ClickOn(frm.Button12), Reply(DialogResult.OK))
            Assert.Contains(said, Assert.Single(box))
            Assert.Equal(trail, String.Join(",", events))
            If trail <> "" Then Assert.Contains("(x)ユーザ認証に失敗しました", frm.frm_message.get_message())
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Smtp_send_gives_addresses_in_brackets_and_fails_when_the_mail_is_refused()
        Dim s As New Valritia.Mail.Smtp With {.SmtpServer = "127.0.0.1"}
        Dim m As New Valritia.Mail.SmtpMailMessage With {.From = "from@example.com", .To = "a@example.com", .Subject = "件名", .Body = "本文"}
        Assert.True(s.connect() AndAlso s.Send(m), s.message)
        Assert.Equal("a@example.com", Assert.Single(smtp.Mails).Recipients(0))
        m.Body = "reject"
        Assert.False(s.connect() AndAlso s.Send(m))
        Assert.StartsWith("554", s.message)
        s.disconnect()
    End Sub

    <Theory>
    <InlineData(1, "", "", "(o)接続は成功しました", "25 QUIT")>
    <InlineData(2, "", "", "(o)接続は成功しました", "110 USER,110 PASS ok,110 QUIT,25 QUIT")>
    <InlineData(3, "", "", "(o)接続は成功しました", "587 EHLO,587 STARTTLS,587 EHLO,587 AUTH PLAIN ok")>
    <InlineData(1, "TextBox20", "127.0.0.2", "(x)接続は失敗しました" & vbCrLf & "SMTPサーバに接続できませんでした" & vbCrLf & "(25番ポート", "")>
    <InlineData(2, "TextBox21", "wrong", "(x)接続は失敗しました" & vbCrLf & "ユーザ認証に失敗しました", "110 USER,110 PASS fail,110 QUIT")>
    <InlineData(3, "TextBox21", "wrong", "(x)接続は失敗しました", "587 EHLO,587 STARTTLS,587 EHLO,587 AUTH PLAIN fail")>
    <InlineData(3, "TextBox21", "", "(x)接続は失敗しました" & vbCrLf & "ユーザ名とパスワードを指定してください", "")>
    Public Sub Connection_test_says_whether_the_server_takes_us(ByVal method As Integer, ByVal field As String, ByVal value As String, ByVal said As String, ByVal trail As String)
        ' Console output is captured for the whole click, so the asserts can scan everything the
        ' program writes there.
        Dim frm As Form1 = Mailer(method, field, value), trace As New StringWriter, out As TextWriter = Console.Out
        Try
            Console.SetOut(trace)
            Dim box As List(Of String) = WithDialogs(Sub() ClickOn(frm.Button17), Reply(DialogResult.OK))
            Assert.StartsWith(said, Assert.Single(box))
            Assert.Equal(trail, String.Join(",", events))
            Assert.True(frm.Button17.Enabled)
            ' The password shows in the console neither as typed nor as AUTH PLAIN sends it.
            Assert.DoesNotContain("secret", trace.ToString())
            ' This is the base64 AUTH PLAIN string for Mailer's settings, with the user name also
            ' given as the authorization identity.
            Assert.DoesNotContain(Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("user" & vbNullChar & "user" & vbNullChar & "secret")), trace.ToString())
        Finally
            ' Console output is restored before Quit so later tests write to the real console
            ' again.
            Console.SetOut(out)
            Quit(frm)
        End Try
    End Sub
End Class
