' Moves settings between an INI file and a Hashtable through the Win32 private-profile calls.
' Table keys are strings of the form "section.key.type", where type is int, str or bool.
' read_ini_file fills the table and uses its current values as defaults, write_ini_file writes
' each entry back, and read_ini_int and read_ini_str read one key through read_ini_file. The
' module also holds small helpers for bool/int conversion, array set-up, bitmap loading without
' keeping the file open, MIME header and CRAM-MD5 encoding, recursive file listing and a
' license-key digest check.
Imports System.Text
Imports System.Security.Cryptography

Module lib_common

    ''' <summary>
    ''' Copies the value into the caller's StringBuilder, or lpDefault's text when the section or
    ''' key is absent; nSize bounds the characters copied.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias _
    "GetPrivateProfileString" (ByVal lpAppName As String, _
                               ByVal lpKeyName As String, _
                               ByVal lpDefault As String, _
                               ByVal lpReturnedString As System.Text.StringBuilder, _
                               ByVal nSize As Integer, _
                               ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Declared without Auto, so its strings are marshalled as ANSI.
    ''' </summary>
    Public Declare Function WritePrivateProfileString Lib "KERNEL32.DLL" Alias _
        "WritePrivateProfileString" (ByVal lpAppName As String, _
                                     ByVal lpKeyName As String, _
                                     ByVal lpString As String, _
                                     ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Returns the key's value parsed as an integer, or nDefault when it is missing; read_ini_file
    ''' uses it for both int and bool entries.
    ''' </summary>
    Public Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" Alias _
        "GetPrivateProfileInt" (ByVal lpAppName As String, _
                                ByVal lpKeyName As String, _
                                ByVal nDefault As Integer, _
                                ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' Gives 1 for True and 0 for False, the same encoding write_ini_file stores for bool entries.
    ''' </summary>
    Public Function bool2int(ByVal flag As Boolean) As Integer
        Dim ret As Integer = 0
        If flag = True Then ret = 1
        Return ret
    End Function
    ''' <summary>
    ''' Any non-zero value is True, so -1 and 2 both give True and only 0 gives False.
    ''' </summary>
    Public Function int2bool(ByVal v As Integer) As Boolean
        Dim ret As Boolean = False
        If v <> 0 Then ret = True
        Return ret
    End Function
    ''' <summary>
    ''' sum is the element count, so sum = 0 declares ary(-1), an empty array.
    ''' </summary>
    Public Function init_bmp(ByVal sum As Integer) As Bitmap()
        Dim ary(sum - 1) As Bitmap
        Dim i As Integer
        For i = 0 To sum - 1
            ary(i) = Nothing
        Next
        Return ary
    End Function
    Public Function init_str(ByVal sum As Integer) As String()
        Dim ary(sum - 1) As String
        Dim i As Integer
        For i = 0 To sum - 1
            ary(i) = ""
        Next
        Return ary
    End Function
    ''' <summary>
    ''' The FileStream is opened before the Try, so a missing or locked file throws straight to the
    ''' caller; once it is open, Finally closes it even when decoding fails.
    ''' </summary>
    Public Function read_bmp(ByVal fname As String) As Bitmap
        Dim img As Bitmap
        Dim fs As New System.IO.FileStream(fname, _
                    System.IO.FileMode.Open, _
                    System.IO.FileAccess.Read)
        Try
            ' A copy needs no open stream once it is made; the decoded source is freed at once.
            Using src As Image = Image.FromStream(fs)
                img = New Bitmap(src)
            End Using
        Finally
            fs.Close()
        End Try
        Return img
    End Function

    ''' <summary>
    ''' Keys split on '.' must give at least section, key and type; parts past the third are ignored
    ''' and shorter keys are skipped. Returns True once any key is well formed, even if its write
    ''' then throws, because those exceptions are swallowed; an empty or Nothing table returns
    ''' False.
    ''' </summary>
    Public Function write_ini_file(ByVal fname As String, _
                                    ByVal ht As Hashtable) As Boolean
        write_ini_file = False
        If ht Is Nothing Then Exit Function
        Dim seps As String, str As String
        Dim main_key As String
        Dim sub_key As String
        Dim typ As String
        If ht.Count > 0 Then
            For Each str In ht.Keys
                seps = "."
                Dim ary As String() = Split(str, seps)
                If ary.Length >= 3 Then
                    write_ini_file = True
                    main_key = ary(0)
                    sub_key = ary(1)
                    typ = ary(2)
                    Dim v

                    Try
                        ' bool is written as 1 or 0 so read_ini_file can read it back with
                        ' GetPrivateProfileInt; other values are converted to a string by the
                        ' late-bound call.
                        If typ = "bool" Then
                            If ht(str) Then
                                v = 1
                            Else
                                v = 0
                            End If
                        Else
                            v = ht(str)
                        End If
                        WritePrivateProfileString(main_key, sub_key, v, fname)
                    Catch ex As Exception

                    End Try
                End If
            Next
        End If

    End Function
    ''' <summary>
    ''' str needs a type suffix, e.g. "Main.Width.int"; a missing file gives 0, and a key without
    ''' three parts leaves the table empty, so the lookup yields Nothing, which converts to 0.
    ''' </summary>
    Public Function read_ini_int(ByVal fname As String, ByVal str As String) As Integer
        Dim ht As New Hashtable
        Dim aryStr As String()

        aryStr = New String() {str}
        If Not read_ini_file(fname, aryStr, ht) Then Return 0
        Return ht.Item(str)
    End Function
    ''' <summary>
    ''' Same flow as read_ini_int; a missing file gives "", but a key without three parts returns
    ''' Nothing.
    ''' </summary>
    Public Function read_ini_str(ByVal fname As String, ByVal str As String) As String
        Dim ht As New Hashtable
        Dim aryStr As String()

        aryStr = New String() {str}
        If Not read_ini_file(fname, aryStr, ht) Then Return ""
        Return ht.Item(str)
    End Function

    ''' <summary>
    ''' Values already in ht act as defaults: with ht("Main.Width.int") = 640 and no Width key in
    ''' section Main, 640 comes back. Returns False only for a missing or empty key list or a
    ''' missing file; malformed keys and unknown types are skipped without changing the result.
    ''' </summary>
    Public Function read_ini_file(ByVal fname As String, _
                                    ByVal key() As String, _
                                    ByRef ht As Hashtable) As Boolean
        Dim i As Integer
        Dim str As String, seps As String
        Dim main_key As String
        Dim sub_key As String
        Dim typ As String
        If key Is Nothing Then Return False
        If key.Length <= 0 Then Return False
        If ht Is Nothing Then ht = New Hashtable
        If Not System.IO.File.Exists(fname) Then
            Return False
        End If
        ' One 65536-character buffer is reused for every str entry; each call overwrites it, and
        ' ToString copies the text out before the next key.
        Dim sb As New System.Text.StringBuilder()
        sb.Capacity = 65536
        For i = 0 To key.Length - 1
            str = key(i)
            seps = "."
            Dim ary As String() = Split(str, seps)
            Dim v
            If ary.Length >= 3 Then
                main_key = ary(0)
                sub_key = ary(1)
                typ = ary(2)
                v = Nothing
                If typ = "int" Then
                    Dim def As Integer = 0
                    If ht.Contains(str) Then def = ht.Item(str)
                    v = GetPrivateProfileInt(main_key, sub_key, def, fname)
                ElseIf typ = "str" Then
                    Dim def As String = ""
                    If ht.Contains(str) Then def = ht.Item(str)
                    GetPrivateProfileString(main_key, sub_key, _
                                        def, sb, sb.Capacity, fname)
                    v = sb.ToString()
                ElseIf typ = "bool" Then
                    Dim def As Integer = 0
                    ' A stored True becomes default 1, so an absent key reads back as True.
                    If ht.Contains(str) AndAlso ht.Item(str) Then def = 1
                    v = GetPrivateProfileInt(main_key, sub_key, def, fname)
                    If CInt(v) <> 0 Then
                        v = True
                    Else
                        v = False
                    End If
                End If
                ' v stays Nothing only for an unknown type, which leaves any existing entry
                ' unchanged.
                If Not v Is Nothing Then
                    If ht.ContainsKey(key(i)) Then
                        ht.Item(key(i)) = v
                    Else
                        ht.Add(key(i), v)
                    End If
                End If
            End If
        Next
        Return True
    End Function

    Public Function EncodeMailHeader(ByVal str As String, ByVal enc As System.Text.Encoding) As String
        '文字コードをBase64でエンコードする
        Dim base64Str As String = Convert.ToBase64String(enc.GetBytes(str))
        '「=?エンコード名?B?Base64文字列?=」の形にする
        EncodeMailHeader = String.Format("=?{0}?B?{1}?=",
            enc.BodyName, base64Str)

    End Function

    ''' <summary>
    ''' Returns the base64 of "user hexdigest", where the digest is HMAC-MD5 of the decoded
    ''' challenge keyed with pass's ASCII bytes; a challenge that is not valid base64 yields an
    ''' empty string.
    ''' </summary>
    Public Function AuthenticateCRAM_MD5(ByVal challenge As String,
                                         ByVal user As String, ByVal pass As String) As String
        'キーを決定する
        Dim md5 As HMACMD5 = New HMACMD5(System.Text.Encoding.ASCII.GetBytes(pass))
        Dim s As String = ""
        Try
            'サーバーから来たchallengeをBase64デコードする
            Dim baseStr As Byte() = Convert.FromBase64String(challenge)
            'MD5ハッシュを計算する
            Dim hashStr As Byte() = md5.ComputeHash(baseStr)
            Dim hashStr2 As String = ""
            Dim b As Byte
            For Each b In hashStr
                '16進数にする。x2は2桁の16進数を表す
                hashStr2 = hashStr2 + b.ToString("x02")
            Next
            s = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(String.Format("{0} {1}", user, hashStr2)))
        Catch ex As Exception

        End Try
        Return s
    End Function

    ''' <summary>
    ''' Returns this directory's matches sorted, then, when flag is set, each subdirectory's results
    ''' appended in GetDirectories order; returns Nothing when path is absent or nothing matches
    ''' anywhere.
    ''' </summary>
    Public Function get_fname_from_path(ByVal path As String, ByVal pattern As String, ByVal flag As Boolean) As String()
        If Not System.IO.Directory.Exists(path) Then
            ' 指定されたディレクトリは存在しません
            Return Nothing
        End If
        'ディレクトリ内のすべてのファイル（サブディレクトリは含まない）
        Dim ary_fname() As String
        Dim i As Integer = 0
        Dim max As Integer = 10000
        Dim tmp As Integer = 1000
        ' Upper bound max means max + 1 slots; the buffer grows 1000 at a time and is trimmed
        ' after the loop, e.g. 3 files leave ary_fname(0 To 2).
        ReDim ary_fname(max)
        For Each f As String In System.IO.Directory.GetFiles(path, pattern)
            If i >= max Then
                max = max + tmp
                ReDim Preserve ary_fname(max)
            End If
            ary_fname(i) = f
            i += 1
        Next
        If i > 0 Then
            ReDim Preserve ary_fname(i - 1)
            Array.Sort(ary_fname)
        Else
            ary_fname = Nothing
        End If

        If flag Then
            'サブディレクトリも再帰的に検索する
            For Each d As String In System.IO.Directory.GetDirectories(path)
                Dim ary_sub() As String = get_fname_from_path(d, pattern, flag)
                Dim start As Integer
                If Not ary_sub Is Nothing AndAlso ary_sub.Length > 0 Then
                    If ary_fname Is Nothing Then start = 0 Else start = ary_fname.Length
                    ' With 3 existing entries and 2 new ones, start = 3 and the upper bound
                    ' becomes 4, so both fit after the existing ones.
                    ReDim Preserve ary_fname(start - 1 + ary_sub.Length)
                    Array.Copy(ary_sub, 0, ary_fname, start, ary_sub.Length)
                End If
            Next
        End If
        Return ary_fname
    End Function

    ''' <summary>
    ''' Accepts only 10-character keys whose ASCII MD5, as lowercase hex without dashes, equals the
    ''' stored digest; a Nothing key throws on Length.
    ''' </summary>
    Public Function check_key(ByVal key As String) As Boolean
        If key.Length <> 10 Then Return False
        Dim correct_key As String = "1cea051faeb40ac1ae1331f5b499ca87"

        Dim md5 As New MD5CryptoServiceProvider()
        Dim data As Byte() = System.Text.Encoding.ASCII.GetBytes(key)

        Dim bs As Byte() = md5.ComputeHash(data)

        'ハッシュ値を16進数に変換
        Dim result As String = BitConverter.ToString(bs).ToLower().Replace("-", "")

        If result = correct_key Then Return True
        Return False
    End Function
End Module
