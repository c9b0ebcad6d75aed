Imports System.Reflection

''' <summary>
''' Starts Form1 the way Sub Main does, in a fresh working folder, clicks its controls through their
''' own Click wiring, and answers the modal dialogs (message boxes and editors) that a click opens.
''' </summary>
Module Harness

    Public Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "alg_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>As Sub Main: the working folder becomes ApplicationPath, then Form1 is shown.</summary>
    Public Function StartMain(ByVal folder As String) As Form1
        Directory.SetCurrentDirectory(folder)
        ApplicationPath = Directory.GetCurrentDirectory()
        Dim frm As New Form1()
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Public Sub Quit(ByVal frm As Form1)
        frm.Timer1.Stop()
        frm.force_exit = True
        frm.Close()
        frm.Dispose()
    End Sub

    ''' <summary>Raises the Click event of a control or menu item, as a click does.</summary>
    Public Sub ClickOn(ByVal item As Object)
        item.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(EventArgs)}, Nothing).Invoke(item, {EventArgs.Empty})
    End Sub

    ''' <summary>Calls a handler or routine that the program keeps Private.</summary>
    Public Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>The text of a message box form.</summary>
    Public Function MessageText(ByVal box As Form) As String
        Dim fi As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi Is Nothing Then Return box.Text
        Return CStr(fi.GetValue(box))
    End Function

    ''' <summary>Types a path into Mono's open/save dialog and presses its Open or Save button.</summary>
    Public Sub AnswerFileDialog(ByVal dlg As Form, ByVal fname As String)
        For Each c As Control In dlg.Controls
            If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = fname
        Next
        For Each c As Control In dlg.Controls
            If TypeOf c Is Button AndAlso (c.Text = "Save" OrElse c.Text = "Open") Then ClickOn(c)
        Next
    End Sub

    ''' <summary>A handler that answers a message box with the given button.</summary>
    Public Function Reply(ByVal answer As DialogResult) As Action(Of Form)
        Return Sub(box As Form) box.DialogResult = answer
    End Function

    ''' <summary>
    ''' Runs act; each modal dialog that opens meanwhile goes to the next handler, in order. One
    ''' that finds no handler left is cancelled. Returns the texts of the message boxes seen.
    ''' </summary>
    Public Function WithDialogs(ByVal act As Action, ParamArray handlers() As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim done As New HashSet(Of Form)
        Dim nextHandler As Integer = 0
        Dim tm As New Timer()
        tm.Interval = 50
        AddHandler tm.Tick, Sub()
                                Dim forms As New List(Of Form)
                                For Each f As Form In Application.OpenForms
                                    forms.Add(f)
                                Next
                                For Each f As Form In forms
                                    If f.Modal AndAlso f.Visible AndAlso Not done.Contains(f) Then
                                        done.Add(f)
                                        If f.GetType().Name = "MessageBoxForm" Then seen.Add(MessageText(f))
                                        If nextHandler < handlers.Length Then
                                            nextHandler += 1
                                            handlers(nextHandler - 1)(f)
                                        Else
                                            f.DialogResult = DialogResult.Cancel
                                        End If
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
        Try
            act()
        Finally
            tm.Stop()
            tm.Dispose()
        End Try
        Return seen
    End Function
End Module

''' <summary>Fills the account and IP/host editors and confirms them, as a user does.</summary>
Module AccountEditor
    Public Function FillAccount(ByVal name As String, Optional ByVal protocol As Integer = 1, Optional ByVal host As String = "", Optional ByVal user As String = "", Optional ByVal pass As String = "", Optional ByVal folder As String = "", Optional ByVal save_folder As String = "", Optional ByVal log_type As Integer = 0, Optional ByVal unc_path As String = "") As Action(Of Form)
        Return Sub(f As Form)
                   Dim ed As FrmEditAccount = CType(f, FrmEditAccount)
                   ed.TextBox1.Text = name
                   ed.ComboBox1.SelectedIndex = log_type
                   ed.TextBox3.Text = save_folder
                   ed.TabControl1.SelectedIndex = protocol - 1
                   ed.TextBox5.Text = host
                   ed.TextBox6.Text = user
                   ed.TextBox7.Text = pass
                   ed.TextBox8.Text = folder
                   ed.TextBox9.Text = unc_path
                   ClickOn(ed.Button1)
               End Sub
    End Function

    ''' <summary>
    ''' Adds the account "nohost", which lacks its FTP settings, and runs the daily fetch now, so one
    ''' account's lines reach the message log. Returns the log.
    ''' </summary>
    Public Function FetchWithoutHost(ByVal frm As Form1, ByVal dir As String) As String
        WithDialogs(Sub() ClickOn(frm.Button28), FillAccount("nohost", save_folder:=dir))
        frm.DateTimePicker16.Value = Now
        CallPrivate(frm, "Timer1_Tick", frm.Timer1, EventArgs.Empty)
        Return frm.frm_message.get_message()
    End Function

    ''' <summary>Fills the IP/host editor and confirms it.</summary>
    Public Function EditIp(ByVal ip As String, ByVal comment As String, ByVal use As Boolean) As Action(Of Form)
        Return Sub(f As Form)
                   Dim ed As FrmEditIp = CType(f, FrmEditIp)
                   ed.TextBox1.Text = ip
                   ed.TextBox2.Text = comment
                   ed.CheckBox1.Checked = use
                   ClickOn(ed.Button1)
               End Sub
    End Function
End Module
