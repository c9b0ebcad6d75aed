' Checks POP3 login details by connecting to a server, sending USER and PASS, and then sending
' QUIT. connect_pop3_server drives the exchange: it writes each command through SendData and reads
' each reply through ReceiveData, whose overloads fill in defaults down to a single decoding and
' buffering loop. A reply starting with -ERR surfaces from ReceiveData as an ApplicationException,
' which the caller turns into a reason string and a False result.
Imports System
Imports System.IO
Imports System.Net.Sockets

Module ModulePop3
#Region "実際の通信処理"
    ''' <summary>
    ''' 終端文字がくるまで、データを受信し、受信した文字列を返す
    ''' </summary>
    ''' <param name="stream">対象のストリーム</param>
    ''' <param name="multiLines">ドット行で完了するコマンドならTrue</param>
    ''' <param name="bufferSize">バッファサイズ</param>
    ''' <param name="enc">デコードに使われる文字エンコーディング</param>
    ''' <returns>受信した文字列</returns>
    Private Function ReceiveData(ByVal stream As NetworkStream, ByVal multiLines As Boolean, ByVal bufferSize As Integer, ByVal enc As System.Text.Encoding) As String
        Dim resStr As String = ""
        '受信したデータを蓄積するためのMemoryStreamオブジェクト
        Dim mem As New MemoryStream()
        '受信タイムアウト時間(10秒)
        Dim timeoutMilliSeconds As Integer = APPLICATION_DEFAULT_TIMEOUT
        '受信バッファ
        Dim resBytes As Byte() = New [Byte](bufferSize - 1) {}
        '受信したデータのサイズ
        Dim resSize As Integer
        'すべて受信したか示すフラグ
        Dim isAllReceived As Boolean = True
        '最後に受信した時間
        Dim lastDataTime As Integer = System.Environment.TickCount
        Do
            '受信する
            resSize = stream.Read(resBytes, 0, resBytes.Length)
            ' Bytes accumulate in mem, and the whole buffer is decoded again after every read, so
            ' a multibyte character split between two reads decodes correctly once the rest of it
            ' arrives.
            mem.Write(resBytes, 0, resSize)
            resStr = enc.GetString(mem.ToArray())
            '受信がタイムアウトした時は終了
            If resSize = 0 Then
                ' Read returning 0 means no bytes came, as when the server has closed the
                ' connection; the loop then keeps going until more than the timeout has passed
                ' since the last data.
                If (System.Environment.TickCount - lastDataTime) > timeoutMilliSeconds Then
                    '受信が終了せず、タイムアウト時間が過ぎた
                    isAllReceived = False
                End If
            Else
                '受信中である時はタイムアウト用の時刻を更新
                lastDataTime = System.Environment.TickCount
            End If
            If isAllReceived = False Then
                Exit Do
            End If
            ' Completion is judged only when nothing more is waiting. For example, "+OK 2
            ' messages" plus CRLF ends a single-line read, but a multi-line read keeps going until
            ' the reply ends in CRLF, dot, CRLF; a -ERR reply always just needs a final CRLF.
            If stream.DataAvailable = False Then
                If multiLines = False OrElse resStr.StartsWith("-ERR") Then
                    'ドット行で完了するコマンドでない、
                    'または、エラーを示す"-ERR"という文字列を受信した時は、
                    '文字列が"\r\n"で終わっているのもとする
                    If resStr.EndsWith(vbCrLf) = False Then
                        Continue Do
                    End If
                End If
                If multiLines = False OrElse resStr.EndsWith(vbCrLf + "." + vbCrLf) Then
                    'ドット行で完了するコマンドで、文字列 + "\r\n.\r\n"で終わっている
                    '時は、受信を終了する
                    Exit Do
                End If
            End If
        Loop
        'disposeして終了
        mem.Close()
        If resStr.StartsWith("-ERR") Then
            '受信したデータがエラーを示す"-ERR"で始まっていた時は、例外をスロー
            Throw New ApplicationException("Received Error")
        End If
        'デバッグ用にコンソールに出力する
        System.Console.Write("S: " + resStr)
        Return resStr
    End Function
    Private Function ReceiveData(ByVal stream As NetworkStream, ByVal multiLines As Boolean, ByVal bufferSize As Integer) As String
        '文字コードはJIS(ISO-2022-JP)
        Return ReceiveData(stream, multiLines, bufferSize, System.Text.Encoding.GetEncoding(50220))
    End Function
    Private Function ReceiveData(ByVal stream As NetworkStream, ByVal multiLines As Boolean) As String
        'バッファサイズはデフォルトの256byte
        Return ReceiveData(stream, multiLines, 256)
    End Function
    Private Function ReceiveData(ByVal stream As NetworkStream) As String
        'ドット行で完了しないコマンドと仮定
        Return ReceiveData(stream, False)
    End Function

    ''' <summary>
    ''' NetworkStreamにデータを送信する
    ''' </summary>
    ''' <param name="stream">対象のストリーム</param>
    ''' <param name="msg">送信する文字列</param>
    ''' <param name="enc">エンコーディング</param>
    Private Sub SendData(ByVal stream As NetworkStream, ByVal msg As String, ByVal enc As System.Text.Encoding)
        'エンコーディング
        Dim sendBytes As Byte() = enc.GetBytes(msg)
        'データを送信する
        stream.Write(sendBytes, 0, sendBytes.Length)
        'デバッグ用にコンソールに出力する（パスワードは伏せる）
        System.Console.Write("C: " + If(msg.StartsWith("PASS "), "PASS ****" + vbCrLf, msg))
    End Sub
    Private Sub SendData(ByVal stream As NetworkStream, ByVal msg As String)
        '文字コードはAscii
        SendData(stream, msg, System.Text.Encoding.ASCII)
    End Sub

    ''' <summary>
    ''' pop3サーバーに接続し、ユーザ認証を確認する
    ''' </summary>
    ''' <param name="port">ポート番号</param>
    ''' <param name="server">Pop3サーバー名</param>
    ''' <param name="user">Pop3ユーザー名</param>
    ''' <param name="pass">Pop3パスワード</param>
    ''' <param name="reason">
    ''' 処理に失敗したとき、その理由が格納されるString変数
    ''' </param>
    ''' <returns>処理に成功したときはTrue、失敗したときはFalseを返す</returns>
    Public Function connect_pop3_server(ByVal port As Integer, ByVal server As String, ByVal user As String, ByVal pass As String, ByRef reason As String) As Boolean

        ' reason is cleared first, so a True result always comes back with an empty reason.
        connect_pop3_server = False
        reason = ""

        ' Validation happens before any socket opens: a port outside 0 to 65535, an empty server
        ' name, or an empty user or password each return False at once.
        If port < 0 Or port > 65535 Then
            reason = "ポート番号が不正です"
            Return False
        End If
        If server = "" Then
            reason = "POPサーバー名を指定してください" & vbCrLf
            Return False
        End If
        If user = "" OrElse pass = "" Then
            reason = "ユーザ名とパスワードを指定してください" & vbCrLf
            Return False
        End If
        Dim resStr As String = ""
        Dim tcp As TcpClient = Nothing
        Dim stream As NetworkStream = Nothing
        'TcpClientを作成
        tcp = New TcpClient()
        '受信/送信タイムアウト
        tcp.ReceiveTimeout = APPLICATION_DEFAULT_TIMEOUT
        ' These timeouts make a blocked Read or Write throw instead of waiting forever, and the
        ' exception lands in the surrounding Catch.
        tcp.SendTimeout = APPLICATION_DEFAULT_TIMEOUT
        Dim errFlag As Boolean = False
        ' The first reply is the server greeting; a connect failure, or a -ERR greeting turned
        ' into an exception, closes the client and returns without sending QUIT.
        Try
            'サーバーに接続
            tcp.Connect(server, port)
            'NetworkStreamを取得
            stream = tcp.GetStream()
            'サーバーからのデータを受信
            resStr = ReceiveData(stream)
        Catch ex As Exception
            reason = "サーバの接続に失敗しました"
            reason &= vbCrLf & ex.Message
            tcp.Close()
            Return False
        End Try

        Try
            ' ***** USER & PASS *****
            SendData(stream, "USER " + user + vbCrLf)
            ' A -ERR reply never reaches the +OK test below, because ReceiveData throws for it and
            ' control jumps to the Catch; the test rejects any other reply not starting with +OK,
            ' ignoring case.
            resStr = ReceiveData(stream)
            '受信文字列が+OKならば、接続OK
            If Not resStr.StartsWith("+OK", System.StringComparison.CurrentCultureIgnoreCase) Then
                reason = "ユーザ名の指定に誤りがあります"
                errFlag = True
                ' GoTo skips the rest of the Try so that QUIT is still sent, while errFlag carries
                ' the failure past it.
                GoTo QUIT
            End If

            SendData(stream, "PASS " + pass + vbCrLf)
            resStr = ReceiveData(stream)
            '受信文字列が+OKならば、接続OK
            If Not resStr.StartsWith("+OK", System.StringComparison.CurrentCultureIgnoreCase) Then
                reason = "ユーザ名またはパスワードが誤っています"
                errFlag = True
                GoTo QUIT
            End If

        Catch ex As Exception
            reason = "ユーザ認証に失敗しました"
            reason &= vbCrLf & ex.Message
            errFlag = True
        End Try
' Reached on every path after a successful connect. QUIT is sent and its reply read, any error
' there is ignored, and Finally closes the connection before errFlag decides the result.
QUIT:
        Try
            ' ***** QUIT *****
            SendData(stream, "QUIT" + vbCrLf)
            resStr = ReceiveData(stream)
        Catch ex As Exception
        Finally
            tcp.Close()
        End Try
        If errFlag = True Then
            Return False
        End If
        Return True
    End Function

#End Region


End Module
