''' <summary>
''' Test helper: Debian's pyftpdlib serving one folder to one user on a free loopback port, read
''' only, until disposed. Host gives the "127.0.0.1:PORT" that an account's host field takes.
''' </summary>
Public Class FtpServer
    Implements IDisposable
    Private ReadOnly proc As Process
    Public ReadOnly Host As String

    Public Sub New(ByVal dir As String, ByVal user As String, ByVal pass As String)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim port As Integer = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        Host = "127.0.0.1:" & port
        Dim psi As New ProcessStartInfo("/usr/bin/python3", String.Format("-m pyftpdlib -i 127.0.0.1 -p {0} -u {1} -P {2} -d ""{3}""", port, user, pass, dir))
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        proc = Process.Start(psi)
        proc.BeginErrorReadLine()
        For i As Integer = 1 To 100
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
                End Using
                Return
            Catch ex As Net.Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
        Dispose()
        Throw New InvalidOperationException("pyftpdlib did not start on " & Host)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not proc.HasExited Then proc.Kill()
        proc.WaitForExit()
        proc.Dispose()
    End Sub
End Class
