Imports System.IO.Compression

Public Class IpListTests
    ''' <summary>Answers a file dialog with the given path, as a user types it and confirms.</summary>
    Private Shared Function ChooseFile(ByVal fname As String) As Action(Of Form)
        ' Wraps AnswerFileDialog so that it can serve as the handler for a save or open dialog.
        Return Sub(f As Form) AnswerFileDialog(f, fname)
    End Function

    <Fact>
    Public Sub Add_edit_delete_and_export_import_round_trip_keep_DeleteIpList_in_step()
        Dim dir As String = NewFolder()
        Dim frm As Form1 = StartMain(dir)
        Try
            frm.TabControl1.SelectedTab = frm.TabPage6
            ' A comma in the comment is shown as a full-width comma, which is also what the export
            ' writes, so an exported row still splits into three fields.
            WithDialogs(Sub() ClickOn(frm.Button19), EditIp("10.0.0.1", "a,b", True))
            ' Use False leaves the new row unchecked.
            WithDialogs(Sub() ClickOn(frm.Button19), EditIp("host.example", "", False))
            WithDialogs(Sub() ClickOn(frm.Button19), EditIp("10.0.0.3", "", True))
            Assert.Equal("a，b", frm.ListView1.Items(0).SubItems(1).Text)
            Assert.False(frm.ListView1.Items(1).Checked)

            frm.ListView1.Items(1).Selected = True
            ' Button20 edits the selected row. Use True checks it.
            WithDialogs(Sub() ClickOn(frm.Button20), EditIp("host2.example", "web", True))
            Assert.Equal("host2.example", DeleteIpList(1).ip_address)
            Assert.True(frm.ListView1.Items(1).Checked)

            ' Button21 deletes the selected row after confirmation. The third entry then moves to
            ' index 1 in both the list and DeleteIpList.
            WithDialogs(Sub() ClickOn(frm.Button21), Reply(DialogResult.Yes))
            Assert.Equal(2, frm.ListView1.Items.Count)
            Assert.Equal("10.0.0.3", DeleteIpList(1).ip_address)

            Dim export As String = Path.Combine(dir, "list.txt")
            WithDialogs(Sub() ClickOn(frm.Button24), ChooseFile(export))
            ' The export writes one row per entry in the form use flag (1 or 0), address, comment,
            ' in code page 932.
            Assert.Equal({"1,10.0.0.1,a，b", "1,10.0.0.3,"}, File.ReadAllLines(export, Text.Encoding.GetEncoding(932)))

            ' The file holds two valid rows and one without fields. Afterwards the list holds
            ' exactly two entries, so the old entries are replaced and the bad line adds nothing.
            File.WriteAllLines(export, {"0,192.168.1.1,x", "1,172.16.0.1,y", "bad line"}, Text.Encoding.GetEncoding(932))
            WithDialogs(Sub() ClickOn(frm.Button23), ChooseFile(export))
            Assert.Equal(2, frm.ListView1.Items.Count)
            Assert.Equal(2, DeleteIpList.Count)

            ' An imported row edits its own entry.
            frm.ListView1.Items(1).Selected = True
            ' The editor opens on the imported address of the selected row.
            WithDialogs(Sub() ClickOn(frm.Button20), Sub(f As Form)
                                                          Assert.Equal("172.16.0.1", CType(f, FrmEditIp).TextBox1.Text)
                                                          EditIp("172.16.0.2", "z", False)(f)
                                                      End Sub)
            Assert.Equal("172.16.0.2", frm.ListView1.Items(1).Text)
            Assert.Equal("172.16.0.2", DeleteIpList(1).ip_address)
        Finally
            Quit(frm)
        End Try
    End Sub

    <Fact>
    Public Sub Apply_to_saved_logs_drops_only_lines_of_checked_entries()
        Dim dir As String = NewFolder()
        Dim save As String = Directory.CreateDirectory(Path.Combine(dir, "save")).FullName
        ' A kept line with UTF-8 bytes in it comes back byte for byte.
        Dim lines() As String = {"10.0.0.1 - - GET /a", "10.0.0.2 - - GET /b", "10.0.0.3 - - GET /検索 ""Café"""}
        Using gz As New GZipStream(File.Create(Path.Combine(save, "access_20261215.log.gz")), CompressionMode.Compress)
            ' The gzip content uses LF line ends and UTF-8, so the kept third line must come back
            ' with the same bytes.
            Dim data() As Byte = Text.Encoding.UTF8.GetBytes(String.Join(vbLf, lines) & vbLf)
            gz.Write(data, 0, data.Length)
        End Using
        File.WriteAllLines(Path.Combine(save, "access_log.20261215"), lines)

        Dim frm As Form1 = StartMain(dir)
        Try
            ' The account's save folder is where Button25 looks for logs.
            WithDialogs(Sub() ClickOn(frm.Button28), FillAccount("web", save_folder:=save))
            WithDialogs(Sub() ClickOn(frm.Button19), EditIp("10.0.0.1", "", True))
            ' The first entry is checked and the second is not. Only the first one's line is
            ' dropped.
            WithDialogs(Sub() ClickOn(frm.Button19), EditIp("10.0.0.2", "", False))

            ' For the .gz log the filtered copy takes the name without .gz. For the plain log,
            ' ".log" is appended. Both originals stay, and no .tmp is left over.
            ClickOn(frm.Button25)
            Dim kept() As String = {lines(1), lines(2)}
            Assert.Equal(kept, File.ReadAllLines(Path.Combine(save, "access_20261215.log")))
            Assert.Equal(kept, File.ReadAllLines(Path.Combine(save, "access_log.20261215.log")))
            Assert.True(File.Exists(Path.Combine(save, "access_20261215.log.gz")))
            Assert.False(File.Exists(Path.Combine(save, "access_20261215.log.tmp")))

            frm.TabControl1.SelectedTab = frm.TabPage6
            ' Checking CheckBox1 asks for confirmation, answered Yes. After that, applying the
            ' filter removes the original logs and keeps the filtered copies.
            WithDialogs(Sub() frm.CheckBox1.Checked = True, Reply(DialogResult.Yes))
            ClickOn(frm.Button25)
            Assert.False(File.Exists(Path.Combine(save, "access_20261215.log.gz")))
            Assert.False(File.Exists(Path.Combine(save, "access_log.20261215")))
            Assert.Equal(kept, File.ReadAllLines(Path.Combine(save, "access_log.20261215.log")))
        Finally
            Quit(frm)
        End Try
    End Sub
End Class
