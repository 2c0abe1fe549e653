''' <summary>
''' Closes with an OK result only when the file name box holds text, or with a Cancel result from
''' the cancel button, so the caller can read DialogResult to learn which.
''' </summary>
Public Class Dialog1
    Public FileName As String
    Public ServerName As String
    Public IPAddress As String

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If TextBox_FileName.Text = "" Then
            MsgBox("File Name can not be left blank.")
            ' Returning before DialogResult is set keeps the dialog open so the name can be
            ' entered.
            Exit Sub
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


End Class
