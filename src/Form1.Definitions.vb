' Lists the form's configuration key names, each tagged with its value type, and builds a sample
' log file name from a company's log settings.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "メンバー定義"

    Public Function get_config_keys() As String()
        Return New String() {
            "license.key.str", "license.email.str", "common.minimum.bool", "common.get_time.str", "common.notify.bool",
            "common.subject.str", "common.from.str", "common.smtp_server.str", "common.smtp_auth.int", "common.pop_server.str",
            "common.smtp_user.str", "common.smtp_pass.str", "common.email.str", "common.clear.bool", "common.play_sound.bool",
            "common.sound_fname.str", "common.ver_check_flag.bool", "common.ver_check_term.int", "common.ver_check_date.str", "common.delete_ip.bool",
            "common.delete_log.bool", "common.delete_list.str", "common.support_url.str", "common.version_url.str", "common.version.str",
            "company.sum.int"
        }
    End Function


    ''' <summary>
    ''' Returns a pattern, not a real name: the literal YYYYMMDD.log.gz or X is appended with no
    ''' date filled in.
    ''' </summary>
    Private Function get_logname(ByVal company As CompanyStruct) As String
        Dim ret As String = ""
        Dim logname As String = ""
        ' Log type 0 picks the dated gzip pattern; any other value picks the X suffix.
        If company.log_type = 0 Then
            'week(dayly)
            logname = "access_"
            ' A non-empty header name replaces the default prefix only when the flag is set; e.g.
            ' header_name web_ gives web_YYYYMMDD.log.gz.
            If company.header_flag Then
                If company.header_name <> "" Then
                    logname = company.header_name
                End If
            End If
            ret = logname & ("YYYYMMDD.log.gz")
        Else
            'access
            logname = "access_log."
            If company.header_flag Then
                If company.header_name <> "" Then
                    logname = company.header_name
                End If
            End If
            ret = logname & ("X")
        End If
        Return ret
    End Function

#End Region

End Class
