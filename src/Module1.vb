' Makes sure only one copy of the application is running, shows a splash dialog, then runs the
' main form, and holds the settings, lists and Windows network-connection declarations that other
' modules share. Main leaves at once when another process has the same name. Under Mono, it also
' leaves when mono_copy_running finds a copy running. Only after the splash dialog closes does
' Main record the current directory in ApplicationPath and start the message loop. Clipboard
' writes are wrapped so that a failure comes back as a message instead of an exception.
Imports System.Windows.Forms
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.Net.Sockets
Imports System.Net.Mail
Imports System.Net.NetworkInformation


Module Module1
    Public Enum ENUM_CONNECT_PROTOCOL
        ftp = 1
        smb = 2
    End Enum

    Public Enum LOG_SEL
        AUTO = 0
    End Enum

    ''' <summary>
    ''' Sequential layout keeps these fields in declared order when the structure is marshalled by
    ''' reference to WNetAddConnection2, so the field order must not change.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Structure NETRESOURCE
        Dim dwScope As Integer
        Dim dwType As Integer
        Dim dwDisplayType As Integer
        Dim dwUsage As Integer
        Dim lpLocalName As String
        Dim lpRemoteName As String
        Dim lpComment As String
        Dim lpProvider As String
    End Structure


    Public Structure DeleteStruct
        Public use_flag As Boolean
        Public ip_address As String
        Public comment As String
        Public load_flag As Boolean
    End Structure

    Public Structure CompanyStruct
        Public use_flag As Boolean

        Public account_name As String ' アカウント名。会社とサブ会社判別

        Public title As String     '会社名
        Public log_type As Integer    'ログタイプ


        Public save_folder As String     '保存フォルダ

        Public connect_protocol As Integer

        Public header_flag As Boolean  'ヘッダー名を使うフラグ。0の場合会社名
        Public header_name As String    'プレフィックス

        ''' <summary>
        ''' Members declared with Dim inside a Structure are Public in Visual Basic, so these FTP
        ''' and UNC fields are as reachable as the ones marked Public.
        ''' </summary>
        Dim ftp_host As String
        Dim ftp_user As String
        Dim ftp_pass As String
        Dim ftp_folder As String

        Dim unc_path As String
        Dim unc_user As String
        Dim unc_pass As String


        Public load_flag As Boolean
    End Structure


    'ログのタイプ
    Public LogTypeName() As String = {"access_YYYYMMDD.log.gz", "access_log.X", "access_log_YYYYMMDD"}

    '起動関連
    Public Const APPLICATION_TAB_NAME As String = "会社名"

    Public VersionCheckDateTerm As Integer = 3600000
    Public VersionCheckDefaultDays As Integer = 7
    ''' <summary>
    ''' Used in milliseconds as the TcpClient send and receive timeouts and as the idle limit in the
    ''' POP3 receive loop.
    ''' </summary>
    Public Const APPLICATION_DEFAULT_TIMEOUT As Integer = 10000 '10秒
    Public Const APPLICATION_TRIAL_RUNNING As Integer = 3000000 '3000秒 
    Public Const APPLICATION_TRIAL_WARNING As Integer = 600000 '600秒

    ''' <summary>
    ''' Main fills this with the working directory only after the splash dialog closes, so it is
    ''' empty before then.
    ''' </summary>
    Public ApplicationPath As String = ""

    Public CompanyList As New List(Of CompanyStruct)
    Public DeleteIpList As New List(Of DeleteStruct)

    Public ApplicationName As String = "AutoLogGetter"
    Public ApplicationCopyright As String = "Copyright(C)2008-2009 Example Corp"
    Public ApplicationVersion As String = "1.12"
    Public ApplicationCheckUrl As String = "http://www.vendor.example/products/"
    Public ApplicationSupportUrl As String = "http://www.vendor.example/products/autologgetter/"
    Public ApplicationVersionTxt As String = "version.txt"
    Public ApplicationVersionBak As String = "version.bak"
    Public ApplicationAdminEmail As String = "info@vendor.example"
    Public ApplicationIntervalTime As Integer = 1000
    Public VersionCheckDate As Date
    Public ApplicationLicenseMode As Boolean = False '評価モード or ライセンスモード
    Public ApplicationLicenseKey As String = ""
    Public ApplicationLicenseEmail As String = ""

    <STAThread()> _
    Public Sub Main()
        ' GetProcessesByName includes this process too, so an upper bound above 0 means at least
        ' two processes share the name, and this one leaves before showing anything.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess().ProcessName)) > 0 Then
            Exit Sub
        End If
        ' The Mono.Runtime type is found only when running on Mono, so the command-line scan runs
        ' only there.
        If Type.GetType("Mono.Runtime") IsNot Nothing AndAlso mono_copy_running() Then Exit Sub
        Dim mainForm As Form1
        Dim splash As New FrmSplash()
        splash.StartPosition = FormStartPosition.CenterScreen
        ' ShowDialog blocks until the splash form closes, so the main form is created only
        ' afterwards.
        splash.ShowDialog()
        ApplicationPath = System.IO.Directory.GetCurrentDirectory()
        mainForm = New Form1()
        Application.Run(mainForm)
    End Sub

    ''' <summary>
    ''' Under Mono every other Mono program, copies of this one included, is listed under the
    ''' runtime's name (mono-sgen), so a copy is one of those whose command line runs a program of
    ''' this one's name.
    ''' </summary>
    Private Function mono_copy_running() As Boolean
        Dim current As Process = Process.GetCurrentProcess()
        For Each p As Process In Process.GetProcessesByName(Path.GetFileNameWithoutExtension(current.MainModule.FileName))
            Try
                ' The Linux /proc cmdline file separates arguments with NUL characters; element 0
                ' is the runtime, and the first later argument not starting with a dash is taken
                ' as the program path.
                Dim args() As String = File.ReadAllText("/proc/" & p.Id & "/cmdline").Split(ChrW(0))
                Dim program As String = args.Skip(1).FirstOrDefault(Function(a) Not a.StartsWith("-"))
                If program IsNot Nothing AndAlso Path.GetFileNameWithoutExtension(program) = current.ProcessName Then Return True
            Catch ex As IOException
                ' The process has ended since it was listed.
            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns True and leaves message untouched when the clipboard accepts the data; on any
    ''' exception it returns False with the exception text in message. flag is passed as
    ''' SetDataObject's copy argument, which keeps the data on the clipboard after the application
    ''' exits.
    ''' </summary>
    Public Function send_clipboard(ByVal data As DataObject, ByRef message As String, Optional ByVal flag As Boolean = False) As Boolean
        send_clipboard = True
        Try
            Clipboard.SetDataObject(data, flag)
        Catch Ex As Exception
            send_clipboard = False
            message = Ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Flag that makes WNetAddConnection2 remember the connection in the user profile so it is
    ''' restored at later logons; WNetCancelConnection2 also accepts it to drop the remembered
    ''' entry.
    ''' </summary>
    Public Const CONNECT_UPDATE_PROFILE = &H1
    Declare Function WNetCancelConnection2 Lib "mpr.dll" Alias _
           "WNetCancelConnection2A" (ByVal lpName As String, ByVal dwFlags _
           As Integer, Optional ByVal fForce As Boolean = False) As Integer

    Declare Function WNetAddConnection2 Lib "mpr.dll" Alias _
    "WNetAddConnection2A" (ByRef lpNetResource As NETRESOURCE, _
    ByVal lpPassword As String, _
    ByVal lpUserName As String, _
    ByVal dwFlags As Integer) As Integer

    Public Const RESOURCE_CONNECTED = &H1
    Public Const RESOURCE_GLOBALNET = &H2
    Public Const RESOURCE_REMEMBERED = &H3
    Public Const RESOURCETYPE_ANY = &H0
    Public Const RESOURCETYPE_DISK = &H1
    Public Const RESOURCETYPE_PRINT = &H2
    Public Const RESOURCETYPE_UNKNOWN = &HFFFF
    Public Const RESOURCEUSAGE_CONNECTABLE = &H1
    Public Const RESOURCEUSAGE_CONTAINER = &H2
    Public Const RESOURCEUSAGE_RESERVED = &H80000000

End Module
