Imports TTexter.DataBase

''' <summary>
''' Copies the open database to a backup file; a backup sets BackupDate, which stops the backup
''' reminder until the next backup is due.
''' </summary>
Public Class BackupDlg
    Inherits FileDlg

    Private m_Settings As MySettings

    Public Sub New(ByVal settings As MySettings)
        m_Settings = settings
        Text = "Backup Database"
        PromptLabel.Text = "Back up the database to:"
        PathBox.Text = IO.Path.ChangeExtension(DatabasePath(settings), Now.ToString("yyyyMMdd") & ".bak")
    End Sub

    Protected Overrides Function Run(ByVal file As String) As Boolean
        Try
            IO.File.Copy(DatabasePath(m_Settings), file, True)
        Catch ex As Exception
            MsgBox("The backup failed: " & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        m_Settings.BackupDate = Now
        MsgBox("Database backed up to " & file, MsgBoxStyle.Information)
        Return True
    End Function
End Class
