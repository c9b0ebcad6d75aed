Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Text


Namespace Valritia.Mail
    ''' <summary>
    ''' Holds the four values that Send writes into the envelope and headers; Send treats a null
    ''' Subject or Body as empty text.
    ''' </summary>
    Public Class SmtpMailMessage
        Private _from As String
        Public Property From() As String
            Get
                Return Me._from
            End Get
            Set(ByVal Value As String)
                Me._from = Value
            End Set
        End Property

        Private _to As String
        Public Property [To]() As String
            Get
                Return Me._to
            End Get
            Set(ByVal Value As String)
                Me._to = Value
            End Set
        End Property

        Private _subject As String
        Public Property Subject() As String
            Get
                Return Me._subject
            End Get
            Set(ByVal Value As String)
                Me._subject = Value
            End Set
        End Property

        Private _body As String
        Public Property Body() As String
            Get
                Return Me._body
            End Get
            Set(ByVal Value As String)
                Me._body = Value
            End Set
        End Property
    End Class
    Public Class Smtp
        ''' <summary>
        ''' Holds the last server reply or exception text after connect, connect_result or Send
        ''' fails; connect clears it, but Send and connect_result do not.
        ''' </summary>
        Private _message As String = ""

        Public ReadOnly Property message() As String
            Get
                Return Me._message
            End Get
        End Property
        ''' <summary>
        ''' Sent after EHLO; if it is set to an empty string, Send uses localhost instead.
        ''' </summary>
        Private _hostname As String = "localhost"
        Public Property hostname() As String
            Get
                Return Me._hostname
            End Get
            Set(ByVal Value As String)
                Me._hostname = Value
            End Set
        End Property

        Private _smtpServer As String
        Public Property SmtpServer() As String
            Get
                Return Me._smtpServer
            End Get
            Set(ByVal Value As String)
                Me._smtpServer = Value
            End Set
        End Property

        Private _smtpPort As Integer = 25
        Public Property SmtpPort() As Integer
            Get
                Return Me._smtpPort
            End Get
            Set(ByVal Value As Integer)
                Me._smtpPort = Value
            End Set
        End Property

        Private _authUserName As String
        Public Property AuthUserName() As String
            Get
                Return Me._authUserName
            End Get
            Set(ByVal Value As String)
                Me._authUserName = Value
            End Set
        End Property

        Private _authPassword As String
        Public Property AuthPassword() As String
            Get
                Return Me._authPassword
            End Get
            Set(ByVal Value As String)
                Me._authPassword = Value
            End Set
        End Property
        ''' <summary>
        ''' When True and AuthMethod is not None, Send returns True right after authentication
        ''' whatever the outcome, and sends no mail; the caller then reads AuthResult.
        ''' </summary>
        Private _authCheck As Boolean = False
        Public Property AuthCheck() As Boolean
            Get
                Return Me._authCheck
            End Get
            Set(ByVal Value As Boolean)
                Me._authCheck = Value
            End Set
        End Property
        ''' <summary>
        ''' connect resets this; Send sets it from Authenticate, or sets it to True when AuthMethod
        ''' is None.
        ''' </summary>
        Private _authResult As Boolean = False
        Public ReadOnly Property AuthResult() As Boolean
            Get
                Return Me._authResult
            End Get
        End Property
        ''' <summary>
        ''' In milliseconds; connect applies it to the socket, so set it before connecting.
        ''' </summary>
        Private _sendtimeout As Integer = 10000
        Public Property sendtimeout() As Integer
            Get
                Return Me._sendtimeout
            End Get
            Set(ByVal Value As Integer)
                Me._sendtimeout = Value
            End Set
        End Property
        ''' <summary>
        ''' In milliseconds; connect applies it to the network stream, so set it before connecting.
        ''' </summary>
        Private _readtimeout As Integer = 10000
        Public Property readtimeout() As Integer
            Get
                Return Me._readtimeout
            End Get
            Set(ByVal Value As Integer)
                Me._readtimeout = Value
            End Set
        End Property
        ''' <summary>
        ''' SMTPの認証方式です。
        ''' </summary>
        Public Enum SmtpAuthMethod
            ''' <summary>SMTP-AUTHを行わない</summary>
            None = 0
            ''' <summary>PLAIN認証を行う</summary>
            Plain = 1
            ''' <summary>LOGIN認証を行う</summary>
            Login = 2
            ''' <summary>CRAM-MD5認証を行う</summary>
            Md5 = 3
        End Enum
        '認証方式の設定に使用するプロパティ
        Private _authMethod As SmtpAuthMethod = SmtpAuthMethod.None

        ''' <summary>
        ''' Any value except None makes Send issue STARTTLS first; if the server does not answer
        ''' that with 220, Send fails before any credentials are sent.
        ''' </summary>
        Public Property AuthMethod() As SmtpAuthMethod
            Get
                Return Me._authMethod
            End Get
            Set(ByVal Value As SmtpAuthMethod)
                Me._authMethod = Value
            End Set
        End Property

        ''' <summary>
        ''' Every command goes through _soc and _stream; _stream starts as the socket stream and
        ''' becomes an SslStream wrapped around it after STARTTLS, so all reads and writes must use
        ''' this field.
        ''' </summary>
        Private _soc As TcpClient = Nothing
        Private _stream As System.IO.Stream
        ''' <summary>
        ''' The last complete reply read by ReceiveData; each status check compares only its leading
        ''' digits.
        ''' </summary>
        Private _recMsg As String
        Private boundary As String

        ''' <summary>
        ''' Opens the TCP connection only and leaves the server greeting unread, so Send or
        ''' connect_result must be called next to read it. Any earlier socket is closed first; on
        ''' failure the exception text goes to message and the function returns False.
        ''' </summary>
        Public Function connect() As Boolean
            Dim ret As Boolean = False
            Me._authResult = False
            Me._message = ""
            If _soc IsNot Nothing Then
                Call disconnect()
            End If
            Try
                _soc = New TcpClient()
                _soc.SendTimeout = Me._sendtimeout
                _soc.Connect(SmtpServer, SmtpPort)

                _stream = _soc.GetStream()
                _stream.ReadTimeout = Me._readtimeout

                ret = True

            Catch ex As Exception
                Me._message = ex.Message
            Finally
            End Try
            Return ret
        End Function
        ''' <summary>
        ''' Send and connect_result never call this, so the caller closes the connection after they
        ''' return.
        ''' </summary>
        Public Sub disconnect()
            If _soc IsNot Nothing Then
                _soc.Close()
            End If
        End Sub

        ''' <summary>
        ''' Used as a connection test after connect: it reads the greeting, requires 220, then sends
        ''' QUIT. A different greeting returns False with the reply in message; a read error or
        ''' timeout is caught the same way.
        ''' </summary>
        Public Function connect_result() As Boolean
            Dim ret As Boolean = False
            Try
                Call ReceiveData()
                If Not _recMsg.StartsWith("220") Then
                    Me._message = _recMsg
                    Return False
                End If
                SendData("QUIT" & vbCrLf)
                Call ReceiveData()
                ret = True
            Catch ex As Exception
                Me._message = ex.Message
            Finally
            End Try
            Return ret
        End Function
        ''' <summary>
        ''' SMTPでメールを送信します。
        ''' </summary>
        ''' <param name="mail">送信するメール</param>
        Public Function Send(ByVal mail As SmtpMailMessage) As Boolean
            ' Call this only after a successful connect, because the first step reads the
            ' greeting. The steps are: greeting 220, EHLO 250, optional STARTTLS and
            ' authentication, MAIL FROM 250, RCPT TO 250, DATA 354, message 250, then QUIT. The
            ' first reply that does not match stores the full reply in message and returns False.
            Dim ret As Boolean = False
            Try

                'サーバへ接続
                Call ReceiveData()

                If Not _recMsg.StartsWith("220") Then
                    Me._message = _recMsg
                    Return False
                End If

                'SMTPセッション開始
                'HELOコマンドを使用する場合は、"HELO"と'ホスト名'をCRLFで
                'つないだ文字列を送信する。
                Dim clientHostname As String = Me._hostname
                If clientHostname = "" Then
                    clientHostname = "localhost"
                End If
                ' EHLO makes the server list its extensions in a multiline 250 reply; ReceiveData
                ' keeps reading until the last line.
                SendData("EHLO " & clientHostname & vbCrLf)
                Call ReceiveData()
                If Not _recMsg.StartsWith("250") Then
                    Me._message = _recMsg
                    Return False
                End If


                '認証の時
                If AuthMethod <> SmtpAuthMethod.None Then
                    ' Credentials go only over TLS: STARTTLS, then EHLO again on the secured stream.
                    SendData("STARTTLS" & vbCrLf)
                    Call ReceiveData()
                    If Not _recMsg.StartsWith("220") Then
                        Me._message = _recMsg
                        Return False
                    End If
                    ' The TLS handshake runs over the existing socket stream; from here every
                    ' command and reply passes through ssl.
                    Dim ssl As New System.Net.Security.SslStream(_stream)
                    ssl.AuthenticateAsClient(SmtpServer)
                    _stream = ssl
                    SendData("EHLO " & clientHostname & vbCrLf)
                    Call ReceiveData()
                    If Not _recMsg.StartsWith("250") Then
                        Me._message = _recMsg
                        Return False
                    End If
                    ' When authentication fails, Authenticate leaves the reply in message; an
                    ' unexpected first reply in the CRAM-MD5 branch throws instead, and the catch
                    ' below handles it.
                    If Authenticate() Then

                        Me._authResult = True

                    Else
                        Me._authResult = False
                    End If

                    ''　認証の結果だけを求めている時
                    If Me._authCheck Then
                        ret = True
                        Return ret
                    End If
                Else
                    ''　認証に必要な情報が与えられていない場合は認証があったとして先に進む
                    Me._authResult = True
                End If

                ''　認証に成功した時のみ実行。失敗した時はエラーメッセージを表示して返ってき
                ''て返る。
                If Me._authResult = False Then
                    ' Reached only when AuthCheck is False; a failed login stops here before any
                    ' envelope command is sent.
                    Return False
                End If


                'アドレスに改行が含まれている場合は送信しない
                If ContainsLineBreak(mail.From) OrElse ContainsLineBreak(mail.To) Then
                    ' A CR or LF in an address could end the MAIL FROM or RCPT TO line early and
                    ' start another command, so such addresses are refused before anything is
                    ' sent.
                    Me._message = "メールアドレスに改行文字は使用できません"
                    Return False
                End If

                '送信元メールアドレス指定
                SendData("MAIL FROM:<" & mail.From & ">" & vbCrLf)
                ' Only one RCPT TO is sent, and the whole To value goes inside the brackets as a
                ' single address.
                Call ReceiveData()

                If Not _recMsg.StartsWith("250") Then
                    Me._message = _recMsg
                    Return False
                End If

                '宛先指定
                SendData("RCPT TO:<" & mail.To & ">" & vbCrLf)
                Call ReceiveData()

                If Not _recMsg.StartsWith("250") Then
                    Me._message = _recMsg

                    Return False
                End If
                'メールデータ指定
                SendData("DATA" & vbCrLf)
                Call ReceiveData()

                If Not _recMsg.StartsWith("354") Then
                    Me._message = _recMsg
                    Return False
                End If
                ' The headers, blank line, body and closing dot line are built into one string and
                ' sent in a single write.
                Dim msg As String = ""
                '「From：」「To：」「Subject：」などヘッダ指定
                msg &= "From: " & mail.From & vbCrLf
                ' The Subject is sent as a MIME encoded word, so a subject of Hi becomes
                ' =?ISO-2022-JP?B?SGk=?=. In the body, (?m)^\. doubles a dot at the start of any
                ' line, so a line .end goes out as ..end and cannot be mistaken for the closing
                ' dot line.
                msg &= "To: " & mail.To & vbCrLf

                'Subject
                msg &= "Subject: =?ISO-2022-JP?B?" & GetBase64String(If(mail.Subject, "")) & "?=" & vbCrLf
                'MIMEバージョン
                msg &= "MIME-Version: 1.0" & vbCrLf
                'エンコーディング方式
                msg &= "Content-Transfer-Encoding: 7bit" & vbCrLf
                'テキスト形式
                msg &= "Content-Type: text/plain; charset=ISO-2022-JP" & vbCrLf

                '本文の前に必ず空行が必要
                msg &= vbCrLf & Regex.Replace(If(mail.Body, ""), "(?m)^\.", "..") & vbCrLf

                '最後に「.」と送信する
                msg &= "." & vbCrLf

                'メール本文送信
                SendData(msg)
                ' This 250 confirms that the server accepted the whole message, not just the DATA
                ' command.
                Call ReceiveData()
                If Not _recMsg.StartsWith("250") Then
                    Me._message = _recMsg
                    Return False
                End If

                ' The QUIT reply is read but not checked, because the mail has already been
                ' accepted.
                SendData("QUIT" & vbCrLf)
                Call ReceiveData()
                ret = True
            Catch ex As Exception
                Me._message = ex.Message
            Finally

            End Try
            Return ret

        End Function

        '移し換えChrW(20122)-->50220
        ''' <summary>
        ''' サーバーからデータ受信
        ''' </summary>
        Private Sub ReceiveData()

            'エンコーディング
            Dim enc As Encoding = Encoding.GetEncoding(50220)
            '受信バッファ
            Dim receivedBytes(1024) As Byte
            Dim totalBytes As Integer
            Dim ms As System.IO.MemoryStream
            'サーバーから送られたデータを受信する
            Dim resStr As String = ""
            ' Bytes collect in ms and the whole buffer is decoded again after each read, so a
            ' character split across two reads decodes correctly once its last bytes arrive.
            ms = New System.IO.MemoryStream()
            ' Reading stops when the text ends in CRLF and the last line is not a continuation
            ' line (digits followed by a hyphen). For example, 250-SIZE followed by 250 HELP keeps
            ' reading past the first line and stops after 250 HELP. A read of 0 bytes also stops
            ' the loop.
            Do
                totalBytes = _stream.Read(receivedBytes, 0, receivedBytes.Length)
                If totalBytes = 0 Then
                    Exit Do
                End If
                ms.Write(receivedBytes, 0, totalBytes)
                resStr = enc.GetString(ms.ToArray())
                '最後が改行で、EHLO時のマルチラインの継続行（ハイフン）でなければ終了
            Loop While Not resStr.EndsWith(vbCrLf) OrElse Regex.IsMatch(resStr, "(?:^|\n)\d+-[^\r\n]*\r\n$")
            ms.Close()
            '受信したデータを表示する
            Console.Write("S: " & resStr)
            ' The console line is only a trace; callers see the reply through _recMsg and, on
            ' failure, through message.
            _recMsg = resStr
        End Sub

        ''' <summary>
        ''' サーバーへデータ送信。shownがあればコンソールにはstrの代わりにそれを出す
        ''' </summary>
        Private Sub SendData(ByVal str As String, Optional ByVal shown As String = Nothing)
            ' Uses the same code page 50220 as ReceiveData and GetBase64String, so commands and
            ' replies are converted the same way.
            Dim enc As Encoding = Encoding.GetEncoding(50220)

            Dim sendBytes As Byte() = enc.GetBytes(str)
            _stream.Write(sendBytes, 0, sendBytes.Length)

            ' Authenticate passes **** as shown for the PLAIN and LOGIN credential lines, so their
            ' Base64 text is kept out of the trace.
            Console.Write("C: " & If(shown, str))
        End Sub

        ''' <summary>
        ''' 文字列をISO-2022-JPでBASE64化
        ''' </summary>
        ''' <param name="str">変換したい文字列</param>
        ''' <returns>BASE64文字列</returns>
        Private Function GetBase64String(ByVal str As String) As String
            Dim enc As Encoding = Encoding.GetEncoding(50220)

            ' Used for the Subject and for the PLAIN and LOGIN credentials.
            Return Convert.ToBase64String(enc.GetBytes(str))
        End Function

        ''' <summary>
        ''' 文字列に改行文字が含まれているか
        ''' </summary>
        Private Function ContainsLineBreak(ByVal str As String) As Boolean
            ' A null address passes here, and Send then writes it as empty brackets.
            If str Is Nothing Then
                Return False
            End If
            ' CR and LF are checked separately, so a lone LF counts as a line break just as CRLF
            ' does.
            Return str.IndexOf(ChrW(13)) >= 0 OrElse str.IndexOf(ChrW(10)) >= 0
        End Function
        ''' <summary>
        ''' Runs the exchange for the chosen AuthMethod after the second EHLO. It returns True on a
        ''' 235 answer, and False with the reply in message otherwise. If AuthMethod is None, no
        ''' branch runs and it returns False.
        ''' </summary>
        Private Function Authenticate() As Boolean
            Dim ret As Boolean = False

            '認証方式による分岐
            If AuthMethod = SmtpAuthMethod.Plain Then
                'PLAIN認証
                SendData("AUTH PLAIN" & vbCrLf)
                Call ReceiveData()

                If Not _recMsg.StartsWith("334") Then
                    ' A 502 answer to AUTH returns True without logging in, so Send goes on to
                    ' MAIL FROM; the LOGIN and CRAM-MD5 branches do the same.
                    If _recMsg.StartsWith("502") Then
                        'EHLOに502が返る時(gmail.comなど)は認証を行わない
                        Return True
                    End If
                    Me._message = _recMsg
                    Return False
                End If

                'ユーザー名とパスワードをBASE64に変換して送信
                Dim str As String = AuthUserName & Chr(0) & _
                    AuthUserName & Chr(0) & AuthPassword
                ' The PLAIN token is user, NUL, user, NUL, password in one Base64 string; for user
                ' a and password b that is a\0a\0b, sent as YQBhAGI=.
                SendData(GetBase64String(str) & vbCrLf, "****" & vbCrLf)
                Call ReceiveData()

                If Not _recMsg.StartsWith("235") Then
                    Me._message = _recMsg
                    Return False
                End If
                ret = True
            ElseIf AuthMethod = SmtpAuthMethod.Login Then
                'LOGIN認証
                SendData("AUTH LOGIN" & vbCrLf)
                Call ReceiveData()

                If Not _recMsg.StartsWith("334") Then
                    If _recMsg.StartsWith("502") Then
                        'EHLOに502が返る時(gmail.comなど)は認証を行わない
                        Return True
                    End If
                    Me._message = _recMsg
                    Return False
                End If

                'ユーザー名をBASE64に変換して送信
                SendData(GetBase64String(AuthUserName) & vbCrLf)
                ' LOGIN takes two rounds, each started by a 334 prompt: the Base64 username is
                ' sent first, then the Base64 password.
                Call ReceiveData()

                If Not _recMsg.StartsWith("334") Then
                    Me._message = _recMsg
                    Return False
                End If

                'パスワードをBASE64に変換して送信
                SendData(GetBase64String(AuthPassword) & vbCrLf, "****" & vbCrLf)
                Call ReceiveData()

                If Not _recMsg.StartsWith("235") Then
                    Me._message = _recMsg
                    Return False
                End If
                ret = True
            ElseIf AuthMethod = SmtpAuthMethod.Md5 Then
                'CRAM-MD5認証
                SendData("AUTH CRAM-MD5" & vbCrLf)
                Call ReceiveData()

                If Not _recMsg.StartsWith("334") Then
                    If _recMsg.StartsWith("502") Then
                        'EHLOに502が返る時(gmail.comなど)は認証を行わない
                        Return True
                    End If
                    ' Unlike the other branches, this throws; Send's catch then puts the reply
                    ' into message and returns False.
                    Throw New ApplicationException(_recMsg)
                End If

                Dim chal_res As String
                ' The challenge is everything after "334 ", still Base64 and still ending in CRLF;
                ' lib_common.AuthenticateCRAM_MD5 builds the response line that is sent next.
                chal_res = lib_common.AuthenticateCRAM_MD5( _
                    _recMsg.Substring("334 ".Length), _
                    AuthUserName, AuthPassword)

                SendData(chal_res & vbCrLf)
                Call ReceiveData()

                If Not _recMsg.StartsWith("235") Then
                    Me._message = _recMsg
                    Return False
                End If
                ret = True
            End If
            Return ret
        End Function

    End Class

End Namespace
