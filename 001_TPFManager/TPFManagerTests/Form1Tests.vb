Imports TPF_Manager

''' <summary>
''' TPF Manager as My.MyApplication starts it, from / on the C: drive stand-in, so that its default
''' folder C:\TWS is /C:/TWS.
''' </summary>
Public Class Form1Tests
    ''' <summary>
    ''' Every path the tests write or compare starts with this folder, and rows read from it show
    ''' the file name upper-cased after it: Mixed.Tpf is listed as /C:/TWS/MIXED.TPF.
    ''' </summary>
    Private Const Folder = "/C:/TWS/"

    ''' <summary>
    ''' Files are named in upper case, as the list stores them: the drive stand-in keeps a name that
    ''' it looked up in another case for a second, so such a file rewritten at once would seem unchanged.
    ''' </summary>
    Public Sub New()
        ' xUnit builds a fresh instance for each test, so this runs before every test: it resets
        ' the working directory and empties the folder's top-level files, leaving only what the
        ' test itself writes.
        Environment.CurrentDirectory = "/"
        For Each old In IO.Directory.GetFiles(Folder)
            IO.File.Delete(old)
        Next
    End Sub

    ''' <summary>
    ''' The lines are joined with CRLF and a final CRLF is added, so ("A.TPF", "[HOST]", "SERVER=x")
    ''' writes "[HOST]\r\nSERVER=x\r\n". The commit test compares whole file text in this same form.
    ''' </summary>
    Private Shared Sub Tpf(ByVal name As String, ByVal ParamArray lines As String())
        IO.File.WriteAllText(Folder & name, String.Join(vbCrLf, lines) & vbCrLf)
    End Sub

    ''' <summary>
    ''' Main runs with no arguments inside Ui.Run. The steps are used in order, one per window that
    ''' comes to the top: the first gets the main form, and a step that opens a dialog or message
    ''' box hands that window to the next step.
    ''' </summary>
    Private Shared Sub Start(ByVal ParamArray steps As Action(Of Form)())
        Ui.Run(Sub() Global.TPF_Manager.My.MyApplication.Main(New String() {}), steps)
    End Sub

    ''' <summary>
    ''' Each row becomes "file|server|ip", and the rows are sorted, so no assertion depends on the
    ''' order the grid holds them in.
    ''' </summary>
    Private Shared Function Rows(ByVal form As Form) As String()
        Return DirectCast(form, Form1).DataGridView1.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value) & "|" & CStr(r.Cells(1).Value) & "|" & CStr(r.Cells(2).Value)).OrderBy(Function(r) r).ToArray()
    End Function

    <Fact>
    Public Sub StartListsTheFolderAndUndoRereadsIt()
        ' The files cover the read cases: a full [HOST] entry, a mixed-case name using
        ' HOST_URLSERVER with no IPADDRESS, keys under another section, and a .txt file.
        Tpf("ONE.TPF", "[HOST]", "SERVER=alpha", "IPADDRESS=127.0.0.11")
        Tpf("Mixed.Tpf", "[HOST]", "HOST_URLSERVER=beta")
        Tpf("THREE.TPF", "[OTHER]", "SERVER=gamma", "IPADDRESS=127.0.0.13")
        Tpf("notes.txt", "[HOST]", "SERVER=delta")
        Start(Sub(form)
                  Dim main = DirectCast(form, Form1)
                  ' MIXED.TPF shows that HOST_URLSERVER is read as the server and that a missing
                  ' key shows INVALID. THREE.TPF shows that keys outside [HOST] count as missing.
                  ' notes.txt is not listed at all.
                  Assert.Equal({"/C:/TWS/MIXED.TPF|beta|INVALID", "/C:/TWS/ONE.TPF|alpha|127.0.0.11", "/C:/TWS/THREE.TPF|INVALID|INVALID"}, Rows(form))
                  Assert.Equal("TPF Manager", form.Text)
                  Assert.True(main.Button_Edit.Enabled)
                  ' Any removal of a row marks the list unsaved in the title and disables Edit
                  ' until the folder is read again.
                  main.DataGridView1.Rows.RemoveAt(0)
                  Assert.Equal("TPF Manager - (UNSAVED)", form.Text)
                  Assert.False(main.Button_Edit.Enabled)
                  ' The reread list reflects the folder as it is now, not the grid before the
                  ' removal: THREE.TPF drops out because its file is gone, and the title and Edit
                  ' return to their saved state.
                  IO.File.Delete(Folder & "THREE.TPF")
                  main.Button_ReadTPFs.PerformClick()
                  Assert.Equal({"/C:/TWS/MIXED.TPF|beta|INVALID", "/C:/TWS/ONE.TPF|alpha|127.0.0.11"}, Rows(form))
                  Assert.Equal("TPF Manager", form.Text)
                  Assert.True(main.Button_Edit.Enabled)
                  form.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub AddRefusesABlankFileNameAndAddsTheRow()
        ' Pressing OK with empty fields brings up a message box. After that box is answered, the
        ' next step receives Dialog1 again, so the dialog stays open for a second try.
        Start(Sub(form) DirectCast(form, Form1).Button_Add.PerformClick(),
              Sub(dialog) Ui.Press(dialog, "OK"),
              Ui.Answer("File Name can not be left blank."),
              Sub(dialog)
                  Dim settings = DirectCast(dialog, Dialog1)
                  ' The row keeps the path exactly as typed, backslashes included, as the
                  ' assertion below shows.
                  settings.TextBox_FileName.Text = "C:\TWS\NEW.TPF"
                  settings.TextBox_ServerName.Text = "omega"
                  settings.TextBox_IPAddress.Text = "127.0.0.20"
                  Ui.Press(dialog, "OK")
              End Sub,
              Sub(form)
                  Assert.Equal({"C:\TWS\NEW.TPF|omega|127.0.0.20"}, Rows(form))
                  Assert.Equal("TPF Manager - (UNSAVED)", form.Text)
                  Assert.False(DirectCast(form, Form1).Button_Edit.Enabled)
                  form.Close()
              End Sub)
    End Sub

    ''' <summary>
    ''' All three files have complete [HOST] entries, so every row shows a real server and address.
    ''' </summary>
    Private Shared Sub ThreeFiles()
        Tpf("ONE.TPF", "[HOST]", "SERVER=alpha", "IPADDRESS=127.0.0.11")
        Tpf("TWO.TPF", "[HOST]", "SERVER=beta", "IPADDRESS=127.0.0.12")
        Tpf("THREE.TPF", "[HOST]", "SERVER=gamma", "IPADDRESS=127.0.0.13")
    End Sub

    ''' <summary>Selects every row but TWO.TPF's.</summary>
    Private Shared Function SelectAllButTwo(ByVal form As Form) As Form1
        ' Selected is assigned on every row, false included, so a row the grid may have selected
        ' by default cannot leak into the selection.
        Dim main = DirectCast(form, Form1)
        For Each row As DataGridViewRow In main.DataGridView1.Rows
            row.Selected = CStr(row.Cells(0).Value) <> "/C:/TWS/TWO.TPF"
        Next
        Return main
    End Function

    <Fact>
    Public Sub ChangeEditsEachSelectedRowThroughTheDialog()
        ThreeFiles()
        Dim shown As New List(Of String)
        ' The same step serves both dialogs, one per selected row. It records the values each
        ' dialog was filled with and appends -changed to the server.
        Dim answer = Sub(dialog As Form)
                         Dim settings = DirectCast(dialog, Dialog1)
                         shown.Add(settings.TextBox_FileName.Text & "|" & settings.TextBox_ServerName.Text & "|" & settings.TextBox_IPAddress.Text)
                         settings.TextBox_ServerName.Text &= "-changed"
                         Ui.Press(dialog, "OK")
                     End Sub
        Start(Sub(form)
                  Dim main = SelectAllButTwo(form)
                  main.Button_Change.PerformClick()
              End Sub,
              answer, answer,
              Sub(form)
                  ' The recorded values are sorted because the order of the dialogs follows the
                  ' grid's selection order, which this test does not fix.
                  Assert.Equal({"/C:/TWS/ONE.TPF|alpha|127.0.0.11", "/C:/TWS/THREE.TPF|gamma|127.0.0.13"}, shown.OrderBy(Function(s) s))
                  ' TWO.TPF was not selected, so it keeps its values. The edits leave the list
                  ' unsaved, so Edit stays disabled.
                  Assert.Equal({"/C:/TWS/ONE.TPF|alpha-changed|127.0.0.11", "/C:/TWS/THREE.TPF|gamma-changed|127.0.0.13", "/C:/TWS/TWO.TPF|beta|127.0.0.12"}, Rows(form))
                  Assert.False(DirectCast(form, Form1).Button_Edit.Enabled)
                  form.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedRowsOnlyAfterYes()
        ThreeFiles()
        Start(Sub(form)
                  Dim main = SelectAllButTwo(form)
                  main.Button_Delete.PerformClick()
              End Sub,
              Ui.Answer("Remove selected files from the list?", "No"),
              Sub(form)
                  Assert.Equal(3, Rows(form).Length)
                  DirectCast(form, Form1).Button_Delete.PerformClick()
              End Sub,
              Sub(box) Ui.Press(box, "Yes"),
              Sub(form)
                  Assert.Equal({"/C:/TWS/TWO.TPF|beta|127.0.0.12"}, Rows(form))
                  ' Removing rows never touches the disk: all three files remain.
                  Assert.Equal(3, IO.Directory.GetFiles(Folder).Length)
                  form.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub CommitRebuildsEveryFileFromTheTemplateAndRereads()
        ' The template holds a [HOST] section with a placeholder server, plus an [OPTIONS] section
        ' that every rebuilt file must carry over.
        IO.File.WriteAllText(Folder & "USER.TEMPLATE", "[HOST]" & vbCrLf & "SERVER=template" & vbCrLf & "[OPTIONS]" & vbCrLf & "RETRY=3" & vbCrLf)
        Tpf("ONE.TPF", "[HOST]", "SERVER=alpha", "IPADDRESS=127.0.0.11")
        Tpf("TWO.TPF", "[HOST]", "HOST_URLSERVER=beta", "IPADDRESS=127.0.0.12")
        Start(Sub(form)
                  Dim main = DirectCast(form, Form1)
                  ' TWO.TPF's row is found by its path rather than by position, since the grid's
                  ' order is not asserted.
                  main.DataGridView1.Rows.RemoveAt(main.DataGridView1.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "/C:/TWS/TWO.TPF").Index)
                  main.DataGridView1.Rows.Add("C:\TWS\NEW.TPF", "omega", "127.0.0.20")
                  ' This name has no folder part; after the commit it appears under /C:/TWS/.
                  main.DataGridView1.Rows.Add("PLAIN.TPF", "psi", "127.0.0.21")
                  main.TextBox_Template.Text = Folder & "USER.TEMPLATE"
                  main.Button_Rebuild.PerformClick()
              End Sub,
              Sub(box)
                  Assert.StartsWith("COMMIT CHANGES?", Ui.Message(box))
                  Ui.Press(box, "Yes")
              End Sub,
              Ui.Answer("Done!  No Errors."),
              Sub(form)
                  Assert.Equal({"/C:/TWS/NEW.TPF|omega|127.0.0.20", "/C:/TWS/ONE.TPF|alpha|127.0.0.11", "/C:/TWS/PLAIN.TPF|psi|127.0.0.21"}, Rows(form))
                  Assert.Equal("TPF Manager", form.Text)
                  form.Close()
              End Sub)
        ' TWO.TPF is gone from disk because its row was removed before the commit. The template
        ' file stays.
        Assert.Equal({"NEW.TPF", "ONE.TPF", "PLAIN.TPF", "USER.TEMPLATE"}, IO.Directory.GetFiles(Folder).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f))
        Assert.Equal("[HOST]" & vbCrLf & "SERVER=alpha" & vbCrLf & "IPADDRESS=127.0.0.11" & vbCrLf & "[OPTIONS]" & vbCrLf & "RETRY=3" & vbCrLf, IO.File.ReadAllText(Folder & "ONE.TPF"))
    End Sub

    <Fact>
    Public Sub CommitStopsWithoutATemplateOrWithABlankFileName()
        Tpf("ONE.TPF", "[HOST]", "SERVER=alpha", "IPADDRESS=127.0.0.11")
        ' The form is kept here so that later steps, which receive message boxes, can still reach
        ' it.
        Dim main As Form1 = Nothing
        Start(Sub(form)
                  main = DirectCast(form, Form1)
                  ' The template box is still empty, so confirming with Yes ends in the template
                  ' error.
                  main.Button_Rebuild.PerformClick()
              End Sub,
              Sub(box) Ui.Press(box, "Yes"),
              Ui.Answer("Error in Rebuilding Process: Please Select or create a Template file."),
              Sub(form)
                  IO.File.WriteAllText(Folder & "USER.TEMPLATE", "[HOST]")
                  main.TextBox_Template.Text = Folder & "USER.TEMPLATE"
                  ' A row with a blank file name stops the commit even once a template exists.
                  main.DataGridView1.Rows.Add("", "omega", "127.0.0.20")
                  main.Button_Rebuild.PerformClick()
              End Sub,
              Sub(box) Ui.Press(box, "Yes"),
              Ui.Answer("Error in Rebuilding Process: Missing File Name!"),
              Sub(form)
                  ' Neither failed commit deleted ONE.TPF, and the list still counts as unsaved.
                  Assert.True(IO.File.Exists(Folder & "ONE.TPF"))
                  Assert.Equal("TPF Manager - (UNSAVED)", form.Text)
                  form.Close()
              End Sub)
    End Sub

    ''' <summary>
    ''' The platform dialog's file name box is reached through reflection, filled with the path, and
    ''' then the named button is pressed.
    ''' </summary>
    Private Shared Sub Choose(ByVal dialog As Form, ByVal files As FileDialog, ByVal path As String, ByVal button As String)
        DirectCast(Ui.Field(files, "fileNameComboBox"), ComboBox).Text = path
        Ui.Press(dialog, button)
    End Sub

    <Fact>
    Public Sub SelectCopyAndChangeGoThroughTheirDialogs()
        ' The constructor does not clear this folder, so the test empties it itself before writing
        ' far.tpf.
        Const Other = "/C:/tmp/other/"
        IO.Directory.CreateDirectory(Other)
        For Each old In IO.Directory.GetFiles(Other)
            IO.File.Delete(old)
        Next
        IO.File.WriteAllText(Other & "far.tpf", "[HOST]" & vbCrLf & "SERVER=far" & vbCrLf)
        Tpf("ONE.TPF", "[HOST]", "SERVER=alpha", "IPADDRESS=127.0.0.11")
        Dim main As Form1 = Nothing
        Start(Sub(form)
                  main = DirectCast(form, Form1)
                  main.Button_SelectTemplate.PerformClick()
              End Sub,
              Sub(dialog) Choose(dialog, main.OpenFileDialog1, Folder & "ONE.TPF", "Open"),
              Sub(form)
                  Assert.Equal(Folder & "ONE.TPF", main.TextBox_Template.Text)
                  ' This click shows an Open dialog for the source and then a Save dialog. The
                  ' saved copy becomes the template, with identical text.
                  main.Button_TPFtoTemplate.PerformClick()
              End Sub,
              Sub(dialog) Choose(dialog, main.OpenFileDialog1, Folder & "ONE.TPF", "Open"),
              Sub(dialog) Choose(dialog, main.SaveFileDialog1, Folder & "copy.template", "Save"),
              Sub(form)
                  Assert.Equal(Folder & "copy.template", main.TextBox_Template.Text)
                  Assert.Equal(IO.File.ReadAllText(Folder & "ONE.TPF"), IO.File.ReadAllText(Folder & "copy.template"))
                  main.Button_ChangePath.PerformClick()
              End Sub,
              Sub(dialog)
                  ' SelectedPath is set on the component before OK is pressed, and is given
                  ' without its trailing slash.
                  main.FolderBrowserDialog1.SelectedPath = Other.TrimEnd("/"c)
                  Ui.Press(dialog, "OK")
              End Sub,
              Sub(form)
                  Assert.Equal(Other.TrimEnd("/"c), main.TextBox_Path.Text)
                  ' After the path changes, the list is read from the new folder, and the whole
                  ' path is upper-cased: far.tpf is listed as /C:/TMP/OTHER/FAR.TPF.
                  Assert.Equal({Other.ToUpper() & "FAR.TPF|far|INVALID"}, Rows(form))
                  form.Close()
              End Sub)
    End Sub

    <Fact>
    Public Sub EditOpensNotepadAndEditInNotepadRereadsTheList()
        IO.File.WriteAllText(Folder & "USER.TEMPLATE", "[HOST]" & vbCrLf & "SERVER=alpha" & vbCrLf)
        Tpf("ONE.TPF", "[HOST]", "SERVER=alpha", "IPADDRESS=127.0.0.11")
        ' EDITOR names a command that rewrites alpha to gamma in place. Clicking Edit Template is
        ' expected to run it on the template, which the loop below waits for.
        Environment.SetEnvironmentVariable("EDITOR", "sed -i s/alpha/gamma/")
        Start(Sub(form)
                  Dim main = DirectCast(form, Form1)
                  main.Button_EditTemplate.PerformClick()
                  ' The command runs as a separate process, so the file is polled for up to 100 ×
                  ' 100 ms, or 10 seconds.
                  For wait = 1 To 100
                      If IO.File.ReadAllText(Folder & "USER.TEMPLATE").Contains("gamma") Then Exit For
                      Thread.Sleep(100)
                  Next
                  Assert.Contains("SERVER=gamma", IO.File.ReadAllText(Folder & "USER.TEMPLATE"))
                  main.DataGridView1.Rows(0).Selected = True
                  ' With the row selected, Edit leaves the grid listing ONE.TPF with server gamma
                  ' and its address unchanged.
                  main.Button_Edit.PerformClick()
                  Assert.Equal({"/C:/TWS/ONE.TPF|gamma|127.0.0.11"}, Rows(form))
                  form.Close()
              End Sub)
    End Sub
End Class
