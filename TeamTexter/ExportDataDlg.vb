Imports System.Reflection
Imports TTexter.DataBase

''' <summary>
''' Writes the club's members to a comma-separated file: a header row naming the member fields,
''' then one row for each member (photos, groups and contact links left out).
''' </summary>
Public Class ExportDataDlg
    Inherits FileDlg

    ''' <summary>
    ''' The columns: fields of the member's name, then fields of the member.
    ''' </summary>
    Friend Shared Columns() As String = {"FirstName", "MiddleName", "LastName", "Sufix", "uType", "NickName", "PlayerNumber", _
        "Address1", "Address2", "City", "State", "Zip", "PhoneNumber", "CellPhoneNumber", "CellProvider", "Text_Send", _
        "Email_Address", "Description", "Gender", "Birthday", "RegistrationID", "Contact3Name", "Contact3Phone", _
        "Field1", "Field2", "Field3", "Field4", "Field5"}

    Public Sub New()
        Text = "Export Members"
        PromptLabel.Text = "Write the members to:"
    End Sub

    ''' <summary>
    ''' The member, or its name, that holds the column's field.
    ''' </summary>
    Friend Shared Function Holder(ByVal us As USER_INFO, ByVal column As String) As Object
        If GetType(USER_NAME_INFO).GetField(column) IsNot Nothing Then Return us.Name
        Return us
    End Function

    Protected Overrides Function Run(ByVal file As String) As Boolean
        Dim db As New AccessDBClass
        If db.SetDataBaseName(DatabasePath(g_Options)) <> 0 Then
            MsgBox(db.GetErrorMsg(), MsgBoxStyle.Critical)
            Return False
        End If
        Dim members() As USER_INFO = db.GetAllUsers()
        If members Is Nothing Then members = New USER_INFO() {}
        Try
            Using w As New IO.StreamWriter(file)
                w.WriteLine(String.Join(",", Columns))
                For Each us As USER_INFO In members
                    Dim values As New List(Of String)
                    For Each column As String In Columns
                        Dim owner As Object = Holder(us, column)
                        values.Add("""" & CStr(owner.GetType().GetField(column).GetValue(owner)).Replace("""", """""") & """")
                    Next
                    w.WriteLine(String.Join(",", values))
                Next
            End Using
        Catch ex As Exception
            MsgBox("The export failed: " & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
        MsgBox(members.Length & " members written to " & file, MsgBoxStyle.Information)
        Return True
    End Function
End Class
