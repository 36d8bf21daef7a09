Imports System.Reflection
Imports TTexter.DataBase

''' <summary>
''' A column of labelled boxes, one for each setting named in the fields ("FieldName|Caption"): a
''' check box for a Yes/No setting or a -1/0 flag, a text box for the others. Each box is named
''' after its setting.
''' </summary>
Public Class SettingsPanel
    Private Boxes As New Dictionary(Of String, Control)
    Private Shared Flags() As String = {"SMTPAcceptInvalidCerticicate"}

    Public Sub New(ByVal ParamArray fields() As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim y As Integer = 10
        For Each f As String In fields
            Dim parts() As String = f.Split("|"c)
            Dim box As Control
            If Field(parts(0)).FieldType Is GetType(Boolean) OrElse Array.IndexOf(Flags, parts(0)) >= 0 Then
                box = New CheckBox With {.Text = parts(1), .AutoSize = True, .Location = New Point(10, y)}
            Else
                Controls.Add(New Label With {.Text = parts(1), .AutoSize = True, .Location = New Point(10, y + 3)})
                box = New TextBox With {.Location = New Point(170, y), .Width = 230, _
                                        .UseSystemPasswordChar = parts(0).Contains("Pass")}
            End If
            box.Name = parts(0)
            box.Tag = parts(1)
            Controls.Add(box)
            Boxes.Add(parts(0), box)
            y += 26
        Next
        ' The text boxes stand clear of the longest label and end where they did.
        Dim x As Integer = Math.Max(170, Controls.OfType(Of Label)().Select(Function(l) l.Right + 10).DefaultIfEmpty(0).Max())
        For Each box As TextBox In Boxes.Values.OfType(Of TextBox)()
            box.Bounds = New Rectangle(x, box.Top, 400 - x, box.Height)
        Next
    End Sub

    Private Shared Function Field(ByVal name As String) As FieldInfo
        Return GetType(MySettings).GetField(name)
    End Function

    Public Sub ShowSettings(ByVal s As MySettings)
        For Each kv As KeyValuePair(Of String, Control) In Boxes
            Dim value As Object = Field(kv.Key).GetValue(s)
            If TypeOf kv.Value Is CheckBox Then
                CType(kv.Value, CheckBox).Checked = CBool(value)
            Else
                kv.Value.Text = CStr(value)
            End If
        Next
    End Sub

    ''' <summary>
    ''' False, with a message, when a number box (BackupDays too, which is kept as text) does not
    ''' hold a number.
    ''' </summary>
    Public Function IsValid() As Boolean
        For Each kv As KeyValuePair(Of String, Control) In Boxes
            If (Field(kv.Key).FieldType Is GetType(Integer) OrElse kv.Key = "BackupDays") AndAlso TypeOf kv.Value Is TextBox AndAlso Not IsNumeric(kv.Value.Text) Then
                MsgBox(kv.Value.Tag & " must be a number.", MsgBoxStyle.Exclamation)
                kv.Value.Focus()
                Return False
            End If
        Next
        Return True
    End Function

    Public Sub StoreSettings(ByVal s As MySettings)
        For Each kv As KeyValuePair(Of String, Control) In Boxes
            Dim info As FieldInfo = Field(kv.Key)
            If TypeOf kv.Value Is CheckBox Then
                info.SetValue(s, Convert.ChangeType(CInt(CType(kv.Value, CheckBox).Checked), info.FieldType))
            Else
                info.SetValue(s, Convert.ChangeType(kv.Value.Text.Trim, info.FieldType))
            End If
        Next
    End Sub
End Class
