''' <summary>
''' Tests that closing or minimizing the main form hides it to the tray, that the tray's menu item
''' or a double click brings it back, and that exit from the tray disposes the form and hides the
''' icon. Hidden is checked three ways (Visible, ShowInTaskbar and, under Mono, whether the X window
''' is mapped) by the shared assert helpers. Other tests check that a restore keeps the message log
''' and unsaved edits, and that a saved start-minimized setting makes the next start begin hidden.
''' </summary>
Public Class TrayTests
    ''' <summary>Whether the window is really mapped on the X display (Mono); elsewhere its Visible.</summary>
    Private Shared Function OnScreen(ByVal f As Form) As Boolean
        ' Looks up the Windows Forms assembly's internal Hwnd type by reflection; where it is not
        ' found, the form's Visible is the only signal left.
        Dim t As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.Hwnd")
        If t Is Nothing Then Return f.Visible
        ' Maps the form's handle to its Hwnd object through the static ObjectFromHandle, then
        ' reads Mapped, so a form that reports Visible False but still has a window on the display
        ' is caught.
        Return CBool(t.GetProperty("Mapped").GetValue(t.GetMethod("ObjectFromHandle").Invoke(Nothing, {f.Handle})))
    End Function

    Private Shared Sub AssertHidden(ByVal frm As Form1)
        Assert.False(frm.IsDisposed)
        ' Each of the three signals must be off; a form that is invisible but still listed in the
        ' taskbar fails here.
        Assert.False(frm.Visible OrElse frm.ShowInTaskbar OrElse OnScreen(frm))
    End Sub

    Private Shared Sub AssertShown(ByVal frm As Form1)
        Assert.True(frm.Visible AndAlso frm.ShowInTaskbar AndAlso OnScreen(frm))
    End Sub

    <Fact>
    Public Sub Close_and_minimize_hide_to_the_tray_show_and_double_click_restore_and_exit_closes()
        Dim frm As Form1 = StartMain(NewFolder())
        Try
            frm.Close()
            AssertHidden(frm)
            ClickOn(frm.表示ToolStripMenuItem)
            AssertShown(frm)

            ClickOn(frm.最小化ToolStripMenuItem)
            AssertHidden(frm)
            Assert.False(frm.最小化ToolStripMenuItem.Enabled)
            ' A left-button event with two clicks, passed straight to the icon's protected
            ' handler, stands in for a real double click on the tray icon.
            CallPrivate(frm.NotifyIcon1, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
            AssertShown(frm)
            Assert.True(frm.最小化ToolStripMenuItem.Enabled)

            ' Unsaved changes ask nothing without a license.
            frm.TextBox18.Text = "unsaved"
            ' An empty result from WithDialogs means no dialog came up while exiting, even with
            ' the text field edited.
            Assert.Empty(WithDialogs(Sub() ClickOn(frm.終了ToolStripMenuItem)))
            Assert.True(frm.IsDisposed)
            Assert.False(frm.NotifyIcon1.Visible)
        Finally
            ' Quit only when the form is still alive, since the exit path normally disposes it
            ' already.
            If Not frm.IsDisposed Then Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub A_restore_from_the_tray_keeps_the_message_log_and_unsaved_edits()
        Dim dir As String = NewFolder()
        Dim frm As Form1 = StartMain(dir)
        Try
            Dim log As String = FetchWithoutHost(frm, dir)
            frm.TextBox18.Text = "unsaved"

            ClickOn(frm.最小化ToolStripMenuItem)
            CallPrivate(frm.NotifyIcon1, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
            Application.DoEvents()
            AssertShown(frm)
            Assert.Equal(log, frm.frm_message.get_message())
            Assert.Equal("unsaved", frm.TextBox18.Text)
            Assert.True(frm.Button9.Enabled)
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Start_minimized_saved_on_starts_hidden_in_the_tray()
        Dim dir As String = NewFolder()
        Dim frm As Form1 = StartMain(dir)
        ' The setting is turned on and saved with Button9, then the form is quit and restarted
        ' from the same folder so the new instance reads it back.
        frm.CheckBox5.Checked = True
        ClickOn(frm.Button9)
        Quit(frm)

        ' Under Mono without a window manager the old minimized start spins inside Show for good.
        ' The run is ended with this message rather than left hanging.
        Using guard As New Threading.Timer(Sub() Environment.FailFast("TrayTests: the start with CheckBox5 on hung in Show"), Nothing, 20000, Threading.Timeout.Infinite)
            ' The guard fires once, after 20000 ms, and is disposed as soon as StartMain returns,
            ' so it only covers the start itself.
            frm = StartMain(dir)
        End Using
        Try
            Assert.True(frm.CheckBox5.Checked)
            AssertHidden(frm)
            ClickOn(frm.表示ToolStripMenuItem)
            AssertShown(frm)
        Finally
            Quit(frm)
        End Try
    End Sub
End Class
