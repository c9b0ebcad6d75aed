Imports System.Net
Imports System.Text

Namespace LANVOLIX.Version
    ''' <summary>
    ''' バージョンチェックのためのクラス
    ''' </summary>
    ''' <remarks></remarks>
    Public Class ClassCheck
        ''' <summary>ネットワーク上のURL</summary>
        Private _check_url As String = ApplicationCheckUrl
        ''' <summary>URLの配下のファイル名0,1,2…の順にミラーし１番目にあるものを正の値として扱う</summary>
        Private _check_fname As String() = New String() {ApplicationVersionTxt, ApplicationVersionBak}
        ''' <summary>アプリケーション名</summary>
        Private _application_name As String = ""
        ''' <summary>　バージョン番号</summary>
        Private _application_version As String = ""
        ''' <summary>エラーメッセージ</summary>
        Private _error_message As String = ""

        ''' <summary>
        ''' ネットワーク上のパス
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property check_url() As String
            Set(ByVal value As String)
                ' The URL is joined to each file name by plain concatenation in
                ' is_exist_new_version, so it needs its own trailing separator, for example ending
                ' in "/".
                Me._check_url = value
            End Set
            Get
                Return Me._check_url
            End Get
        End Property

        ''' <summary>
        ''' 複数あるファイル名を登録後、字数なら１番上にあるものを正の値として扱う
        ''' </summary>
        ''' <value>String()</value>
        ''' <returns>String()</returns>
        ''' <remarks></remarks>
        Public Property check_fname() As String()
            Set(ByVal value As String())
                ' The order of the array is the order of attempts, and the first entry whose
                ' download yields any text decides the result.
                Me._check_fname = value
            End Set
            Get
                Return Me._check_fname
            End Get
        End Property
        ''' <summary>
        ''' アプリケーション名
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property application_name() As String
            Set(ByVal value As String)
                Me._application_name = value
            End Set
            Get
                Return Me._application_name
            End Get
        End Property
        ''' <summary>
        ''' バージョン番号
        ''' </summary>
        ''' <value>String</value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public Property application_version() As String
            Set(ByVal value As String)
                Me._application_version = value
            End Set
            Get
                Return Me._application_version
            End Get
        End Property
        ''' <summary>
        ''' エラーメッセージ
        ''' </summary>
        ''' <value></value>
        ''' <returns>String</returns>
        ''' <remarks></remarks>
        Public ReadOnly Property error_message() As String
            Get
                ' Only is_exist_new_version clears and fills this value, so it holds the messages
                ' from the most recent call.
                Return Me._error_message
            End Get
        End Property
        ''' <summary>
        ''' バージョン記号から主バージョン、副バージョンを算出（ルール）
        ''' </summary>
        ''' <param name="version">バージョン記号</param>
        ''' <param name="mj_number">主バージョン</param>
        ''' <param name="mn_number">副バージョン</param>
        ''' <remarks></remarks>
        Private Sub get_version_number(ByVal version As String, ByRef mj_number As Integer, ByRef mn_number As Integer)
            ' Only a value with exactly two dot-separated parts is parsed: "2.10" gives 2 and 10,
            ' while "1.2.3" or "5" leaves both at 0, and a non-numeric part makes CInt throw.
            Dim s As String() = Split(version, ".")
            ''’初期化
            mj_number = 0
            mn_number = 0
            If s.Length = 2 Then
                mj_number = CInt(s(0))
                mn_number = CInt(s(1))
            End If

        End Sub
        ''' <summary>
        ''' 新しいバージョンがある場合にtrueを返し、バージョン番号、場所を返す
        ''' </summary>
        ''' <param name="contents">ネットワーク上あるファイルの内容</param>
        ''' <param name="ver_str">バージョン番号}</param>
        ''' <param name="url_site">アプリケーションを配置したシステム</param>
        ''' <param name="url_file">新バージョンを格納しているファイル</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function check_contents(ByVal contents As String, ByRef ver_str As String, ByRef url_site As String, ByRef url_file As String) As Boolean
            Dim ret As Boolean = False
            Dim line As String()
            Dim l As String
            ' Carriage returns are removed first so that both CRLF and LF text split into lines on
            ' LF alone.
            contents = contents.Replace(vbCr, "")
            line = Split(contents, vbLf)
            For Each l In line
                ''’ベースアプリケーションと同じ名前があるものだけ比較する
                If l.StartsWith(Me._application_name, StringComparison.CurrentCultureIgnoreCase) Then
                    ' The comma fields are used positionally: index 2 is the version, 3 the site
                    ' and 4 the file. The StartsWith test is a case-insensitive prefix match, so a
                    ' name that merely begins with the application name also qualifies.
                    Dim s As String() = Split(l, ",")
                    ' A matching line with fewer than five fields leaves ret False, so it falls
                    ' into the Else branch below, which clears the outputs and ends the search.
                    If s.Length >= 5 Then

                        ''’現在
                        Dim org_mjno As Integer = 0
                        Dim org_mnno As Integer = 0
                        ''’対象
                        Dim target_mjno As Integer = 0
                        Dim target_mnno As Integer = 0
                        ''’対象のバージョン
                        Dim target_ver As String = s(2)

                        ' The comparison is numeric, not textual. Current "1.2" against target
                        ' "1.10" compares 2 < 10 and returns True. Current "1.9" against "2.0"
                        ' returns True through the major test. Against "0.9" it returns False.
                        Call get_version_number(_application_version, org_mjno, org_mnno)
                        Call get_version_number(target_ver, target_mjno, target_mnno)
                        ''’主バージョンが同じ時
                        If org_mjno = target_mjno Then
                            ''副バージョンが上がった場合trueを返す
                            If org_mnno < target_mnno Then
                                ret = True
                            End If
                            ''’主バージョンが高い場合
                        ElseIf org_mjno < target_mjno Then
                            ''’対象バージョンはより大きい
                            ret = True
                        End If
                    End If
                    ''’新しいバージョンを発見した場合
                    If ret Then
                        'stage, url_site, url_file, ver
                        ver_str = s(2)
                        ' The outputs are written only from the first line whose name matches,
                        ' because both branches leave the loop.
                        url_site = s(3)
                        url_file = s(4)
                        Exit For
                    Else

                        ' When the first matching line is not newer, the outputs are cleared. When
                        ' no line matches at all, they are left exactly as the caller passed them.
                        ver_str = ""
                        url_site = ""
                        url_file = ""
                        Exit For
                    End If
                End If
            Next
            Return ret
        End Function
        ''' <summary>
        ''' 新しいバージョンがある場合にtrue、バージョン番号、場所を返す
        ''' </summary>
        ''' <param name="ver_str">バージョン番号</param>
        ''' <param name="url_site">アプリケーションを配置したシステム</param>
        ''' <param name="url_file">新バージョンを格納しているファイル</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function is_exist_new_version(ByRef ver_str As String, ByRef url_site As String, ByRef url_file As String) As Boolean
            ' ret starts True and each failed setting turns it off and appends its own message, so
            ' one call reports every missing setting at once.
            Dim ret As Boolean = True

            ''’ エラーでなければ、主バージョン、副バージョン、リリースバージョンを返す

            ''’　エラーパターン列挙
            _error_message = ""
            ' In Visual Basic a Nothing string compares equal to "", so an unset URL is also
            ' caught here.
            If Me._check_url = "" Then
                ret = False
                _error_message += vbCrLf & "バージョン記載ファイル名を置いたURLが指定されていません"
            End If
            If Me._check_fname Is Nothing Then
                ret = False
                _error_message += vbCrLf & "バージョン記載ファイル名リストが指定されていません"
            End If
            If Me._application_name = "" Then
                ret = False
                _error_message += vbCrLf & "アプリケーション名が指定されていません"
            End If
            If Me._application_version = "" Then
                ret = False
                _error_message += vbCrLf & "バージョン番号が指定されていません"
            End If
            ''　うち1つでもエラーの元があれば認めないが、エラーメッセージをためて出す
            If Not ret Then
                ' The header goes in front, so the text reads as the header followed by one
                ' CRLF-separated line per problem.
                _error_message = "バージョンチェックでエラーが発生しました" & _error_message
                Return ret
            End If
            ''’　エラーがない場合に検索開始
            ret = False

            Dim i As Integer

            ' Files are tried in array order. An empty array has upper bound -1, so the loop does
            ' not run and the result is False.
            For i = 0 To Me._check_fname.GetUpperBound(0)

                Dim url_ver_path As String = _check_url & _check_fname(i)
                Dim wc As WebClient = Nothing
                Dim contents As String = ""
                Try
                    ' A new WebClient is created for each attempt and the text is decoded as
                    ' UTF-8. Any exception during the download leaves contents empty, so the loop
                    ' moves on to the next file name.
                    wc = New WebClient()
                    wc.Encoding = Encoding.UTF8
                    contents = wc.DownloadString(url_ver_path)
                Catch ex As Exception

                Finally
                    ' Disposal sits in Finally so the client is released whether the download
                    ' succeeded or threw.
                    If wc IsNot Nothing Then
                        wc.Dispose()
                    End If
                End Try
                ''内容を読み込んでいる時に読み込み元のファイルを変えると読み込めなくなるので、失敗した場合は正の結果であることを保証するため、先に
                ''読み込めるものがあればそれを利用する。なお、途中のバージョンファイルを決して置かないこと
                If contents <> "" Then
                    ''対象ファイルからバージョンチェック
                    ret = check_contents(contents, ver_str, url_site, url_file)
                    ' The first non-empty download is final. Later file names are not tried, even
                    ' when check_contents finds nothing newer or no matching line.
                    Exit For
                End If
            Next


            ' The result is False when every download failed or returned empty text, and in that
            ' case error_message stays empty.
            Return ret

        End Function
    End Class
End Namespace
