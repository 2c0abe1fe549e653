''' <summary>
''' A Windows Forms editor that lists every top-level *.tpf file in a chosen folder in a grid, with
''' each file's HOST server and IP values read through IniFile. Adding, changing or removing rows
''' marks the form unsaved and disables Notepad editing of single files until the folder is read
''' again. Rebuilding deletes the folder's .tpf files and then writes one copy of the template file
''' per row, with that row's server and IP in it. It then rereads the folder so the grid matches the
''' disk. A template can be picked, opened in Notepad, or made by copying an existing .tpf.
''' </summary>
Public Class Form1


    ''' <summary>
    ''' Missing keys come back as "INVALID". HOST_URLSERVER is read only when SERVER yields that
    ''' value, so SERVER wins whenever both exist. The full path goes into the first cell, and Edit
    ''' and rebuild later use it as the file to open or write.
    ''' </summary>
    Private Sub ReadIni(ByVal TPF As String)
        Dim TPF_Ini As New IniFile(TPF)
        Dim ServerName = TPF_Ini.IniReadValue("HOST", "SERVER", "INVALID")

        If ServerName = "INVALID" Then
            ServerName = TPF_Ini.IniReadValue("HOST", "HOST_URLSERVER", "INVALID")
        End If

        Dim IPAddress = TPF_Ini.IniReadValue("HOST", "IPADDRESS", "INVALID")
        Dim tempRow() As String = {TPF, ServerName, IPAddress}
        DataGridView1.Rows.Add(tempRow)
    End Sub

    ''' <summary>
    ''' Only SERVER and IPADDRESS are written. A HOST_URLSERVER key carried over from the template
    ''' stays as it was, but it is ignored on the next read because SERVER is now present.
    ''' </summary>
    Private Sub WriteIni(ByVal TPF As String, ByVal ServerName As String, ByVal IPAddress As String)
        Dim TPF_Ini As New IniFile(TPF)

        TPF_Ini.IniWriteValue("HOST", "SERVER", ServerName)
        TPF_Ini.IniWriteValue("HOST", "IPADDRESS", IPAddress)
    End Sub

    ''' <summary>
    ''' Clearing and adding rows raise RowsRemoved and RowsAdded, which set the unsaved title and
    ''' disable Edit. The title reset and the Edit re-enable must therefore come after the loop.
    ''' </summary>
    Private Sub RefreshTPFs()
        DataGridView1.Rows.Clear()

        For Each foundFile As String In My.Computer.FileSystem.GetFiles(TextBox_Path.Text, FileIO.SearchOption.SearchTopLevelOnly, "*.tpf")
            ' The uppercased path is what the grid holds. Windows paths ignore case, so it still
            ' opens the same file.
            ReadIni(foundFile.ToUpper)
        Next

        Me.Text = "TPF Manager"
        Button_Edit.Enabled = True
    End Sub

    Private Sub Button_ReadTPFs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ReadTPFs.Click
        RefreshTPFs()
    End Sub

    Private Sub WriteTpfs()
        Try
            If My.Computer.FileSystem.FileExists(TextBox_Template.Text) = True And DataGridView1.Rows.Count > 0 Then
                Dim OK As Boolean = True
                ' Every row is checked before anything is deleted, so an empty name aborts the
                ' rebuild with the folder untouched. The throw goes straight to the Catch and its
                ' message box.
                For Each row As DataGridViewRow In DataGridView1.Rows
                    ' In Visual Basic, a Nothing cell compares equal to "", so a row with an empty
                    ' file name is caught here too.
                    If row.Cells(0).Value = "" Then
                        DataGridView1.CurrentCell = row.Cells(0)
                        OK = False
                        Throw New Exception("Missing File Name!")
                    End If
                Next

                If OK = True Then
                    ' All existing top-level .tpf files are removed first, so a renamed or removed
                    ' row leaves no old file behind.
                    For Each foundFile As String In My.Computer.FileSystem.GetFiles(TextBox_Path.Text, FileIO.SearchOption.SearchTopLevelOnly, "*.tpf")
                        My.Computer.FileSystem.DeleteFile(foundFile)
                    Next

                    For Each row As DataGridViewRow In DataGridView1.Rows
                        ' A plain file name, as the dialog may give, is put in the TPF folder.
                        Dim TPF = CStr(row.Cells(0).Value)
                        ' For example, "SITE1.TPF" becomes the folder path joined with
                        ' "SITE1.TPF", while "C:\X\SITE1.TPF" is kept as it is.
                        If Not TPF Like "*[\/]*" Then TPF = IO.Path.Combine(TextBox_Path.Text, TPF)
                        ' The template is copied over any existing file, and then only the two
                        ' HOST keys are replaced. Every other setting in each .tpf comes from the
                        ' template.
                        My.Computer.FileSystem.CopyFile(TextBox_Template.Text, TPF, True)
                        WriteIni(TPF, CStr(row.Cells(1).Value), CStr(row.Cells(2).Value))
                    Next
                End If
            Else
                Throw New Exception("Please Select or create a Template file.")
            End If

            MsgBox("Done!  No Errors.")
            RefreshTPFs()

            Me.Text = "TPF Manager"
            Button_Edit.Enabled = True
        Catch ex As Exception
            MsgBox("Error in Rebuilding Process: " & ex.Message)
        End Try

    End Sub

    Private Sub Button_Rebuild_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Rebuild.Click
        ' Only a Yes answer runs the rebuild. Any other answer leaves the files and the grid as
        ' they are.
        If MsgBox("COMMIT CHANGES?" & vbLf & vbCr & vbLf & vbCr & "NOTE: All existing TPF files will be erased/overwritten using the settings in the list." & vbLf & vbCr & "Files will be rebuilt using the specified template file", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            WriteTpfs()
        End If
    End Sub

    Private Sub Button_SelectTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_SelectTemplate.Click
        OpenFileDialog1.Filter = "TPF Template (*.template)|*.template"
        OpenFileDialog1.FileName = "user.template"
        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBox_Template.Text = OpenFileDialog1.FileName
        End If
    End Sub

    Private Sub Button_EditTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_EditTemplate.Click
        Try
            ' Notepad is not waited on here. The template is read only during a rebuild, so
            ' nothing needs to be refreshed afterwards.
            Shell("notepad """ & TextBox_Template.Text & """", AppWinStyle.NormalFocus)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_ChangePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ChangePath.Click
        FolderBrowserDialog1.SelectedPath = TextBox_Path.Text
        If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBox_Path.Text = FolderBrowserDialog1.SelectedPath
            RefreshTPFs()
        End If
    End Sub

    Private Sub Button_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Edit.Click
        Try
            ' With Wait set to True, this call blocks until Notepad closes, so the refresh that
            ' follows picks up the edited values. If no row is selected, SelectedRows(0) throws
            ' and the error is shown.
            Shell("notepad """ & DataGridView1.SelectedRows(0).Cells(0).Value & """", AppWinStyle.NormalFocus, True)
            RefreshTPFs()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub Button_Add_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Add.Click
        ' The fields are cleared first so that Add starts blank even after an earlier Change
        ' filled them.
        Dialog1.TextBox_IPAddress.Clear()
        Dialog1.TextBox_FileName.Clear()
        Dialog1.TextBox_ServerName.Clear()

        If Dialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim tempRow() As String = {Dialog1.TextBox_FileName.Text, Dialog1.TextBox_ServerName.Text, Dialog1.TextBox_IPAddress.Text}

            DataGridView1.Rows.Add(tempRow)

            Dialog1.TextBox_IPAddress.Clear()
            Dialog1.TextBox_FileName.Clear()
            Dialog1.TextBox_ServerName.Clear()
        End If
    End Sub


    Private Sub Button_Change_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Change.Click
        ' One dialog is shown per selected row, in turn. Cancel leaves that row unchanged and
        ' moves on to the next one.
        For Each row In DataGridView1.SelectedRows
            Dialog1.TextBox_FileName.Text = row.Cells(0).Value
            Dialog1.TextBox_ServerName.Text = row.Cells(1).Value
            Dialog1.TextBox_IPAddress.Text = row.Cells(2).Value

            If Dialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                row.Cells(0).Value = Dialog1.TextBox_FileName.Text
                row.Cells(1).Value = Dialog1.TextBox_ServerName.Text
                row.Cells(2).Value = Dialog1.TextBox_IPAddress.Text

                Button_Edit.Enabled = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' RefreshTPFs clears the grid, so Edit is disabled while changes are unsaved. Otherwise
    ''' editing a file and reloading would discard those changes.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        Me.Text = "TPF Manager - (UNSAVED)"

        Button_Edit.Enabled = False
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshTPFs()
    End Sub

    Private Sub Button_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Delete.Click
        If DataGridView1.SelectedRows.Count > 0 AndAlso DataGridView1.SelectedRows(0).Index >= 0 AndAlso DataGridView1.SelectedRows(DataGridView1.SelectedRows.Count - 1).Index <= DataGridView1.Rows.Count Then
            If MsgBox("Remove selected files from the list?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Try
                    ' Each removal raises RowsRemoved, which marks the list unsaved. The files
                    ' themselves are deleted only by a later rebuild.
                    For Each row In DataGridView1.SelectedRows
                        DataGridView1.Rows.RemoveAt(row.Index)
                    Next
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End If


    End Sub

    Private Sub DataGridView1_RowsAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles DataGridView1.RowsAdded
        Me.Text = "TPF Manager - (UNSAVED)"

        Button_Edit.Enabled = False
    End Sub

    Private Sub DataGridView1_RowsRemoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DataGridView1.RowsRemoved
        Me.Text = "TPF Manager - (UNSAVED)"

        Button_Edit.Enabled = False
    End Sub

    ''' <summary>
    ''' A chosen .tpf is copied whole to a .template file, replacing any file of that name, and the
    ''' copy becomes the current template.
    ''' </summary>
    Private Sub Button_TPFtoTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_TPFtoTemplate.Click
        OpenFileDialog1.Filter = "TPF (*.tpf)|*.tpf"
        OpenFileDialog1.FileName = ""

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            SaveFileDialog1.Filter = "TPF Files (*.template)|*.template"
            SaveFileDialog1.FileName = "user.template"

            If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                My.Computer.FileSystem.CopyFile(OpenFileDialog1.FileName, SaveFileDialog1.FileName, True)
                TextBox_Template.Text = SaveFileDialog1.FileName
            End If
        End If
    End Sub
End Class
