' Wraps FtpWebRequest to download a file, read a file's modification time, list a directory's
' names and delete a file on an FTP server. All four functions use the module-level ftpCredential,
' which other code must assign before any call; each function checks it for Nothing before sending
' a request. Failures never escape as exceptions. Each function reports them in its own way: a
' returned message string, an err_msg argument, Nothing, or False.
Imports System.Net
Imports System.Net.Mail
Imports System.IO
Imports System.Net.NetworkInformation

Module ModuleFtp
    ' FTPクレデンシャル.
    Public ftpCredential As NetworkCredential = Nothing

    'ftp_download_file
    Public Function DownloadFtp(ByVal dirUri As String, ByVal downFile As String) As String
        ' An empty string on return means the download completed; otherwise the string holds the
        ' credential message or the exception text.
        DownloadFtp = ""
        ' FTPリクエストオブジェクトの作成.
        Dim downloadRequest As FtpWebRequest = CType(FtpWebRequest.Create(dirUri), FtpWebRequest)

        ' FTPサーバーのユーザー名、パスワードを設定する.
        If (ftpCredential Is Nothing) Then
            DownloadFtp = "ftpアカウントが初期化されていません"
            Exit Function
        End If
        downloadRequest.Credentials = ftpCredential

        ' コマンドの設定、FileDownloadを行う
        downloadRequest.Method = WebRequestMethods.Ftp.DownloadFile

        ' データ送信のタイプ.
        downloadRequest.UseBinary = True

        Dim ftpResponse As FtpWebResponse = Nothing
        Dim writeStream As FileStream = Nothing
        Try
            ftpResponse = DirectCast(downloadRequest.GetResponse(), FtpWebResponse)
            Dim responseStream As Stream = ftpResponse.GetResponseStream()
            writeStream = _
                 New FileStream(downFile, FileMode.Create, FileAccess.Write)
            ' Copies the reply in 1024-byte chunks until Read returns 0 at the end of the data;
            ' FileMode.Create replaces any existing local file of that name.
            Dim readBytes As Byte() = New Byte(1023) {}

            While True
                Dim readSize As Integer = responseStream.Read(readBytes, 0, readBytes.Length)
                If readSize = 0 Then Exit While
                writeStream.Write(readBytes, 0, readSize)
            End While
            writeStream.Close()
            responseStream.Close()

            Console.WriteLine("{0}: {1}", ftpResponse.StatusCode, ftpResponse.StatusDescription)
        Catch ex As System.Exception

            DownloadFtp = ex.Message

        Finally
            ' Closing again in Finally covers the exception path; a second Close on a stream
            ' already closed after a successful copy does nothing.
            If writeStream IsNot Nothing Then writeStream.Close()
            If ftpResponse IsNot Nothing Then ftpResponse.Close()

        End Try

    End Function

    'ftpからタイムスタンプを取得
    Public Function GetFtpTimeStamp(ByVal dirUri As String, ByRef err_msg As String) As Date
        ' New Date is the minimum date value and stays the result whenever err_msg is set, so
        ' callers should test err_msg rather than the date.
        GetFtpTimeStamp = New Date
        ' FTPリクエストオブジェクトの作成.
        Dim downloadRequest As FtpWebRequest = CType(FtpWebRequest.Create(dirUri), FtpWebRequest)

        ' FTPサーバーのユーザー名、パスワードを設定する.
        If (ftpCredential Is Nothing) Then
            err_msg = "ftpアカウントが初期化されていません"
            Exit Function
        End If
        downloadRequest.Credentials = ftpCredential

        ' コマンドの設定、タイムスタンプ取得を行う
        downloadRequest.Method = WebRequestMethods.Ftp.GetDateTimestamp

        Dim ftpResponse As FtpWebResponse = Nothing
        Try
            ftpResponse = DirectCast(downloadRequest.GetResponse(), FtpWebResponse)
            GetFtpTimeStamp = ftpResponse.LastModified
            Console.WriteLine("{0}: {1}", ftpResponse.StatusCode, ftpResponse.StatusDescription)
            ' err_msg is assigned only on the credential, success and exception paths, so it comes
            ' back empty only after a successful reply.
            err_msg = ""
        Catch ex As System.Exception
            err_msg = ex.Message
        Finally
            If ftpResponse IsNot Nothing Then ftpResponse.Close()
        End Try
    End Function

    '指定されたディレクトリのファイル情報を返す
    Public Function GetFtpDirectoryList(ByRef err_msg As String, ByVal dirUri As String) As String()
        ' ListDirectory returns bare names, one per line. A missing credential gives Nothing,
        ' while an exception gives the lines read so far, possibly none, with err_msg set.
        err_msg = ""
        ' FTPリクエストオブジェクトの作成.
        Dim downloadRequest As FtpWebRequest = CType(FtpWebRequest.Create(dirUri), FtpWebRequest)

        ' FTPサーバーのユーザー名、パスワードを設定する.
        If (ftpCredential Is Nothing) Then
            Return Nothing
        End If
        downloadRequest.Credentials = ftpCredential

        ' コマンドの設定、ファイル一覧取得を行う
        downloadRequest.Method = WebRequestMethods.Ftp.ListDirectory

        Dim ftpResponse As FtpWebResponse = Nothing
        Dim stringList As New List(Of String)
        Try


            ftpResponse = DirectCast(downloadRequest.GetResponse(), FtpWebResponse)
            ' FTPサーバーから送信されたデータを受信
            Using reader As System.IO.StreamReader = New System.IO.StreamReader(ftpResponse.GetResponseStream())
                While True
                    Dim line As String = reader.ReadLine()
                    If (line Is Nothing) Then
                        Exit While
                    End If
                    stringList.Add(line)
                End While
            End Using

        Catch ex As System.Exception
            err_msg = ex.Message
        Finally
            If ftpResponse IsNot Nothing Then ftpResponse.Close()
        End Try

        Return stringList.ToArray
    End Function

    'Ftpのファイル削除
    '成功の場合True, 失敗の場合Falseを返す
    Public Function DeleteFtpFile(ByVal fileUri As String) As Boolean
        DeleteFtpFile = False
        ' FTPリクエストオブジェクトの作成.
        Dim deleteRequest As FtpWebRequest = CType(FtpWebRequest.Create(fileUri), FtpWebRequest)

        ' FTPサーバーのユーザー名、パスワードを設定する.
        If (ftpCredential Is Nothing) Then
            Return False
        End If
        deleteRequest.Credentials = ftpCredential

        ' コマンドの設定、FileDeleteを行う
        deleteRequest.Method = WebRequestMethods.Ftp.DeleteFile

        ' GetResponse throws a WebException when the server refuses the delete, so reaching the
        ' assignment below means success; the Using block only disposes the reply, and any
        ' exception leaves the result False.
        Try
            Using ftpResponse As FtpWebResponse = DirectCast(deleteRequest.GetResponse, FtpWebResponse)
            End Using
            DeleteFtpFile = True
        Catch ex As System.Exception

        End Try
    End Function

End Module
