' Menu, toolbar and context-menu handlers of the main form. Most of them call shared routines that
' act on whichever TreeView1 node is selected, telling members, groups, contacts and messages
' apart by the node's own text or its parent's text compared with the root names in g_Options.
' Database work goes through the DBObj field, and several routines exit early while it is Nothing.
' Modal dialogs collect the data; only after OK is the result pushed into the tree nodes and list
' views. Outgoing messages leave through SendMessageDlg's MsgToSend event, which reaches
' DispatchTh.Send_MSG, while database file changes update g_Options.DatabaseName before calling
' OpenDatabase.
Imports System.IO
Imports System.Drawing.Printing
Imports TTexter.DataBase
Imports TTexter.FirstInstall
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Database object shared by every handler in this file; the new and open database handlers
    ''' create it only when it is still Nothing.
    ''' </summary>
    Private DBObj As TTexter.DataBase.AccessDBClass

    'Interface To Add/Modify and Delete a Group Profile
    '==================================================

    Private Sub ViewMemberModView(ByRef Cmd As Integer, ByRef us As TTexter.DataBase.USER_INFO)
        ' Forwards unchanged, so member views use the same Cmd codes as group views: 0 modify, 1
        ' add, 2 delete, and 69, which does nothing here.
        ViewGroupModView(Cmd, us)
    End Sub

    ''' <summary>
    ''' Only Cmd 69 does anything; any other value returns without opening a dialog. The m_Type of
    ''' -10 is the same code SendMessageToItem uses when a single member node is selected.
    ''' </summary>
    Friend Sub SendToGroupView(ByRef Cmd As Integer, ByRef members As String)
        Select Case Cmd
            Case 69
                Dim dlg As New SendMessageDlg
                dlg.Text = "Send Message to Member " & members
                dlg.m_Type = -10
                dlg.TextBox1.Text = members
                ' The handler is attached before Show because the dialog is modeless and may raise
                ' MsgToSend at any time after it appears.
                AddHandler dlg.MsgToSend, AddressOf SendMessageDlgEventHandler
                dlg.Show()
        End Select
    End Sub

    ''' <summary>
    ''' Dispatches on Cmd. Case 0 edits the group named in ViewGroup. Case 1 adds a new member when
    ''' us is Nothing, otherwise opens a user or contact dialog for the named person depending on
    ''' uType. Case 2 confirms and then deletes us from the database.
    ''' </summary>
    Private Sub ViewGroupModView(ByRef Cmd As Integer, ByRef us As TTexter.DataBase.USER_INFO)

        Dim tempgp As TTexter.DataBase.GROUP_INFO

        Select Case Cmd
            Case 0   'Modify
                ' The group is found by the name shown in the ViewGroup panel, not by the tree
                ' selection; an unknown name returns Nothing and nothing happens.
                tempgp = DBObj.GetGroup(ViewGroup.GName.Text)
                If Not tempgp Is Nothing Then
                    ModGroupProfile(tempgp)
                    ' The panel is redrawn by name after editing, so it reflects what the dialog
                    ' saved.
                    ViewGroup.Display(tempgp.Name)
                End If

            Case 1   'Add

                ' A Nothing user means a brand new member: after OK it is added to the user tree
                ' and the member list, and the group panel is redrawn.
                If us Is Nothing Then
                    ' define custom dialog
                    Dim MyProfile As New UserPropDlg(DBObj)
                    If MyProfile.ShowDialog() = DialogResult.OK Then
                        'add the user to treeview
                        Dim newuser As TTexter.DataBase.USER_INFO = MyProfile.GetUser()
                        hTreeUser.Nodes.Add(MakeUserTreeNode(newuser))
                        Me.ViewListOfMembers.AddUserToList(newuser)
                        Me.ViewGroup.Display(Me.ViewGroup.GName.Text)
                    End If
                ElseIf us.uType = "1" Then
                    ' define custom dialog
                    Dim MyProfile As New UserPropDlg(DBObj, us.Name.FullName(False))
                    If MyProfile.ShowDialog() = DialogResult.OK Then
                        'add the user to treeviews
                        Dim newuser As TTexter.DataBase.USER_INFO = MyProfile.GetUser()
                    End If

                Else
                    ' define custom dialog
                    Dim MyProfile As New ContactPropertyDlg(DBObj, us.Name.FullName(False))
                    If MyProfile.ShowDialog() = DialogResult.OK Then
                        'add the user to treeview
                        Dim newuser As TTexter.DataBase.USER_INFO = MyProfile.GetUser()
                    End If
                End If

            Case 2
                ' us must not be Nothing here, because its name is read for the prompt. Only DBObj
                ' is changed in this branch; no tree node or list entry is touched.
                If MessageBox.Show("Delete User " & us.Name.FullName(True) & " ?", "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                    DBObj.DelUser(us)
                End If

            Case 69  'send message to member

        End Select


    End Sub


    Private Sub DelMemberProfile(ByRef user As TTexter.DataBase.USER_INFO)
        DBObj.DelUser(user)
    End Sub

    ''' <summary>
    ''' Opens the group editor for gp and, on OK, refreshes the selected tree node if that node is
    ''' this group. TreeView1.SelectedNode must not be Nothing.
    ''' </summary>
    Private Sub ModGroupProfile(ByRef gp As TTexter.DataBase.GROUP_INFO)
        Dim groupDlg As New GroupAddUsers(DBObj, gp)
        Dim bModView As Boolean = False
        ' The match is checked before the dialog opens, so the comparison uses the name the group
        ' had when editing began.
        If TreeView1.SelectedNode.Text = gp.Name Then
            bModView = True
        End If

        If groupDlg.ShowDialog() = DialogResult.OK Then
            If bModView = True Then
                ' gp.Name is read again after the dialog, so if the dialog renamed gp, the node
                ' shows the new name; the Tag is replaced by the group object the dialog returns.
                TreeView1.SelectedNode.Text = gp.Name
                TreeView1.SelectedNode.Tag = groupDlg.GetGroup()
            End If
        End If
    End Sub

    Private Sub DelGroupProfile(ByRef gp As TTexter.DataBase.GROUP_INFO)
        DBObj.DelGroup(gp)
    End Sub

    Private Sub AddToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToolStripMenuItem.Click
        AddItemFromMenu()
    End Sub

    Private Sub ModToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModToolStripMenuItem.Click
        ModifyItemFromMenu()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteItemFromMenu()
    End Sub

    ''' <summary>
    ''' The three toolbar buttons run the same routines as the Add, Modify and Delete menu items, so
    ''' both entry points behave identically.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        AddItemFromMenu()
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ModifyItemFromMenu()
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        DeleteItemFromMenu()
    End Sub

    Private Sub SendRecv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendRecvMenuItem.Click 'Send/Rec Mail
        MsgBox("Not Done", MsgBoxStyle.Information)
    End Sub

    Private Sub EmailSendCmd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmailSendCmdMenuItem.Click 'Send/Rec Mail
        MsgBox("Not Done", MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Acts on the selected node's text: "Messages" clears the inbound message view only if it has
    ''' been created, and "Status Log" clears the log view. Any other node text does nothing.
    ''' </summary>
    Private Sub ClearMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) 'clear messages
        Dim cNode As TreeNode = TreeView1.SelectedNode
        Select Case cNode.Text
            Case "Messages"
                If Not ViewInMessages Is Nothing Then
                    ViewInMessages.Clear()
                End If
            Case "Status Log"
                View_LogMessages.Clear()
        End Select
    End Sub

    Private Sub AddMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddMenuItem.Click
        AddItemFromMenu()
    End Sub

    Private Sub ModifyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ModifyItemFromMenu()
    End Sub

    Private Sub DeleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DeleteItemFromMenu()
    End Sub

    Private Sub RenameMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RenameItemFromMenu()
    End Sub

    ''' <summary>
    ''' The two root names do nothing. Every other selected node, whatever its parent, is treated as
    ''' a group name and opens GroupAddUsers for it. After OK the group panel is redrawn from the
    ''' node's Tag, which must hold a GROUP_INFO for the cast to work.
    ''' </summary>
    Private Sub MembersMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If DBObj Is Nothing Then Exit Sub
        Dim groupDlg As GroupAddUsers
        Select Case TreeView1.SelectedNode.Text
            Case g_Options.MemberName
                ' user was selected

            Case g_Options.GroupName
                'cant add user to this node
                ' or may add all group

            Case Else
                ' a group is selected
                'add users here
                groupDlg = New GroupAddUsers(DBObj, TreeView1.SelectedNode.Text)
                If groupDlg.ShowDialog() = DialogResult.OK Then
                    ViewGroup.Display(CType(TreeView1.SelectedNode.Tag, TTexter.DataBase.GROUP_INFO))
                End If
        End Select

    End Sub

    Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewToolStripMenuItem.Click
        Me.PrintItemFromMenu(1)
    End Sub

    Private Sub PrintToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        PrintItemFromMenu(0)
    End Sub

    Private Sub PrintMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.PrintItemFromMenu(0)
    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        PrintItemFromMenu(0)
    End Sub

    ''' <summary>
    ''' Builds an array of members from the selection and passes it with Ptype to PrintMembers; the
    ''' callers pass 0 to print and 1 to preview. The member root yields every user. The group root
    ''' yields nothing. A child of the member root is looked up by its text, and a child of the
    ''' group root is expanded to its users.
    ''' </summary>
    Private Sub PrintItemFromMenu(ByRef Ptype As Integer)
        Dim members() As TTexter.DataBase.USER_INFO
        Dim cList As ArrayList
        Dim cIndex As String

        Select Case TreeView1.SelectedNode.Text
            Case g_Options.MemberName
                members = DBObj.GetAllUsers
            Case g_Options.GroupName

            Case Else
                ' a group is selected
                'dont print a group for now just print all members
                If TreeView1.SelectedNode.Parent Is Nothing Then
                    Exit Sub
                End If
                Select Case TreeView1.SelectedNode.Parent.Text
                    Case g_Options.MemberName
                        members = DBObj.LookupUser(TreeView1.SelectedNode.Text)
                    Case g_Options.GroupName
                        ' GetAllUsersInGroup takes a list of group names, so the one selected name
                        ' is wrapped in a one-element array.
                        Dim grouplist(0) As String
                        Dim indx As Integer = 0
                        grouplist(0) = TreeView1.SelectedNode.Text
                        cList = DBObj.GetAllUsersInGroup(grouplist)
                        If cList.Count > 0 Then
                            ' Each pass grows the array by one and fills the new slot. On the
                            ' first pass members is Nothing, so ReDim members(0) gives length 1
                            ' and index 0 is filled. On the second pass indx becomes 1, ReDim
                            ' members(1) gives length 2, and index 1 is filled.
                            For Each cIndex In cList
                                indx = 0
                                If members Is Nothing Then
                                    ReDim Preserve members(0)
                                Else
                                    indx = members.Length
                                    ReDim Preserve members(indx)
                                End If
                                ' cIndex is a String, so each entry of cList is converted to a
                                ' string before it is resolved to a user.
                                members(indx) = DBObj.GetUserFromIndex(cIndex)
                            Next
                        End If
                End Select

        End Select

        'If a member or group was selected in tree view
        If Not members Is Nothing Then
            ' A non-Nothing but empty array is skipped with no message.
            If members.Length > 0 Then
                PrintMembers(Ptype, members)
            End If
        Else
            ' Reached when no array was built: the group root was selected, the group had no
            ' users, or the lookup returned Nothing.
            MsgBox("Please Select a Group or Members to Print")
        End If

    End Sub

    Private Sub SendMessageButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SendMessageButton.Click
        SendMessageToItem()
    End Sub

    Private Sub SendMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SendMessageToItem()
    End Sub

    ''' <summary>
    ''' Opens a modeless send dialog whose m_Type tells the recipients: -8 for all members, -9 for a
    ''' group, -10 for one member. The text box gets "&lt;ALL&gt;" for the member root and the node
    ''' text otherwise.
    ''' </summary>
    Private Sub SendMessageToItem()
        Dim dlg As New SendMessageDlg
        Select Case TreeView1.SelectedNode.Text
            Case g_Options.MemberName
                dlg.Text = "Send Message to all Member "
                dlg.TextBox1.Text = "<ALL>"
                dlg.m_Type = -8
            Case g_Options.GroupName
                dlg.Text = "Send Message to all members in Group "
                dlg.TextBox1.Text = TreeView1.SelectedNode.Text
                dlg.m_Type = -9
            Case Else
                ' a group is selected
                If TreeView1.SelectedNode.Parent Is Nothing Then
                    ' A top-level node that is not a root returns before the dialog is shown or
                    ' wired.
                    Exit Sub
                End If
                Select Case TreeView1.SelectedNode.Parent.Text
                    Case g_Options.MemberName
                        dlg.Text = "Send Message to Member " & TreeView1.SelectedNode.Text
                        dlg.m_Type = -10
                    Case g_Options.GroupName
                        dlg.Text = "Send Message to Group " & TreeView1.SelectedNode.Text
                        dlg.m_Type = -9
                End Select
                ' A child node under neither root still reaches this line with its text filled in
                ' but m_Type left at the dialog's default.
                dlg.TextBox1.Text = TreeView1.SelectedNode.Text
        End Select
        AddHandler dlg.MsgToSend, AddressOf SendMessageDlgEventHandler
        dlg.Show()
    End Sub

    ''' <summary>
    ''' Public so the dialogs' MsgToSend event can be bound to it; every message from any open send
    ''' dialog is handed to DispatchTh.
    ''' </summary>
    Public Sub SendMessageDlgEventHandler(ByRef msg As TTexter.DataBase.DATA_MSG)
        DispatchTh.Send_MSG(msg)
    End Sub


    ''' <summary>
    ''' Adds an item under the selected root: a contact under "Contacts", a member under the member
    ''' root, or a group under the group root. A new node is created only after the dialog returns
    ''' OK, and any other selection does nothing.
    ''' </summary>
    Private Sub AddItemFromMenu()
        If DBObj Is Nothing Then Exit Sub
        Select Case TreeView1.SelectedNode.Text
            Case "Contacts"
                Dim MyProfile As New ContactPropertyDlg(Me.DBObj)
                MyProfile.DisplayType = 2
                If MyProfile.ShowDialog() = DialogResult.OK Then
                    'add the user to treeview
                    Dim newuser As TTexter.DataBase.USER_INFO = MyProfile.GetUser()
                    ' hContactTree is created on demand so the Add call below never runs against
                    ' Nothing.
                    If hContactTree Is Nothing Then
                        hContactTree = New TreeNode
                    End If
                    hContactTree.Nodes.Add(MakeUserTreeNode(newuser))

                End If

            Case g_Options.MemberName
                Dim MyProfile As New UserPropDlg(Me.DBObj)
                If MyProfile.ShowDialog() = DialogResult.OK Then
                    'add the user to treeview
                    Dim newuser As TTexter.DataBase.USER_INFO = MyProfile.GetUser()
                    hTreeUser.Nodes.Add(MakeUserTreeNode(newuser))
                    ' The member list view is updated along with the tree, so both show the new
                    ' user without reloading the database.
                    Me.ViewListOfMembers.AddUserToList(newuser)
                End If

            Case g_Options.GroupName
                Dim AddUsers As New GroupAddUsers(Me.DBObj)
                Dim rt As DialogResult = AddUsers.ShowDialog
                If rt = DialogResult.OK Then
                    Dim BrandNew As TTexter.DataBase.GROUP_INFO = AddUsers.GetGroup
                    Dim tNode As New TreeNode(BrandNew.Name)
                    ' The group object is stored in Tag because MembersMenuItem_Click and other
                    ' code cast the node's Tag back to GROUP_INFO.
                    tNode.Tag = BrandNew
                    ' Image index 5 is the same one FillGroupTree uses, so added and loaded group
                    ' nodes look the same.
                    tNode.ImageIndex = 5
                    tNode.SelectedImageIndex = 5
                    hTreeGroup.Nodes.Add(tNode)
                    Me.ViewListOfGroups.AddGroupToList(BrandNew)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' A top-level "Messages" node deletes messages in the inbound view; other top-level nodes do
    ''' nothing. A child of the member or group root is deleted from the database after a Yes
    ''' confirmation and then removed from the tree. Every exception is swallowed without a message.
    ''' </summary>
    Private Sub DeleteItemFromMenu()
        If DBObj Is Nothing Then Exit Sub
        Try
            If TreeView1.SelectedNode.Parent Is Nothing Then
                Select Case TreeView1.SelectedNode.Text
                    Case "Messages"
                        If Not ViewInMessages Is Nothing Then
                            ViewInMessages.DeleteMessages()
                        End If
                        Exit Sub
                End Select
            Else
                Select Case TreeView1.SelectedNode.Parent.Text
                    Case g_Options.MemberName
                        If MessageBox.Show("Delete User " & TreeView1.SelectedNode.Text & " ?", "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            ' The user object comes from the node's Tag, set by MakeUserTreeNode
                            ' when the node was built.
                            Dim aUser As TTexter.DataBase.USER_INFO = CType(TreeView1.SelectedNode.Tag, TTexter.DataBase.USER_INFO)
                            DBObj.DelUser(aUser)
                            TreeView1.SelectedNode.Remove()
                        End If

                    Case g_Options.GroupName
                        If MessageBox.Show("Delete Group " & TreeView1.SelectedNode.Text & " ?", "", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            ' The name is captured before Remove, because after removal
                            ' SelectedNode points at another node or is Nothing.
                            Dim groupName As String = TreeView1.SelectedNode.Text
                            DBObj.DelGroup(TreeView1.SelectedNode.Text)
                            TreeView1.SelectedNode.Remove()
                            '   delete the group name from the view also
                            Me.ViewListOfGroups.DeleteGroupFromList(groupName)
                        End If
                End Select
            End If
        Catch ee As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Starts in-place label editing for the selected node: untagged nodes only when their selected
    ''' image index is 3 or 2, tagged nodes only under the member or group root.
    ''' </summary>
    Private Sub RenameItemFromMenu()
        If DBObj Is Nothing Then Exit Sub
        ' BeginEdit throws when the TreeView's LabelEdit is off, and a tagged node without a
        ' parent throws on Parent.Text; both reach the catch, which shows the message.
        Try
            If TreeView1.SelectedNode.Tag Is Nothing Then
                Select Case TreeView1.SelectedNode.SelectedImageIndex
                    Case 3 'i want to rename user contact groups
                        TreeView1.SelectedNode.BeginEdit()
                        Exit Sub
                    Case 2
                        TreeView1.SelectedNode.BeginEdit()
                        Exit Sub
                End Select
            Else
                Select Case TreeView1.SelectedNode.Parent.Text
                    Case g_Options.MemberName
                        TreeView1.SelectedNode.BeginEdit()

                    Case g_Options.GroupName
                        TreeView1.SelectedNode.BeginEdit()

                End Select
            End If
        Catch ee As Exception
            MsgBox(ee.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Appends one node per user from the database to the given node. Existing child nodes are
    ''' kept, and a Nothing result or a missing database leaves the node unchanged.
    ''' </summary>
    Private Sub FillUserTree(ByVal tree As TreeNode)
        Dim cUser As TTexter.DataBase.USER_INFO
        If DBObj Is Nothing Then Exit Sub
        Dim members() As TTexter.DataBase.USER_INFO = DBObj.GetAllUsers
        If members Is Nothing Then Exit Sub
        If members.Length > 0 Then
            For Each cUser In members
                tree.Nodes.Add(MakeUserTreeNode(cUser))
            Next
        End If

    End Sub

    ''' <summary>
    ''' Replaces the children of the given node with one node per group, each tagged with its
    ''' GROUP_INFO. Clear runs only after a non-Nothing result, so a failed lookup keeps the old
    ''' nodes.
    ''' </summary>
    Private Sub FillGroupTree(ByVal tree As TreeNode)
        Dim group As TTexter.DataBase.GROUP_INFO
        If DBObj Is Nothing Then Exit Sub

        Dim groups() As TTexter.DataBase.GROUP_INFO = DBObj.GetAllGroups
        If groups Is Nothing Then Exit Sub

        Dim tNode As TreeNode
        tree.Nodes.Clear()
        If groups.Length > 0 Then
            For Each group In groups
                tNode = New TreeNode
                tNode.Text = group.Name
                tNode.Tag = group
                tNode.ImageIndex = 5
                tNode.SelectedImageIndex = 5
                Try
                    Dim temp As String = group.Description
                Catch ee As Exception
                    ' no members in database for this node
                End Try
                tree.Nodes.Add(tNode)
            Next
        End If
    End Sub


    ''' <summary>
    ''' The check mark is set by hand together with the visibility, so the menu always shows whether
    ''' the toolbar is visible.
    ''' </summary>
    Private Sub ToolBarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolBarToolStripMenuItem.Click
        If ToolBarToolStripMenuItem.Checked Then
            ToolStrip1.Hide()
            ToolBarToolStripMenuItem.Checked = False
        Else
            ToolStrip1.Show()
            ToolBarToolStripMenuItem.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Same toggle as the toolbar item, applied to the status strip.
    ''' </summary>
    Private Sub StatusBarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StatusBarToolStripMenuItem.Click
        If StatusBarToolStripMenuItem.Checked Then
            StatusStrip1.Hide()
            StatusBarToolStripMenuItem.Checked = False
        Else
            StatusStrip1.Show()
            StatusBarToolStripMenuItem.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' The database name and the name-order flag are copied before the dialog because PropertiesDlg
    ''' receives g_Options and can change it in place. Afterwards the copies show what changed.
    ''' Settings are saved only on OK.
    ''' </summary>
    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Dim dbStr As String = g_Options.DatabaseName
        Dim dName As Boolean = g_Options.DisplayFirstLast

        Dim dlg As New TTexter.FirstInstall.PropertiesDlg(g_Options)

        If dlg.ShowDialog = DialogResult.OK Then
            'save only if user hit okay button
            g_Options.save(g_ConfigFileName)
            ' A new database file reopens and returns at once, so a name-order change in the same
            ' edit does not reopen twice.
            If Not dbStr = g_Options.DatabaseName Then
                OpenDatabase()
                Exit Sub
            End If
            ' open database again
            If Not dName = g_Options.DisplayFirstLast Then
                ' update treeview to first last instead of last first
                OpenDatabase()
            End If

        End If

    End Sub

    Private Sub ImportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportToolStripMenuItem.Click
        Dim myImport As ImportDataDlg = New ImportDataDlg
        ' The member tree is filled again from the database after an import.
        If myImport.ShowDialog() = DialogResult.OK Then OpenDatabase()
    End Sub

    Private Sub ExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click
        Dim myExport As ExportDataDlg = New ExportDataDlg
        myExport.ShowDialog()
    End Sub

    ''' <summary>
    ''' Creates a database by copying the template file from the application folder over the chosen
    ''' path (overwrite is on), then points g_Options at it. File.Copy is outside the Try, so a copy
    ''' failure is not reported in the status output.
    ''' </summary>
    Private Sub NewDatabaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewDatabaseToolStripMenuItem.Click
        Dim filedlg As New SaveFileDialog
        filedlg.Filter = "mdb files (*.mdb)|*.mdb|All files (*.*)|*.*"
        filedlg.FilterIndex = 1
        filedlg.InitialDirectory = My.Application.Info.DirectoryPath
        filedlg.RestoreDirectory = True
        filedlg.FileName = "TeamTexter.mdb"

        If filedlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            'copy empty database
            File.Copy(My.Application.Info.DirectoryPath & "\TeamTexterV.dll", filedlg.FileName, True)
            g_Options.DatabaseName = filedlg.FileName
            Try
                ' When DBObj is Nothing, a new AccessDBClass is constructed and OpenDatabase is
                ' not called here; otherwise OpenDatabase reloads from the new name.
                If DBObj Is Nothing Then
                    DBObj = New TTexter.DataBase.AccessDBClass
                Else
                    OpenDatabase()
                End If
                Me.writeStatusOutput(0, 0, "Database File " & g_Options.DatabaseName & " Created")
            Catch eee As Exception
                Me.writeStatusOutput(0, 0, "Database File" & eee.ToString)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick an existing database, starting from the current name. It then follows the
    ''' same create-or-reopen steps and status messages as the new-database handler.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Dim myfile As New OpenFileDialog
        myfile.FileName = g_Options.DatabaseName
        myfile.InitialDirectory = My.Application.Info.DirectoryPath
        myfile.Filter = "Database files (*.mdb)|*.mdb|All files (*.*)|*.*"
        myfile.FilterIndex = 1
        myfile.RestoreDirectory = True

        If myfile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            g_Options.DatabaseName = myfile.FileName
            Try
                If DBObj Is Nothing Then
                    DBObj = New TTexter.DataBase.AccessDBClass
                Else
                    OpenDatabase()
                End If
                Me.writeStatusOutput(0, 0, "Database File " & g_Options.DatabaseName & " Opened")
            Catch eee As Exception
                Me.writeStatusOutput(0, 0, "Database File" & eee.ToString)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The splash form is reused as the About box; its OK button is made visible so the modal
    ''' dialog can be closed.
    ''' </summary>
    Private Sub AboutBoxToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutBoxToolStripMenuItem.Click
        Dim mysplash As New SplashIt
        mysplash.OkBtn.Visible = True
        mysplash.ShowDialog()
    End Sub

    ''' <summary>
    ''' Panel2's first control is taken as the visible view and compared by reference with each
    ''' known view; the matching one gets tile mode. For example, if ViewGroup is showing, only its
    ''' ListView1 changes. Item(0) throws when Panel2 has no controls.
    ''' </summary>
    Private Sub TilesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TilesToolStripMenuItem.Click
        Dim c As Object = Me.Panel2.Controls.Item(0)
        If Not ViewListOfMembers Is Nothing Then
            If c Is ViewListOfMembers Then
                Dim aView As ListofMembersView = CType(c, ListofMembersView)
                aView.ListView1.View = View.Tile
            End If
        End If
        If Not ViewListOfGroups Is Nothing Then
            If c Is ViewListOfGroups Then
                Dim aView As ListofGroupsView = CType(c, ListofGroupsView)
                aView.ListView1.View = View.Tile
            End If
        End If
        If Not ViewGroup Is Nothing Then
            If c Is ViewGroup Then
                Dim aView As ViewGroupPanel = CType(c, ViewGroupPanel)
                aView.ListView1.View = View.Tile
            End If
        End If
        If Not ViewMember Is Nothing Then
            If c Is ViewMember Then
                Dim aView As ViewMemberPanel = CType(c, ViewMemberPanel)
                ' The member panel switches its L_Groups list rather than a ListView1.
                aView.L_Groups.View = View.Tile
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same lookup of the visible view as the tile handler, switching it to large icons.
    ''' </summary>
    Private Sub LargeIconsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LargeIconsToolStripMenuItem.Click
        Dim c As Object = Me.Panel2.Controls.Item(0)
        If Not ViewListOfMembers Is Nothing Then
            If c Is ViewListOfMembers Then
                Dim aView As ListofMembersView = CType(c, ListofMembersView)
                aView.ListView1.View = View.LargeIcon
            End If
        End If
        If Not ViewListOfGroups Is Nothing Then
            If c Is ViewListOfGroups Then
                Dim aView As ListofGroupsView = CType(c, ListofGroupsView)
                aView.ListView1.View = View.LargeIcon
            End If
        End If
        If Not ViewGroup Is Nothing Then
            If c Is ViewGroup Then
                Dim aView As ViewGroupPanel = CType(c, ViewGroupPanel)
                aView.ListView1.View = View.LargeIcon
            End If
        End If
        If Not ViewMember Is Nothing Then
            If c Is ViewMember Then
                Dim aView As ViewMemberPanel = CType(c, ViewMemberPanel)
                aView.L_Groups.View = View.LargeIcon
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup of the visible view as the tile handler, switching it to small icons.
    ''' </summary>
    Private Sub SmallIconsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmallIconsToolStripMenuItem.Click
        Dim c As Object = Me.Panel2.Controls.Item(0)
        If Not ViewListOfMembers Is Nothing Then
            If c Is ViewListOfMembers Then
                Dim aView As ListofMembersView = CType(c, ListofMembersView)
                aView.ListView1.View = View.SmallIcon
            End If
        End If
        If Not ViewListOfGroups Is Nothing Then
            If c Is ViewListOfGroups Then
                Dim aView As ListofGroupsView = CType(c, ListofGroupsView)
                aView.ListView1.View = View.SmallIcon
            End If
        End If
        If Not ViewGroup Is Nothing Then
            If c Is ViewGroup Then
                Dim aView As ViewGroupPanel = CType(c, ViewGroupPanel)
                aView.ListView1.View = View.SmallIcon
            End If
        End If
        If Not ViewMember Is Nothing Then
            If c Is ViewMember Then
                Dim aView As ViewMemberPanel = CType(c, ViewMemberPanel)
                aView.L_Groups.View = View.SmallIcon
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup of the visible view as the tile handler, switching it to list mode.
    ''' </summary>
    Private Sub ListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListToolStripMenuItem.Click
        Dim c As Object = Me.Panel2.Controls.Item(0)
        If Not ViewListOfMembers Is Nothing Then
            If c Is ViewListOfMembers Then
                Dim aView As ListofMembersView = CType(c, ListofMembersView)
                aView.ListView1.View = View.List
            End If
        End If
        If Not ViewListOfGroups Is Nothing Then
            If c Is ViewListOfGroups Then
                Dim aView As ListofGroupsView = CType(c, ListofGroupsView)
                aView.ListView1.View = View.List
            End If
        End If
        If Not ViewGroup Is Nothing Then
            If c Is ViewGroup Then
                Dim aView As ViewGroupPanel = CType(c, ViewGroupPanel)
                aView.ListView1.View = View.List
            End If
        End If
        If Not ViewMember Is Nothing Then
            If c Is ViewMember Then
                Dim aView As ViewMemberPanel = CType(c, ViewMemberPanel)
                aView.L_Groups.View = View.List
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same lookup of the visible view as the tile handler, switching it to details mode.
    ''' </summary>
    Private Sub DetailsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DetailsToolStripMenuItem.Click
        Dim c As Object = Me.Panel2.Controls.Item(0)
        If Not ViewListOfMembers Is Nothing Then
            If c Is ViewListOfMembers Then
                Dim aView As ListofMembersView = CType(c, ListofMembersView)
                aView.ListView1.View = View.Details
            End If
        End If
        If Not ViewListOfGroups Is Nothing Then
            If c Is ViewListOfGroups Then
                Dim aView As ListofGroupsView = CType(c, ListofGroupsView)
                aView.ListView1.View = View.Details
            End If
        End If
        If Not ViewGroup Is Nothing Then
            If c Is ViewGroup Then
                Dim aView As ViewGroupPanel = CType(c, ViewGroupPanel)
                aView.ListView1.View = View.Details
            End If
        End If
        If Not ViewMember Is Nothing Then
            If c Is ViewMember Then
                Dim aView As ViewMemberPanel = CType(c, ViewMemberPanel)
                aView.L_Groups.View = View.Details
            End If
        End If
    End Sub

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses on the toolbar and status-bar toggles above can
    ''' bind to these controls.
    ''' </summary>
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusBarToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip

End Class
