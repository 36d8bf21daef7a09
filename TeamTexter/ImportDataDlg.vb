Imports System.Text
Imports TTexter.DataBase

''' <summary>
''' Reads a file written by ExportDataDlg and adds each member whose name is not in the database
''' yet; reports how many were added and skipped. A file that is not such a file is refused.
''' </summary>
Public Class ImportDataDlg
    Inherits FileDlg

    ''' <summary>
    ''' Sets the caption and prompt that the FileDlg base shows. The reading and adding happen in
    ''' Run.
    ''' </summary>
    Public Sub New()
        Text = "Import Members"
        PromptLabel.Text = "Read members from:"
    End Sub

    ''' <summary>
    ''' An open dialog is returned, so the user picks an existing file to read rather than a place
    ''' to write.
    ''' </summary>
    Protected Overrides Function ChooseFile() As FileDialog
        Return New OpenFileDialog
    End Function

    ''' <summary>
    ''' The rows of comma-separated text; a quoted value may hold commas, line breaks and doubled
    ''' quotes.
    ''' </summary>
    Private Shared Function ReadRows(ByVal text As String) As List(Of List(Of String))
        Dim rows As New List(Of List(Of String))
        Dim row As New List(Of String)
        Dim value As New StringBuilder
        Dim quoted As Boolean = False
        Dim i As Integer = 0
        While i < text.Length
            Dim c As Char = text(i)
            If quoted Then
                ' Inside quotes, a doubled quote stands for one quote, and i skips the second one.
                ' For example, "a""b" reads as a"b.
                If c = """"c AndAlso i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                    value.Append(c)
                    i += 1
                ElseIf c = """"c Then
                    quoted = False
                Else
                    value.Append(c)
                End If
            ElseIf c = """"c Then
                ' A quote also opens quoting in the middle of a value. For example, ab"c,d" reads
                ' as the single value abc,d.
                quoted = True
            ElseIf c = ","c Then
                row.Add(value.ToString())
                value.Length = 0
            ElseIf c = vbLf Then
                row.Add(value.ToString().TrimEnd(ChrW(13)))
                value.Length = 0
                rows.Add(row)
                row = New List(Of String)
            Else
                value.Append(c)
            End If
            i += 1
        End While
        ' A last row with no final line break is still kept, while a file ending in a line break
        ' adds no empty row. Empty text gives no rows at all.
        If value.Length > 0 OrElse row.Count > 0 Then
            row.Add(value.ToString())
            rows.Add(row)
        End If
        Return rows
    End Function

    Protected Overrides Function Run(ByVal file As String) As Boolean
        Dim rows As List(Of List(Of String))
        Try
            ' A read failure gets its own message, separate from the format message below.
            rows = ReadRows(IO.File.ReadAllText(file))
        Catch ex As Exception
            MsgBox("The file could not be read: " & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        Dim members As New List(Of USER_INFO)
        Try
            ' The header must match Columns exactly and in order. With no rows, rows(0) throws and
            ' is caught below, so an empty file is refused like a wrong one.
            If Not rows(0).SequenceEqual(ExportDataDlg.Columns) Then Throw New FormatException()
            For Each row As List(Of String) In rows.Skip(1)
                Dim us As New USER_INFO
                ' A row shorter than Columns, or a value that does not convert to its field's
                ' type, refuses the whole file. Extra values in a longer row are ignored.
                For c As Integer = 0 To ExportDataDlg.Columns.Length - 1
                    Dim holder As Object = ExportDataDlg.Holder(us, ExportDataDlg.Columns(c))
                    Dim field As Reflection.FieldInfo = holder.GetType().GetField(ExportDataDlg.Columns(c))
                    field.SetValue(holder, Convert.ChangeType(row(c), field.FieldType))
                Next
                members.Add(us)
            Next
        Catch ex As Exception
            MsgBox(file & " is not a file of members.", MsgBoxStyle.Exclamation)
            Return False
        End Try

        Dim db As New AccessDBClass
        ' A non-zero result means the database could not be opened, and nothing is added.
        If db.SetDataBaseName(DatabasePath(g_Options)) <> 0 Then
            MsgBox(db.GetErrorMsg(), MsgBoxStyle.Critical)
            Return False
        End If
        Dim added As Integer = 0, skipped As Integer = 0
        For Each us As USER_INFO In members
            If db.GetUser(us.Name.FullName(False)) IsNot Nothing Then
                skipped += 1
            ElseIf db.AddUser(us) = 1 Then
                added += 1
            End If
        Next
        MsgBox(String.Format("{0} members added, {1} skipped (already in the database).", added, skipped), MsgBoxStyle.Information)
        Return True
    End Function
End Class
