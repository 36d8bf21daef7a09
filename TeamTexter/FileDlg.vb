''' <summary>
''' A file job (backup, export, import): the file in PathBox, chosen with Browse; OK runs the job
''' and closes when it succeeds.
''' </summary>
Public Class FileDlg

    ''' <summary>
    ''' The dialog Browse shows.
    ''' </summary>
    Protected Overridable Function ChooseFile() As FileDialog
        Return New SaveFileDialog
    End Function

    ''' <summary>
    ''' Runs the job on the file; False keeps the dialog open.
    ''' </summary>
    Protected Overridable Function Run(ByVal file As String) As Boolean
        Return True
    End Function

    Private Sub BrowseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseButton.Click
        Dim dlg As FileDialog = ChooseFile()
        dlg.FileName = PathBox.Text
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then PathBox.Text = dlg.FileName
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If PathBox.Text.Trim = "" Then
            MsgBox("Choose a file first.", MsgBoxStyle.Exclamation)
        ElseIf Run(PathBox.Text.Trim) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
