Imports TTexter.DataBase

''' <summary>
''' The selected group in Panel2: its name and the members in it. ItemModify's Cmd is 0 to modify
''' the group, 1 to add (us Nothing) or modify a member, 2 to delete a member; SendMessage's Cmd 69
''' sends to the selected members, their names joined with ";".
''' </summary>
Public Class ViewGroupPanel
    Private DBObj As AccessDBClass

    Public Event ItemModify(ByRef Cmd As Integer, ByRef us As USER_INFO)
    Public Event SendMessage(ByRef Cmd As Integer, ByRef members As String)

    Public Sub New(ByRef dbaseptr As AccessDBClass)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DBObj = dbaseptr
    End Sub

    Public Sub Display(ByVal name As String)
        Dim group As GROUP_INFO = DBObj.GetGroup(name)
        If group IsNot Nothing Then Display(group)
    End Sub

    Public Sub Display(ByVal group As GROUP_INFO)
        GName.Text = group.Name
        ListView1.Items.Clear()
        For Each index As String In DBObj.GetAllUsersInGroup(New String() {group.Name})
            Dim us As USER_INFO = DBObj.GetUserFromIndex(index)
            If us IsNot Nothing Then
                Dim item As New ListViewItem(us.Name.FullName(g_Options.DisplayFirstLast))
                item.SubItems.Add(us.Description)
                item.Tag = us
                ListView1.Items.Add(item)
            End If
        Next
    End Sub

    Private Function Selected() As USER_INFO
        If ListView1.SelectedItems.Count = 0 Then Return Nothing
        Return CType(ListView1.SelectedItems(0).Tag, USER_INFO)
    End Function

    Private Sub ModifyGroupMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyGroupMenuItem.Click
        RaiseEvent ItemModify(0, Nothing)
    End Sub

    Private Sub AddMemberMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMemberMenuItem.Click
        RaiseEvent ItemModify(1, Nothing)
    End Sub

    Private Sub ModifyMemberMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyMemberMenuItem.Click, ListView1.DoubleClick
        If Selected() IsNot Nothing Then RaiseEvent ItemModify(1, Selected())
    End Sub

    Private Sub DeleteMemberMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteMemberMenuItem.Click
        If Selected() IsNot Nothing Then
            RaiseEvent ItemModify(2, Selected())
            Display(GName.Text)
        End If
    End Sub

    Private Sub SendMessageMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendMessageMenuItem.Click
        Dim members As String = ""
        For Each item As ListViewItem In ListView1.SelectedItems
            If members <> "" Then members &= ";"
            members &= item.Text
        Next
        If members <> "" Then RaiseEvent SendMessage(69, members)
    End Sub
End Class
