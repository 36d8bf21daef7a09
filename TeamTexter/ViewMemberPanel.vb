''' <summary>
''' Shows a member's contact details, photo and group memberships, read through the database object
''' given to the constructor. Display by name looks the member up and passes the record to Display
''' by record, which fills the labels and lists the member's groups through DispGroupList. The group
''' list's view, column widths and sort state are restored from CPanelOptions under the control's
''' Name when the handle is created, and saved when it is destroyed. Column clicks change the sorter
''' between those two points.
''' </summary>
Public Class ViewMemberPanel
    Inherits System.Windows.Forms.UserControl
    Private DBObj As TTexter.DataBase.AccessDBClass
    Sub New(ByRef dbaseptr As TTexter.DataBase.AccessDBClass)
        InitializeComponent()
        DBObj = dbaseptr
        AddHandler L_Email.LinkClicked, AddressOf L_Email_LinkClicked
    End Sub
    ''' <summary>
    ''' Owning form, assigned from outside; the email link handler calls through it.
    ''' </summary>
    Public m_pForm As Form1
    Event ChangeUser(ByRef name As String)
    Event GroupMenu(ByRef Cmd As Integer, ByRef name As TTexter.DataBase.GROUP_INFO)
    Public Property LView() As Object
        Get
            LView = L_Groups.View
        End Get
        Set(ByVal Value As Object)
            L_Groups.View = Value
        End Set
    End Property
    Private Sub MemberView_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        ' Reads options saved by HandleDestroyed for a control of the same Name; when none are
        ' saved, the list falls back to an ascending sorter.
        Dim p As CPanelOptions = CPanelOptions.Load(Me.Name)
        If p IsNot Nothing Then
            L_Groups.View = p.View
            L_Groups.Columns(0).Width = p.col1w
            L_Groups.Columns(1).Width = p.col2w
            L_Groups.Sorting = p.colSortMode
            ' The comparer class must match the sort mode, because HandleDestroyed casts the
            ' sorter by mode to read its column back.
            Select Case p.colSortMode
                Case SortOrder.Ascending
                    Dim tmp As New ListViewItemAscComparer
                    tmp.col = p.colSort
                    L_Groups.ListViewItemSorter = tmp
                Case SortOrder.Descending
                    Dim tmp As New ListViewItemDesComparer
                    tmp.col = p.colSort
                    L_Groups.ListViewItemSorter = tmp
            End Select
        Else
            L_Groups.Sorting = SortOrder.Ascending
            L_Groups.ListViewItemSorter = New ListViewItemAscComparer
        End If

    End Sub
    Private Sub MemberView_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        Dim p As New CPanelOptions
        p.View = L_Groups.View
        p.col1w = L_Groups.Columns(0).Width
        p.col2w = L_Groups.Columns(1).Width
        ' Sort column and mode are stored only when sorting is on; with None they are left unset
        ' in the saved options.
        If L_Groups.Sorting <> SortOrder.None Then
            If L_Groups.ListViewItemSorter IsNot Nothing Then
                Select Case L_Groups.Sorting
                    Case SortOrder.Ascending
                        Dim tmp As ListViewItemAscComparer = L_Groups.ListViewItemSorter
                        p.colSort = tmp.col
                    Case SortOrder.Descending
                        Dim tmp As ListViewItemDesComparer = L_Groups.ListViewItemSorter
                        p.colSort = tmp.col
                End Select
            End If
            p.colSortMode = L_Groups.Sorting
        End If
        p.save(Me.Name)
    End Sub
    Public InLinkLabel As Boolean = False
    ''' <summary>
    ''' A name with no matching record leaves the panel unchanged; the flag is cleared in Finally
    ''' even on error, and while it is set, nested calls return at once.
    ''' </summary>
    Public Sub Display(ByRef name As String)
        If InLinkLabel Then Exit Sub 'UMM there would be weird stuff if this executed more than once at a time..
        InLinkLabel = True
        Try
            Dim user As TTexter.DataBase.USER_INFO = DBObj.GetUser(name)
            If user IsNot Nothing Then Me.Display(user)
        Finally
            InLinkLabel = False
        End Try
    End Sub
    Public Sub Display(ByVal user As TTexter.DataBase.USER_INFO)
        L_Name.Text = user.Name.FullName(True)
        L_Address.Text = user.Address1
        L_Address2.Text = user.Address2
        L_City.Text = user.City
        L_State.Text = user.State
        L_Zip.Text = user.Zip
        L_Phone.Text = user.PhoneNumber
        L_Cell.Text = user.CellPhoneNumber
        L_Email.Text = user.Email_Address
        L_Description.Text = user.Description
        PictureBox1.Image = user.PhotoImage
        DispGroupList(user.Groups)
    End Sub

    ''' <summary>
    ''' Starts a message to the member shown.
    ''' </summary>
    Private Sub L_Email_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        m_pForm.SendToGroupView(69, L_Name.Text)
    End Sub

    ''' <summary>
    ''' M_Groups is indexed by each group's Index, and a value of 1 marks membership: with
    ''' M_Groups(3) = 1, the group whose Index is 3 is listed with its name and description.
    ''' </summary>
    Public Sub DispGroupList(ByRef M_Groups() As Byte)
        L_Groups.Items.Clear()
        Dim gInfo As TTexter.DataBase.GROUP_INFO
        Dim groups As TTexter.DataBase.GROUP_INFO()
        groups = DBObj.GetAllGroups()

        ' Any exception in the loop, such as an Index beyond the end of M_Groups, is swallowed,
        ' leaving the rows added before it.
        Try
            If Not (groups Is Nothing) AndAlso groups.Length > 0 Then

                For Each gInfo In groups
                    Dim gid As Integer = gInfo.Index
                    If M_Groups(gid) = 1 Then
                        Dim item As New ListViewItem(gInfo.Name)
                        item.Tag = gInfo
                        item.StateImageIndex = 0
                        item.SubItems.Add(gInfo.Description)
                        L_Groups.Items.Add(item)
                    End If
                Next

            End If
        Catch ex As Exception
        End Try
    End Sub
    

    ''' <summary>
    ''' Last clicked column; it starts at -1 so the first click never matches.
    ''' </summary>
    Private col As Integer = -1
    ''' <summary>
    ''' Clicking the same column again flips the direction, while a new column keeps the current
    ''' one: clicking column 1 twice from Ascending gives an ascending sorter on column 1, then a
    ''' descending one.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles L_Groups.ColumnClick
        If e.Column = col Then
            If L_Groups.Sorting = Windows.Forms.SortOrder.Ascending Then
                L_Groups.Sorting = Windows.Forms.SortOrder.Descending
            Else
                L_Groups.Sorting = Windows.Forms.SortOrder.Ascending
            End If
        End If
        col = e.Column
        Select Case L_Groups.Sorting
            Case SortOrder.Ascending
                L_Groups.ListViewItemSorter = New ListViewItemAscComparer(e.Column)
            Case SortOrder.Descending
                L_Groups.ListViewItemSorter = New ListViewItemDesComparer(e.Column)
        End Select
    End Sub
    Private Sub ModifyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModifyToolStripMenuItem.Click
        Dim user As ListViewItem
        Dim gInfo As TTexter.DataBase.GROUP_INFO
        ' Each row's Tag holds the GROUP_INFO set in DispGroupList, so listeners get one
        ' SCREEN_MODIFY request per selected group.
        For Each user In L_Groups.SelectedItems
            gInfo = user.Tag
            RaiseEvent GroupMenu(TTexter.DataBase.MOD_LEVEL.SCREEN_MODIFY, gInfo)
        Next
    End Sub
End Class
