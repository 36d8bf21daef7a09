' Shows the members held under one tree node as rows in a list view and turns user actions on
' those rows into events for the owning code. The constructor stores the node and fills the list
' through UpdateList, which builds fresh image lists and adds one row per child node through
' AddUserToList. View, column widths and sort state are restored from CPanelOptions when the
' handle is created and saved under the same control name when it is destroyed. Menu clicks and
' double-clicks raise ItemModify or SendMessage rather than changing members here.
Imports System.Windows.Forms
Imports TTexter.DataBase

Partial Public Class ListofMembersView

    Private LargeImageList As ImageList
    Private SmallImageList As ImageList

    ''' <summary>
    ''' Parent node whose child nodes each carry a USER_INFO in Tag; UpdateList reads them on every
    ''' refresh.
    ''' </summary>
    Private m_TreeNode As TreeNode
    Private m_DisplayMode As Boolean = False
    Public Sub New(ByRef nde As TreeNode)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_TreeNode = nde
        Call UpdateList()
    End Sub

    Private Sub ListofMembersView_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        ' Settings are keyed by the control's Name, the same key HandleDestroyed saves under.
        Dim tmp As CPanelOptions = CPanelOptions.Load(Me.Name)
        If (tmp IsNot Nothing) Then
            ListView1.View = tmp.View
            ListView1.Columns(0).Width = tmp.col1w
            ListView1.Columns(1).Width = tmp.col2w
            ListView1.Sorting = tmp.colSortMode
            ' With a saved mode of None neither branch runs, so no sorter is attached and rows
            ' keep insertion order.
            Select Case tmp.colSortMode
                Case SortOrder.Ascending
                    Dim asccomp As New ListViewItemAscComparer
                    asccomp.col = tmp.colSort
                    ListView1.ListViewItemSorter = asccomp
                Case SortOrder.Descending
                    Dim decomp As New ListViewItemDesComparer
                    decomp.col = tmp.colSort
                    ListView1.ListViewItemSorter = decomp
            End Select
        Else
            'Defaults
            ListView1.Sorting = SortOrder.Ascending
            ' Without saved settings the list starts ascending; ColumnClick later replaces this
            ' comparer with one tied to the clicked column.
            ListView1.ListViewItemSorter = New ListViewItemAscComparer
        End If
    End Sub

    Private Sub ListofMembersView_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        Dim tmp As New CPanelOptions
        tmp.View = ListView1.View
        tmp.col1w = ListView1.Columns(0).Width
        tmp.col2w = ListView1.Columns(1).Width

        ' Column and mode are stored only while sorting is active; the casts rely on the sorter
        ' type matching Sorting, which HandleCreated and ColumnClick both arrange.
        If ListView1.Sorting <> SortOrder.None Then
            If ListView1.ListViewItemSorter IsNot Nothing Then
                Select Case ListView1.Sorting
                    Case SortOrder.Ascending
                        Dim asc As ListViewItemAscComparer = CType(ListView1.ListViewItemSorter, ListViewItemAscComparer)
                        tmp.colSort = asc.col
                    Case SortOrder.Descending
                        Dim desc As ListViewItemDesComparer = CType(ListView1.ListViewItemSorter, ListViewItemDesComparer)
                        tmp.colSort = desc.col
                End Select
            End If
            tmp.colSortMode = ListView1.Sorting
        End If
        tmp.save(Me.Name)
    End Sub

    Public Sub UpdateList()
        'Clear the list and add all items

        LargeImageList = New ImageList()
        ' Image lists are recreated on each call, so index 0, which every row uses, is the
        ' no-photo picture whenever it loads.
        LargeImageList.ImageSize = New Size(72, 72)
        SmallImageList = New ImageList()
        SmallImageList.ImageSize = New Size(32, 32)

        ListView1.Items.Clear()
        Dim ex As Exception
        ' A missing or unreadable image only leaves the image lists empty; rows are still added
        ' below.
        Try
            'Add a No Photo Image to the List of Images
            LargeImageList.Images.Add(Image.FromFile(My.Application.Info.DirectoryPath & "\images\" & "nophoto.gif"))
            SmallImageList.Images.Add(Image.FromFile(My.Application.Info.DirectoryPath & "\images\" & "nophoto.gif"))
        Catch ex
        End Try
        Dim n As TreeNode
        Try

            ListView1.LargeImageList = Me.LargeImageList
            ListView1.SmallImageList = Me.SmallImageList

            ' An exception on any node, such as a Tag that is not a USER_INFO, ends the loop and
            ' keeps the rows added before it.
            For Each n In m_TreeNode.Nodes
                Call AddUserToList(CType(n.Tag, USER_INFO))
            Next
        Catch ex
            'Exception adding User
        End Try
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim n As ListViewItem
        ' Each selected row raises its own event, so a double-click with several rows selected
        ' asks for several edits with code 1.
        For Each n In ListView1.SelectedItems
            'Other user was selected. Open The User Profile Modify Dialog
            RaiseEvent ItemModify(1, CType(n.Tag, USER_INFO))
        Next
    End Sub

    Public Event ItemModify(ByRef Cmd As Integer, ByRef name As USER_INFO)
    Public Event SendMessage(ByRef Cmd As Integer, ByRef name As String)

    ''' <summary>
    ''' Last clicked column; -1 means none yet, so the first click on any column keeps the current
    ''' direction.
    ''' </summary>
    Private col As Integer = -1

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Try
            ' Clicking the same column again flips direction: from the default, a click on column
            ' 0 sorts ascending, a second click on 0 sorts descending, and a following click on
            ' column 1 stays descending but on column 1.
            If e.Column = col Then
                If ListView1.Sorting = SortOrder.Ascending Then
                    ListView1.Sorting = SortOrder.Descending
                Else
                    ListView1.Sorting = SortOrder.Ascending
                End If
            End If
            col = e.Column


            ' Assigning a new sorter re-sorts the rows; its type must match Sorting because
            ' HandleDestroyed casts it by that value.
            Select Case ListView1.Sorting
                Case SortOrder.Ascending
                    ListView1.ListViewItemSorter = New ListViewItemAscComparer(e.Column)
                Case SortOrder.Descending
                    ListView1.ListViewItemSorter = New ListViewItemDesComparer(e.Column)
            End Select
        Catch ex As Exception
            Dim errstr As String = ex.Message
        End Try
    End Sub

    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        ' Nothing with code 1 lets the handler tell an add apart from an edit of an existing
        ' member.
        RaiseEvent ItemModify(1, Nothing)
    End Sub

    Private Sub ModifyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyToolStripMenuItem.Click
        ' Editing is limited to one member, so this loop runs exactly once.
        If ListView1.SelectedItems.Count = 1 Then
            Dim n As ListViewItem
            For Each n In ListView1.SelectedItems
                'Lets modify this member
                RaiseEvent ItemModify(1, CType(n.Tag, USER_INFO))
            Next
        Else
            MsgBox("Must only select one Member to Modify at a time")
        End If
    End Sub

    ''' <summary>
    ''' One row for the member: its name, its description, Tag the member.
    ''' </summary>
    Public Sub AddUserToList(ByVal us As USER_INFO)
        Dim item As New ListViewItem(us.Name.FullName(g_Options.DisplayFirstLast), 0)
        item.SubItems.Add(us.Description)
        item.Tag = us
        ListView1.Items.Add(item)
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim n As ListViewItem
        ' Delete applies to every selected row, raising one event with code 2 for each.
        For Each n In ListView1.SelectedItems
            'Lets delete this member
            RaiseEvent ItemModify(2, CType(n.Tag, USER_INFO))
        Next
    End Sub

    Private Sub SendToMemberToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendToMemberToolStripMenuItem.Click
        Dim n As ListViewItem
        Dim users As String = ""
        ' Joins the visible names with semicolons, e.g. rows shown as X and Y give "X;Y"; nothing
        ' is raised when no row is selected.
        For Each n In ListView1.SelectedItems
            If users <> "" Then users += ";"
            users += n.Text
        Next
        If users <> "" Then
            RaiseEvent SendMessage(69, users)
        End If
    End Sub

End Class
