' Manages the account list (ListView2 backed by CompanyList) and the IP/host list (ListView1
' backed by DeleteIpList), plus a few settings controls. Accounts are added, edited and deleted
' through a modal FrmEditAccount dialog. A row's index in each list view is used directly as the
' index into its backing list, so every add, edit and delete changes both at the same position to
' keep them aligned. Check-box events are filtered by enable_save_button and each entry's
' load_flag, so checks set during loading do not count as edits. Every real change calls
' enable_save with the handler's name.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies each field of the entry into the dialog and shows it modally. Only when the dialog
    ''' reports OK are the fields copied back into the ByRef entry and True returned, so on cancel
    ''' the caller's entry stays unchanged; load_flag is never passed through and keeps its value.
    ''' </summary>
    Private Function disp_frm_edit_account(ByRef company_temp As CompanyStruct) As Boolean
        Dim ret As Boolean = False
        Dim frm_edit_account As New FrmEditAccount
        frm_edit_account.p_frm = Me
        frm_edit_account.use_flag = company_temp.use_flag
        frm_edit_account.account_name = company_temp.account_name
        frm_edit_account.title = company_temp.title
        frm_edit_account.log_type = company_temp.log_type
        frm_edit_account.save_folder = company_temp.save_folder
        frm_edit_account.connect_protocol = company_temp.connect_protocol
        frm_edit_account.header_flag = company_temp.header_flag
        frm_edit_account.header_name = company_temp.header_name
        frm_edit_account.ftp_host = company_temp.ftp_host
        frm_edit_account.ftp_user = company_temp.ftp_user
        frm_edit_account.ftp_pass = company_temp.ftp_pass
        frm_edit_account.ftp_folder = company_temp.ftp_folder
        frm_edit_account.unc_path = company_temp.unc_path
        frm_edit_account.unc_user = company_temp.unc_user
        frm_edit_account.unc_pass = company_temp.unc_pass

        ' The tab index is the protocol value minus one, so a protocol value of 1 opens the first
        ' tab and 2 the second.
        frm_edit_account.TabControl1.SelectedIndex = frm_edit_account.connect_protocol - 1
        frm_edit_account.ShowDialog()
        ' The dialog's own result property is tested, not the value returned by ShowDialog.
        If frm_edit_account.result = DialogResult.OK Then
            ret = True
            'OKが押された時の処理
            '各値を構造体へ格納
            company_temp.use_flag = frm_edit_account.use_flag
            company_temp.account_name = frm_edit_account.account_name
            company_temp.title = frm_edit_account.title
            company_temp.log_type = frm_edit_account.log_type
            company_temp.save_folder = frm_edit_account.save_folder
            company_temp.connect_protocol = frm_edit_account.connect_protocol
            company_temp.header_flag = frm_edit_account.header_flag
            company_temp.header_name = frm_edit_account.header_name
            company_temp.ftp_host = frm_edit_account.ftp_host
            company_temp.ftp_user = frm_edit_account.ftp_user
            company_temp.ftp_pass = frm_edit_account.ftp_pass
            company_temp.ftp_folder = frm_edit_account.ftp_folder
            company_temp.unc_path = frm_edit_account.unc_path
            company_temp.unc_user = frm_edit_account.unc_user
            company_temp.unc_pass = frm_edit_account.unc_pass
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here
        ' after its values have been read.
        frm_edit_account.Dispose()

        Return ret
    End Function

    ''' <summary>
    ''' Adds an account. It starts from defaults (enabled, FTP, automatic log type, empty strings),
    ''' lets the user fill them in, and appends the entry only after the dialog is confirmed.
    ''' </summary>
    Private Sub Button28_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button28.Click
        Dim ret As Boolean = False
        Dim company_temp As New CompanyStruct
        company_temp.use_flag = True
        company_temp.account_name = ""
        company_temp.title = ""
        company_temp.log_type = LOG_SEL.AUTO
        company_temp.save_folder = ""
        company_temp.connect_protocol = ENUM_CONNECT_PROTOCOL.ftp
        company_temp.header_flag = False
        company_temp.header_name = ""
        company_temp.ftp_host = ""
        company_temp.ftp_user = ""
        company_temp.ftp_pass = ""
        company_temp.ftp_folder = ""
        company_temp.unc_path = ""
        company_temp.unc_user = ""
        company_temp.unc_pass = ""
        ' load_flag True means the entry is past loading, so ListView2_ItemChecked treats later
        ' check changes on this row as user edits.
        company_temp.load_flag = True

        ret = disp_frm_edit_account(company_temp)
        If ret = False Then
            'キャンセル
            Exit Sub
        End If

        Dim ret_kakunin As Boolean = False
        ' A duplicate name is allowed, but only after the user confirms with Yes; answering No
        ' discards the entry that was entered.
        If is_exist_account(company_temp.account_name) = True Then
            Dim mes As String
            mes = company_temp.account_name & "は既に登録されています。" & vbCrLf & _
                  "追加登録しますか？"
            If MessageBox.Show(mes, ApplicationName, _
                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                ret_kakunin = True
            End If
        Else
            ret_kakunin = True
        End If

        ' CompanyList.Add and ListView2.Items.Add both append at the end, so the new row's index
        ' matches its list entry.
        If ret_kakunin = True Then
            'グローバル配列データへの登録
            CompanyList.Add(company_temp)
            'リストへの登録とチェックマークのセット
            Dim item As New ListViewItem(company_temp.account_name)
            item.Checked = company_temp.use_flag
            'ログファイル名を取得し、項目追加
            item.SubItems.Add(get_logname(company_temp))
            ListView2.Items.Add(item)

            enable_save("Button28_Click")
        End If
    End Sub

    ''' <summary>
    ''' Edits the first selected account. The copy read at the row's index is edited and written
    ''' back to the same index, and then the check, name and log-name columns of that row are
    ''' refreshed. With nothing selected it does nothing.
    ''' </summary>
    Private Sub Button27_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button27.Click
        If ListView2.SelectedItems.Count > 0 Then
            'フォームを開いて情報を編集する
            '選択された項目の情報を取得して、フォームへ渡す
            Dim account_index As Integer = 0
            Dim ret As Boolean = False
            Dim company_temp As New CompanyStruct
            account_index = ListView2.SelectedItems(0).Index
            company_temp = CompanyList(account_index)

            ret = disp_frm_edit_account(company_temp)
            If ret = False Then
                'キャンセル
                Exit Sub
            End If

            'グローバル配列データの更新
            CompanyList(account_index) = company_temp
            'リストの更新
            ListView2.Items(account_index).Checked = company_temp.use_flag
            ' SubItems(0) is the item's own text, which is the account-name column.
            ListView2.Items(account_index).SubItems(0).Text = company_temp.account_name
            'ログファイル名も再取得
            ListView2.Items(account_index).SubItems(1).Text = get_logname(company_temp)
            enable_save("Button27_Click")
        End If

    End Sub

    ''' <summary>
    ''' Setting Checked raises ListView2_ItemChecked before the editor opens, so the entry's
    ''' use_flag may already be updated when it is passed to the dialog.
    ''' </summary>
    Private Sub ListView2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView2.DoubleClick
        If ListView2.SelectedItems.Count > 0 Then
            ListView2.SelectedItems(0).Checked = Not ListView2.SelectedItems(0).Checked
        End If
        Button27_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Deletes the selected account after a warning. The row and the list entry are removed at the
    ''' same index, which keeps the later rows aligned.
    ''' </summary>
    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        If ListView2.SelectedItems.Count > 0 Then
            Dim mes As String
            Dim account_index As Integer = 0
            Dim company_temp As New CompanyStruct
            account_index = ListView2.SelectedItems(0).Index
            company_temp = CompanyList(account_index)
            mes = "アカウント：" & company_temp.account_name & "を削除しますか？" & vbCrLf & _
                  "削除すると元には戻せません"
            If MessageBox.Show(mes, ApplicationName, _
                   MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                'グローバル配列データから削除
                ListView2.SelectedItems(0).Remove()                     'リストから削除
                ' account_index was read before the row was removed, so it still points at the
                ' matching entry.
                CompanyList.RemoveAt(account_index)                     '配列から削除
                enable_save("Button26_Click")
            End If
        End If
    End Sub

    'リスト内でののアイテムの移動時、チェックボックスの状態が変わった時に実行される
    Private Sub ListView2_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView2.ItemChecked
        '保存ボタンが無効の時は動かないようにする
        If enable_save_button = False Then
            ' CheckBox1_CheckedChanged clears this flag while its prompt is open, and check events
            ' are ignored whenever saving is disabled.
            Exit Sub
        End If

        'Loadイベント処理中はチェックに反応しない
        If ListView2.Items.Count <= 0 Then
            Exit Sub
        End If

        'データからアカウントを取得
        Dim account_index As Integer = 0
        Dim company_temp As New CompanyStruct
        ' Relies on rows and CompanyList entries sharing indexes.
        account_index = e.Item.Index
        company_temp = CompanyList(account_index)

        'load_flagが立っているか？
        ' Mono raises no check event of its own when the list's window is created or recreated,
        ' so there every check event is the user's.
        If company_temp.load_flag = True OrElse Type.GetType("Mono.Runtime") IsNot Nothing Then
            Dim ListView_flag As Boolean        'チェックボックスの状態
            Dim Visible_flag As Boolean

            'チェックボックスの状態を取得
            ListView_flag = ListView2.Items(account_index).Checked

            '表示中か？
            Visible_flag = ListView2.Visible
            '表示中にチェックが外れた時は保存ボタンをアクティブにする
            If Visible_flag = True Then     '表示中の時
                ' Only a real difference counts as an edit. For example, unchecking a row whose
                ' use_flag is True sets use_flag to False and enables saving, while a repeated
                ' event with the same state changes nothing. A hidden list is never compared.
                If ListView_flag <> company_temp.use_flag Then  'チェックの状態が異なっていたら・・・
                    '必要であれば保存ボタンをアクティブに
                    company_temp.use_flag = Not company_temp.use_flag       '反転させておく
                    enable_save("ListView2_ItemChecked")
                End If
            End If
        End If

        'チェックの状態を保存
        'リストを複写
        'リスト内でのドラックは１アイテムずつしか移動できないので、使われているインデックスは1つといえる
        company_temp.load_flag = True        'load中でない
        ' load_flag is set True on every pass, so the first event after loading arms the entry
        ' even when no comparison was made.
        CompanyList(account_index) = company_temp
    End Sub

    'チェックボックスの状態が変わった時に実行される
    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        '保存ボタンが無効の時は動かないようにする
        If enable_save_button = False Then
            Exit Sub
        End If

        'Loadイベント処理中はチェックに反応しない
        If ListView1.Items.Count <= 0 Then
            Exit Sub
        End If

        'データからIP/ホストを取得
        Dim ip_index As Integer = 0
        Dim del_ip As New DeleteStruct
        ip_index = e.Item.Index
        del_ip = DeleteIpList(ip_index)

        'load_flagが立っているか？
        ' Mono raises no check event of its own when the list's window is created or recreated,
        ' so there every check event is the user's.
        If del_ip.load_flag = True OrElse Type.GetType("Mono.Runtime") IsNot Nothing Then
            Dim ListView_flag As Boolean        'チェックボックスの状態
            Dim Visible_flag As Boolean

            'チェックボックスの状態を取得
            ListView_flag = ListView1.Items(ip_index).Checked

            '表示中か？
            Visible_flag = ListView1.Visible
            '表示中にチェックが外れた時は保存ボタンをアクティブにする
            If Visible_flag = True Then     '表示中の時
                If ListView_flag <> del_ip.use_flag Then  'チェックの状態が異なっていたら・・・
                    '必要であれば保存ボタンをアクティブに
                    del_ip.use_flag = Not del_ip.use_flag       '反転させておく
                    enable_save("ListView1_ItemChecked")
                End If
            End If
        End If

        'チェックの状態を保存
        'リストを複写
        'リスト内でのドラックは１アイテムずつしか移動できないので、使われているインデックスは1つといえる
        del_ip.load_flag = True        'load中でない
        ' Writes back the updated use_flag and armed load_flag at the same index.
        DeleteIpList(ip_index) = del_ip
    End Sub

    Private Sub メッセージを表示ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles メッセージを表示ToolStripMenuItem.Click
        ' Shows the message window without blocking this form.
        frm_message.Show()
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Maps the tab names TabPage3 to TabPage7 to the numbers 3 to 7; any other tab gives 0.
        Dim selected_tab As String = TabControl1.SelectedTab.Name
        If selected_tab = "TabPage3" Then
            tab_current = 3
        ElseIf selected_tab = "TabPage4" Then
            tab_current = 4
        ElseIf selected_tab = "TabPage5" Then
            tab_current = 5
        ElseIf selected_tab = "TabPage6" Then
            tab_current = 6
        ElseIf selected_tab = "TabPage7" Then
            tab_current = 7
        Else
            tab_current = 0
        End If

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        '保存ボタンが無効の時は動かないようにする
        If enable_save_button = False Then
            Exit Sub
        End If

        'チェックされた時はメッセージを表示して、OKならそのまま
        'NGならチェックを外す
        If CheckBox1.Checked = True Then
            ' Clearing the flag makes the re-entrant CheckedChanged raised by unchecking below
            ' return at the guard instead of prompting again. The flag is restored after the
            ' prompt.
            enable_save_button = False
            '警告表示
            If MessageBox.Show("ダウンロードしたオリジナルログファイルは削除されますがよろしいですか？", ApplicationName, _
                               MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then

                enable_save("panel_ValueChanged")
            Else
                ' Declining reverts the box without enabling save, because the setting returns to
                ' its previous state.
                CheckBox1.Checked = False
            End If
            enable_save_button = True
        Else
            ' Unchecking needs no confirmation and counts as a change at once.
            enable_save("panel_ValueChanged")
        End If
    End Sub

End Class
