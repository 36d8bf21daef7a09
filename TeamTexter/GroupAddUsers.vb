Public Class GroupAddUsers
    Private db As TTexter.DataBase.AccessDBClass
    Private gGroup As TTexter.DataBase.GROUP_INFO

    Private OldName As String

    Private Status As TTexter.DataBase.MOD_LEVEL = TTexter.DataBase.MOD_LEVEL.ADD_DATA

    Private UsersTbl As TTexter.DataBase.USER_INFO()

    Public Sub New(ByRef dbaseptr As TTexter.DataBase.AccessDBClass)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        db = dbaseptr
        'Add any initialization after the InitializeComponent() call

        gGroup = New TTexter.DataBase.GROUP_INFO
        gGroup.Name = ""
        gGroup.Description = ""
    End Sub

    Public Sub New(ByRef dbaseptr As TTexter.DataBase.AccessDBClass, ByRef name As String)
        Me.New(dbaseptr)

        Dim found As TTexter.DataBase.GROUP_INFO = db.GetGroup(name)

        ' If the group is missing, gGroup stays the new empty group and Status stays ADD_DATA.
        ' The Yes/No reply is ignored.
        If found Is Nothing Then
            MessageBox.Show("Group Not Found?", "", MessageBoxButtons.YesNo)
            Exit Sub
        End If
        gGroup = found

        Status = TTexter.DataBase.MOD_LEVEL.MOD_DATA


    End Sub

    Public Sub New(ByRef dbaseptr As TTexter.DataBase.AccessDBClass, ByRef name As TTexter.DataBase.GROUP_INFO)
        Me.New(dbaseptr)

        gGroup = name
        Status = TTexter.DataBase.MOD_LEVEL.MOD_DATA

    End Sub

    Public Sub New(ByRef dbaseptr As TTexter.DataBase.AccessDBClass, ByRef name As TTexter.DataBase.GROUP_INFO, ByRef state As TTexter.DataBase.MOD_LEVEL)
        Me.New(dbaseptr)

        gGroup = name
        Status = state

    End Sub

    ''' <summary>
    ''' The members not in the group on the left, its members on the right, each under the name
    ''' that GetUser finds again.
    ''' </summary>
    Private Sub FillUserList()
        UsersTbl = db.GetAllUsers()
        If UsersTbl Is Nothing Then Exit Sub
        For Each user As TTexter.DataBase.USER_INFO In UsersTbl
            Dim item As New ListViewItem(user.Name.FullName(g_Options.DisplayFirstLast))
            item.Tag = user
            If Status <> TTexter.DataBase.MOD_LEVEL.ADD_DATA AndAlso user.Groups(gGroup.Index) = 1 Then
                UsersList.Items.Add(item)
            Else
                GroupsList.Items.Add(item)
            End If
        Next
    End Sub

    Public Function GetGroup() As TTexter.DataBase.GROUP_INFO
        Return gGroup
    End Function

    Private Sub GroupAddUsers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FillUserList()
        ' The name is only shown when modifying. The description is always shown.
        If Status = TTexter.DataBase.MOD_LEVEL.MOD_DATA Then TextBox1.Text = gGroup.Name
        TextBox2.Text = gGroup.Description

    End Sub

    Private Sub AddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBtn.Click
        Dim SelItems As ListView.SelectedListViewItemCollection = GroupsList.SelectedItems
        Dim item As ListViewItem
        Dim newitem As ListViewItem
        For Each item In SelItems
            ' The copy keeps Text and Tag. Save looks users up by Text.
            newitem = New ListViewItem(item.Text)
            newitem.Tag = item.Tag
            UsersList.Items.Add(newitem)
            GroupsList.Items.Remove(item)
        Next

    End Sub

    Private Sub DelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelBtn.Click
        Dim SelItems As ListView.SelectedListViewItemCollection = UsersList.SelectedItems
        Dim item As ListViewItem
        Dim newitem As ListViewItem
        For Each item In SelItems
            newitem = New ListViewItem(item.Text)
            newitem.Tag = item.Tag
            GroupsList.Items.Add(newitem)
            UsersList.Items.Remove(item)
        Next
    End Sub

    ''' <summary>
    ''' Returns the lowest free slot for a new group, or 0 when there are no groups. Group indexes
    ''' must lie in 0..MAX_GROUP to fit their slots.
    ''' </summary>
    Public Function FindAvailableGroupIndex() As Integer
        Dim group As TTexter.DataBase.GROUP_INFO
        Dim groups As TTexter.DataBase.GROUP_INFO() = db.GetAllGroups
        Dim slots(TTexter.DataBase.MAX_GROUP) As TTexter.DataBase.GROUP_INFO
        Dim x As Integer
        Dim lastIndex As Integer = 0

        If groups Is Nothing Then
            Return 0
        End If

        If groups.Length > 0 Then
            For Each group In groups
                x = group.Index
                If slots(x) Is Nothing Then
                    slots(x) = New TTexter.DataBase.GROUP_INFO
                    slots(x).Name = group.Name
                    slots(x).Index = x
                    ' lastIndex holds the index of the last new group read in list order, not the
                    ' highest index.
                    lastIndex = x
                End If
            Next
        Else
            Return 0
        End If

        ' Indexes 0,1,3 give 2; indexes 0,1,2 give 3. If no gap is found up to lastIndex+1 (at
        ' most the last slot), -1 is returned.
        For x = 0 To Math.Min(lastIndex + 1, slots.Length - 1)
            If slots(x) Is Nothing Then
                Return x
            End If
        Next
        Return -1

    End Function

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' The name is stored before the checks, so a rejected name stays in gGroup and GetGroup
        ' returns it.
        gGroup.Name = TextBox1.Text

        If TextBox1.Text.Contains(" ") Then
            MessageBox.Show("Group name cannot contain any spaces", "", MessageBoxButtons.OK)
            TextBox1.Focus()
            Return
        End If
        If gGroup.Name.Contains(" ") Then
            MsgBox("Name cannot contain a Space")
            Exit Sub
        End If

        gGroup.Description = TextBox2.Text
        If Status <> TTexter.DataBase.MOD_LEVEL.MOD_DATA Then
            ' Only a new group (added or pasted) gets a slot. A modified group keeps its stored
            ' index.
            gGroup.Index = FindAvailableGroupIndex()
            db.AddGroup(gGroup)
        Else
            db.ModGroup(gGroup)
        End If

        'Update USER Table for new Group
        Dim item As ListViewItem
        ' This must run after AddGroup/ModGroup so gGroup.Index is set. Each user's Groups array
        ' is indexed by it, 1 for member and 0 for non-member.
        For Each item In UsersList.Items
            Dim member As TTexter.DataBase.USER_INFO = db.GetUser(item.Text)
            member.Groups(gGroup.Index) = 1
            db.ModUser(member)
        Next

        For Each item In GroupsList.Items
            Dim member As TTexter.DataBase.USER_INFO = db.GetUser(item.Text)
            member.Groups(gGroup.Index) = 0
            db.ModUser(member)
        Next

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
