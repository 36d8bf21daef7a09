Imports TTexter.DataBase

''' <summary>
''' A person who is not a member (an emergency contact): the member dialog, storing a new person
''' with uType DisplayType.
''' </summary>
Public Class ContactPropertyDlg
    Inherits UserPropDlg

    Public DisplayType As Integer = 2

    Public Sub New(ByRef dbaseptr As AccessDBClass)
        MyBase.New(dbaseptr)
        Me.Text = "Contact Properties"
    End Sub

    Public Sub New(ByRef dbaseptr As AccessDBClass, ByVal name As String)
        MyBase.New(dbaseptr, name)
        Me.Text = "Contact Properties"
    End Sub

    Public Sub New(ByRef dbaseptr As AccessDBClass, ByVal user As USER_INFO, ByVal level As MOD_LEVEL)
        MyBase.New(dbaseptr, user, level)
        Me.Text = "Contact Properties"
    End Sub

    Protected Overrides Function NewUserType() As String
        Return CStr(DisplayType)
    End Function
End Class
