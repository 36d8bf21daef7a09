' Shows the groups stored as child nodes of one tree node in a two-column list of name and
' description, and saves the list's view, column widths and sort settings under the control's
' name. Settings load when the window handle is created and are saved when it is destroyed.
' UpdateList rebuilds every row from the node, while AddGroupToList and DeleteGroupFromList change
' single rows. Double-clicking raises ModifyItem with the selected groups.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms
Imports TTexter

Public Class ListofGroupsView
    ''' <summary>
    ''' Each child node's Tag holds a GROUP_INFO, which UpdateList reads on every rebuild.
    ''' </summary>
    Private m_TreeNode As TreeNode
    Public Sub New(ByRef nde As TreeNode)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_TreeNode = nde
        ' m_TreeNode must be set before this call, because UpdateList walks its children.
        UpdateList()
    End Sub

    Public Event DeleteItem(ByRef name As DataBase.GROUP_INFO)
    Public Event ModifyItem(ByRef name As DataBase.GROUP_INFO)

    Private Sub InMessageView_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        Dim ops As CPanelOptions
        ' Nothing means no options were saved, so the else branch falls back to an ascending sort.
        ops = CPanelOptions.Load(Me.Name)
        If ops IsNot Nothing Then
            Me.ListView1.View = ops.View
            ' This assumes the list has at least two columns.
            Me.ListView1.Columns(0).Width = ops.col1w
            Me.ListView1.Columns(1).Width = ops.col2w

            Me.ListView1.Sorting = ops.colSortMode
            ' With None, Sorting is turned off and no sorter is assigned.
            Select Case ops.colSortMode
                Case Windows.Forms.SortOrder.Ascending
                    Dim c As New ListViewItemAscComparer
                    c.col = ops.colSort
                    Me.ListView1.ListViewItemSorter = c
                Case Windows.Forms.SortOrder.Descending
                    Dim c As New ListViewItemDesComparer
                    c.col = ops.colSort
                    Me.ListView1.ListViewItemSorter = c
            End Select
        Else
            Me.ListView1.Sorting = Windows.Forms.SortOrder.Ascending
            Me.ListView1.ListViewItemSorter = New ListViewItemAscComparer
        End If
    End Sub

    Private Sub InMessageView_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        Dim ops As New CPanelOptions
        ops.View = Me.ListView1.View
        ops.col1w = Me.ListView1.Columns(0).Width
        ops.col2w = Me.ListView1.Columns(1).Width
        If Me.ListView1.Sorting <> Windows.Forms.SortOrder.None Then
            If Me.ListView1.ListViewItemSorter IsNot Nothing Then
                Select Case Me.ListView1.Sorting
                    Case Windows.Forms.SortOrder.Ascending
                        Dim c As ListViewItemAscComparer
                        ' The save step relies on the load step pairing Ascending with
                        ' ListViewItemAscComparer, so this cast matches that sorter.
                        c = Me.ListView1.ListViewItemSorter
                        ops.colSort = c.col
                    Case Windows.Forms.SortOrder.Descending
                        Dim c As ListViewItemDesComparer
                        c = Me.ListView1.ListViewItemSorter
                        ops.colSort = c.col
                End Select
            End If
            ' When Sorting is None, colSortMode and colSort keep the defaults of a new
            ' CPanelOptions.
            ops.colSortMode = Me.ListView1.Sorting
        End If
        ops.Save(Me.Name)
    End Sub

    Public Sub UpdateList()
        ' Clearing first keeps repeated calls from adding duplicate rows.
        Me.ListView1.Items.Clear()
        Dim nd As TreeNode
        For Each nd In m_TreeNode.Nodes
            AddGroupToList(CType(nd.Tag, DataBase.GROUP_INFO))
        Next
    End Sub

    Public Sub DeleteGroupFromList(ByRef name As String)
        Dim lv As ListViewItem = Nothing
        ' FindItemWithText rejects start index 0 on an empty list, so the count is checked first.
        If Me.ListView1.Items.Count > 0 Then
            ' With prefix search off, only a row whose whole text matches is found, and only the
            ' first such row is removed.
            lv = Me.ListView1.FindItemWithText(name, False, 0, False)
        End If
        If lv IsNot Nothing Then
            Me.ListView1.Items.Remove(lv)
        End If
    End Sub

    Public Sub AddGroupToList(ByRef group As DataBase.GROUP_INFO)

        Dim item As New ListViewItem(group.Name)
        item.SubItems.Add(group.Description)
        item.ToolTipText = group.Description
        ' The group is kept in Tag so a double-click can hand it back through ModifyItem.
        item.Tag = group
        item.StateImageIndex = 0
        Me.ListView1.Items.Add(item)
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim item As ListViewItem

        For Each item In Me.ListView1.SelectedItems
            ' One event is raised for each selected row.
            RaiseEvent ModifyItem(CType(item.Tag, DataBase.GROUP_INFO))
        Next

    End Sub

End Class
