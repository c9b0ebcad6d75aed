Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.RegularExpressions
Imports System.Threading

''' <summary>
''' Test helper: a small mail server on 127.0.0.1, POP3 on port 110 and SMTP on any other. Given a
''' user it checks POP3 USER/PASS or SMTP AUTH PLAIN/LOGIN, and SMTP then wants AUTH before MAIL and
''' STARTTLS before AUTH, with a certificate for 127.0.0.1 that openssl makes once and that Mono's
''' user store trusts while such a server runs;
''' MAIL and RCPT want the address in angle brackets; RCPT to an address with "reject" in it gets 550
''' and a mail whose data holds "reject" gets 554. Mails keeps each mail taken; Events gets "port
''' VERB" per command ("port PASS ok", "port AUTH LOGIN fail" for logins) and may be shared by
''' servers to show their order. Dispose stops it and frees the port.
''' </summary>
Public Class MailServer
    Implements IDisposable

    ''' <summary>
    ''' One accepted message: Recipients holds each RCPT address without its brackets, and Data
    ''' holds the DATA lines joined with CRLF with one leading dot removed.
    ''' </summary>
    Public Class Mail
        Public Recipients As New List(Of String), Data As String = ""
    End Class

    ''' <summary>
    ''' Mails is filled by the worker thread only after a DATA that is not refused. Events is the
    ''' caller's list when one is given, so servers sharing it record their commands interleaved in
    ''' arrival order.
    ''' </summary>
    Public ReadOnly Mails As New List(Of Mail), Events As List(Of String)
    Private ReadOnly port As Integer, user As String, pass As String, listener As TcpListener, worker As Thread
    ''' <summary>
    ''' The connection being served is kept in a field so STARTTLS can wrap its stream and Dispose
    ''' can close it.
    ''' </summary>
    Private client As TcpClient
    ''' <summary>
    ''' These are shared across instances, so openssl makes the certificate once per process;
    ''' trusted is the path of the copy placed in Mono's trust folder.
    ''' </summary>
    Private Shared cert As X509Certificate2, certDir As String, trusted As String

    ''' <summary>
    ''' Runs openssl in certDir and returns its trimmed standard output; only the x509 -hash call
    ''' uses that output.
    ''' </summary>
    Private Shared Function OpenSsl(ByVal args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo("openssl", args) With {.WorkingDirectory = certDir, .UseShellExecute = False, .RedirectStandardOutput = True})
        Dim out As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return out.Trim()
    End Function

    Public Sub New(ByVal port As Integer, Optional ByVal user As String = Nothing, Optional ByVal pass As String = Nothing, Optional ByVal events As List(Of String) = Nothing)
        Me.port = port : Me.user = user : Me.pass = pass : Me.Events = If(events, New List(Of String))
        ' Only an SMTP server with a user needs TLS, so a POP3 server or one without a user never
        ' runs openssl or touches the trust folder.
        If user IsNot Nothing AndAlso port <> 110 Then
            If cert Is Nothing Then
                certDir = NewFolder()
                ' The self-signed certificate names the loopback address both as subject and as an
                ' IP subjectAltName.
                OpenSsl("req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -subj /CN=127.0.0.1 -addext subjectAltName=IP:127.0.0.1 -days 1")
                ' The key and certificate are packed into a PFX with an empty export password,
                ' which the next line passes back when loading it.
                OpenSsl("pkcs12 -export -inkey k.pem -in c.pem -out c.pfx -passout pass: -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1")
                cert = New X509Certificate2(Path.Combine(certDir, "c.pfx"), "")
                ' The trust file is named by the certificate's subject hash from openssl plus .0.
                trusted = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "new-certs", "Trust", OpenSsl("x509 -hash -noout -in c.pem") & ".0")
            End If
            ' The copy is made for every such server, not just the first, because each Dispose
            ' deletes it again.
            Directory.CreateDirectory(Path.GetDirectoryName(trusted))
            File.Copy(Path.Combine(certDir, "c.pem"), trusted, True)
        End If
        listener = New TcpListener(IPAddress.Loopback, port)
        ' ReuseAddress lets a test bind a port right after the previous server on it was disposed.
        listener.Server.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, True)
        listener.Start()
        ' The thread is a background thread, so a server that is never disposed does not keep the
        ' test process alive.
        worker = New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    ''' <summary>
    ''' Serves one client at a time until the listener stops. A failed accept ends the thread, while
    ''' an error inside a session only drops that client and the loop accepts the next one.
    ''' </summary>
    Private Sub Serve()
        Do
            Try
                ' Dispose stops the listener, which makes this call throw; that is the normal way
                ' out.
                client = listener.AcceptTcpClient()
            Catch ex As Exception ' stopped
                Return
            End Try
            Try
                Using client
                    ' Both streams use ASCII, CRLF lines and AutoFlush, so every reply reaches the
                    ' client as soon as it is written.
                    Dim r As New StreamReader(client.GetStream(), Text.Encoding.ASCII), w As New StreamWriter(client.GetStream(), Text.Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                    If port = 110 Then Pop(r, w) Else Smtp(r, w)
                End Using
            Catch ex As Exception ' the client went away
            End Try
        Loop
    End Sub

    Private Sub Note(ByVal what As String)
        Events.Add(port & " " & what)
    End Sub

    ''' <summary>
    ''' POP3 dialogue: it answers USER, PASS and QUIT, notes each verb, and returns on QUIT or when
    ''' the client closes.
    ''' </summary>
    Private Sub Pop(ByVal r As StreamReader, ByVal w As StreamWriter)
        w.WriteLine("+OK POP3 ready")
        Dim name As String = Nothing, line As String = r.ReadLine()
        Do While line IsNot Nothing
            ' arg is everything after the first five characters, that is after "USER " or "PASS ";
            ' for "PASS pw" that gives "pw".
            Dim verb As String = line.Split(" "c)(0).ToUpperInvariant(), arg As String = If(line.Length > 5, line.Substring(5), "")
            ' ok is only acted on for PASS, and it needs the name from the latest USER to equal
            ' the configured user and the argument to equal the password.
            Dim ok As Boolean = name = user AndAlso arg = pass
            Note(If(verb = "PASS", If(ok, "PASS ok", "PASS fail"), verb))
            Select Case verb
                Case "USER" : name = arg : w.WriteLine("+OK")
                Case "PASS" : w.WriteLine(If(ok, "+OK logged in", "-ERR invalid login"))
                Case "QUIT" : w.WriteLine("+OK bye") : Return
                Case Else : w.WriteLine("-ERR unknown command")
            End Select
            line = r.ReadLine()
        Loop
    End Sub

    ''' <summary>
    ''' Sends a 334 challenge and returns the client's base64 reply decoded as UTF-8.
    ''' </summary>
    Private Function Ask(ByVal r As StreamReader, ByVal w As StreamWriter, ByVal prompt As String) As String
        w.WriteLine("334 " & prompt)
        Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(r.ReadLine()))
    End Function

    Private Sub Smtp(ByVal r As StreamReader, ByVal w As StreamWriter)
        w.WriteLine("220 localhost ESMTP")
        ' Without a user the server starts both authenticated and secure, so plain SMTP accepts
        ' MAIL at once and never offers STARTTLS.
        Dim m As Mail = Nothing, authed As Boolean = user Is Nothing, secure As Boolean = authed, line As String = r.ReadLine()
        Do While line IsNot Nothing
            Dim a() As String = line.Split(" "c), verb As String = a(0).ToUpperInvariant(), mech As String = If(a.Length > 1, a(1).ToUpperInvariant(), "")
            ' AUTH is left out here so that it is noted once, with its outcome, below.
            If verb <> "AUTH" Then Note(verb)
            ' AUTH before STARTTLS is refused with 538 and noted as a failed login.
            If verb = "AUTH" AndAlso Not secure Then
                Note("AUTH " & mech & " fail") : w.WriteLine("538 5.7.11 encryption required")
            ElseIf verb = "STARTTLS" AndAlso Not secure Then
                w.WriteLine("220 ready")
                ' TLS runs over the client's stream, and the reader and writer are replaced so
                ' every later line passes through the SslStream.
                Dim ssl As New SslStream(client.GetStream())
                ssl.AuthenticateAsServer(cert)
                r = New StreamReader(ssl, Text.Encoding.ASCII) : w = New StreamWriter(ssl, Text.Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                secure = True
            ElseIf verb = "AUTH" AndAlso (mech = "PLAIN" OrElse mech = "LOGIN") Then
                ' Credentials come from the AUTH line when it has a third word, otherwise from a
                ' 334 prompt; for LOGIN this first value is the user name.
                Dim u As String = If(a.Length > 2, Text.Encoding.UTF8.GetString(Convert.FromBase64String(a(2))), If(mech = "PLAIN", Ask(r, w, ""), Ask(r, w, "VXNlcm5hbWU6")))
                ' LOGIN's name and password are packed into PLAIN's NUL-separated form, so one
                ' comparison serves both mechanisms.
                If mech = "LOGIN" Then u = vbNullChar & u & vbNullChar & Ask(r, w, "UGFzc3dvcmQ6")
                ' Everything up to the first NUL (the authorization identity) is dropped and the
                ' rest is compared with user NUL pass. For example, "x NUL name NUL pw" leaves
                ' "name NUL pw", which matches user "name" and password "pw".
                authed = u.Substring(u.IndexOf(vbNullChar) + 1) = user & vbNullChar & pass
                Note("AUTH " & mech & If(authed, " ok", " fail"))
                w.WriteLine(If(authed, "235 2.7.0 accepted", "535 5.7.8 bad credentials"))
            ElseIf verb = "EHLO" Then
                w.WriteLine("250-localhost" & vbCrLf & If(secure, "", "250-STARTTLS" & vbCrLf) & "250-AUTH PLAIN LOGIN" & vbCrLf & "250 HELP")
            ElseIf verb = "HELO" OrElse verb = "NOOP" OrElse verb = "RSET" Then
                If verb = "RSET" Then m = Nothing
                w.WriteLine("250 OK")
            ElseIf (verb = "MAIL" OrElse verb = "RCPT") AndAlso Not Regex.IsMatch(line, ":<[^<>]*>") Then
                w.WriteLine("501 5.5.4 syntax error in address")
            ElseIf verb = "MAIL" Then
                ' A new MAIL starts a fresh message and discards any unfinished one.
                If authed Then m = New Mail : w.WriteLine("250 OK") Else w.WriteLine("530 authentication required")
            ElseIf verb = "RCPT" AndAlso m IsNot Nothing Then
                ' The stored address is what lies between the first < and the last > of the line.
                ' "reject" anywhere in the line gets 550 and adds no recipient, and a RCPT before
                ' MAIL falls through to 503.
                If line.Contains("reject") Then w.WriteLine("550 no such user") Else m.Recipients.Add(Regex.Match(line, "<(.*)>").Groups(1).Value) : w.WriteLine("250 OK")
            ElseIf verb = "DATA" AndAlso m IsNot Nothing AndAlso m.Recipients.Count > 0 Then
                w.WriteLine("354 end with .")
                Dim d As String = r.ReadLine()
                ' Lines up to the lone dot are kept with one leading dot removed, so "..x" is
                ' stored as ".x".
                Do Until d = "."
                    m.Data &= If(d.StartsWith("."), d.Substring(1), d) & vbCrLf
                    d = r.ReadLine()
                Loop
                If m.Data.Contains("reject") Then w.WriteLine("554 5.6.0 message refused") Else Mails.Add(m) : w.WriteLine("250 OK queued")
                ' m is cleared whether or not the message was refused, so the next message needs a
                ' new MAIL.
                m = Nothing
            ElseIf verb = "QUIT" Then
                w.WriteLine("221 bye") : Return
            Else
                ' An unknown AUTH mechanism gets 504, RCPT or DATA out of order gets 503, and
                ' anything else gets 500.
                w.WriteLine(If(verb = "AUTH", "504 unknown mechanism", If(verb = "RCPT" OrElse verb = "DATA", "503 bad sequence", "500 unknown command")))
            End If
            line = r.ReadLine()
        Loop
    End Sub

    ''' <summary>A header's value with its encoded words decoded, or else the body, by its charset and transfer encoding.</summary>
    Public Shared Function Decode(ByVal m As Mail, Optional ByVal header As String = Nothing) As String
        ' The head ends at the first blank line; folded header lines are joined by turning CRLF
        ' plus spaces or tabs into one space.
        Dim i As Integer = m.Data.IndexOf(vbCrLf & vbCrLf), head As String = Regex.Replace(m.Data.Substring(0, i), "\r\n[ \t]+", " "), body As String = m.Data.Substring(i + 4)
        ' With a header name, the function returns that header's value with each B-encoded word
        ' decoded in the charset named inside it; the name match ignores case.
        If header IsNot Nothing Then Return Regex.Replace(Regex.Match(head, "(?im)^" & header & ": *([^\r\n]*)").Groups(1).Value, "=\?([^?]+)\?B\?([^?]*)\?=", Function(x) Text.Encoding.GetEncoding(x.Groups(1).Value).GetString(Convert.FromBase64String(x.Groups(2).Value)), RegexOptions.IgnoreCase)
        ' The transfer encoding and charset are taken from anywhere in the head; without a charset
        ' the body is read as US-ASCII.
        Dim cte As String = Regex.Match(head, "(?i)Transfer-Encoding: *(\S+)").Groups(1).Value.ToLowerInvariant(), cs As String = Regex.Match(head, "(?i)charset=""?([\w-]+)").Groups(1).Value
        ' Soft line breaks are removed and each =XX becomes the char with that code, so =E3
        ' becomes U+00E3.
        If cte = "quoted-printable" Then body = Regex.Replace(body.Replace("=" & vbCrLf, ""), "=([0-9A-F]{2})", Function(x) ChrW(Convert.ToInt32(x.Groups(1).Value, 16)).ToString())
        ' Code page 28591 (Latin-1) maps chars 0 to 255 one-to-one to bytes, so the
        ' quoted-printable result turns back into the raw bytes for the charset to decode.
        Dim bytes() As Byte = If(cte = "base64", Convert.FromBase64String(body), Text.Encoding.GetEncoding(28591).GetBytes(body))
        Return Text.Encoding.GetEncoding(If(cs = "", "us-ascii", cs)).GetString(bytes)
    End Function

    ''' <summary>
    ''' Stops accepting first so Serve's loop ends, deletes the trust file this kind of server
    ''' placed, closes a client still connected, and waits up to five seconds for the thread.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
        If user IsNot Nothing AndAlso port <> 110 Then File.Delete(trusted)
        If client IsNot Nothing Then client.Close()
        worker.Join(5000)
    End Sub
End Class
