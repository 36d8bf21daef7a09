Imports System.Data.OleDb
Imports System.Threading

Imports System.Drawing.Printing
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.Net.Mime
Imports System.Net.Sockets
Imports System.Net.Security


Imports TTexter.DataBase
Imports System.Drawing.Drawing2D

Imports System.Windows.Forms.PrintPreviewDialog
Imports System.Drawing.Printing.PrintDocument


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents SysIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents SysIconContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StartupTimer As System.Windows.Forms.Timer
    Friend WithEvents PageSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents MenuAdd As System.Windows.Forms.ToolStripItem
    Private WithEvents MenuMod As System.Windows.Forms.ToolStripItem
    Private WithEvents MenuDel As System.Windows.Forms.ToolStripItem
    Private WithEvents MenuStat As System.Windows.Forms.ToolStripItem

    Private WithEvents MenuSend As System.Windows.Forms.ToolStripItem
    Private WithEvents MenuCopyPaste As System.Windows.Forms.ToolStripItem
    Private WithEvents PrintMenu As System.Windows.Forms.ToolStripItem

    Private WithEvents DispatchTh As DispatchThread 'the message dispatcher thread
    Public WithEvents ViewListOfMembers As ListofMembersView
    Private WithEvents ViewListOfGroups As ListofGroupsView
    Private WithEvents ViewInMessages As InMessageView
    Private WithEvents View_LogMessages As StatusMessagesView
    Private WithEvents ViewGroup As ViewGroupPanel
    Private WithEvents ViewMember As ViewMemberPanel
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        With Me
            .Text = (My.Application.Info.AssemblyName) & " v" & My.Application.Info.Version.ToString
        End With
        ' Restores the window layout that FormClosing saves under the same "TTMain" key. A layout
        ' is only applied when its saved top edge is greater than zero, so a record with Y of 0 or
        ' less leaves the designer's start position in place.
        Dim Opt As CPanelOptions = CPanelOptions.Load("TTMain")
        If Not Opt Is Nothing Then
            If Opt.DesktopLoc.Y > 0 Then
                ' The bounds, location, window state and splitter are changed between
                ' SuspendLayout and ResumeLayout(False), so the form does not lay itself out after
                ' each of these four changes.
                Me.SuspendLayout()
                StartPosition = FormStartPosition.Manual
                SetDesktopBounds(Opt.DesktopLoc.X, Opt.DesktopLoc.Y, Opt.DesktopLoc.Width, Opt.DesktopLoc.Height)
                ' This runs after SetDesktopBounds, so the separately saved Location decides the
                ' final position, while the saved bounds supply the size.
                SetDesktopLocation(Opt.Location.X, Opt.Location.Y)
                ' The window state is stored as an Integer (FormClosing saves CInt(WindowState)),
                ' so it is cast back to FormWindowState here.
                WindowState = CType(Opt.Mode, FormWindowState)
                Splitter1.SplitPosition = Opt.sp1Pos
                Me.ResumeLayout(False)
            End If

        End If
        ' The settings object is created after the layout restore, and the rest of the form reads
        ' it. Handlers such as Resize check g_Options for Nothing because they can run before this
        ' line.
        g_Options = New TTexter.DataBase.MySettings 'Allocate our system parameters
        ' The config file sits beside the executable and is named after the assembly, so an
        ' assembly named TTexter reads "<program directory>\TTexter.Config".
        g_ConfigFileName = My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".Config"
        g_Options.load(g_ConfigFileName)
        ' The callback is set on ServicePointManager, which is process-wide, so every TLS
        ' connection made through it calls RemoteCertificateValidationCB.
        System.Net.ServicePointManager.ServerCertificateValidationCallback = AddressOf RemoteCertificateValidationCB
        ' With MimAtStartup set, the window starts minimized. This is the state the Resize handler
        ' checks before moving the window to the tray.
        If g_Options.MimAtStartup Then
            WindowState = FormWindowState.Minimized
        End If
    End Sub

    ''' <summary>
    ''' Activated fires on every activation, not only the first. StartApplication is set and
    ''' StartupTimer re-armed each time, so the timer's work must cope with running again.
    ''' </summary>
    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        StartApplication = True
        StartupTimer.Enabled = True
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The dispatcher is stopped before anything else is torn down or saved. It is skipped when
        ' no dispatcher was ever created.
        If DispatchTh IsNot Nothing Then
            DispatchTh.StopIt()
        End If
        ' Under Mono the icon is not in components, so it is disposed here, while the display is open.
        SysIcon.Dispose()
        ' Nothing is saved when settings were never loaded or FirstTimeInit is still set, so the
        ' layout record and config keep their previous contents.
        If g_Options IsNot Nothing AndAlso Not g_Options.FirstTimeInit Then
            ' In the tray the window is hidden and its bars read hidden, so their settings stay.
            If Visible Then
                g_Options.DispStatusStrip = StatusStrip1.Visible
                g_Options.DispToolStrip = ToolStrip1.Visible
            End If
            ' This save uses the file name held in g_Options.FName, while label edits save to
            ' g_ConfigFileName.
            g_Options.save(g_Options.FName)
            ' The layout is written under the same "TTMain" key the constructor loads. Window
            ' state is converted to Integer to match the cast on load.
            Dim Opt As New CPanelOptions
            Opt.sp1Pos = Splitter1.SplitPosition
            Opt.DesktopLoc = DesktopBounds
            Opt.Location = DesktopLocation
            Opt.Mode = CInt(WindowState)
            Opt.save("TTMain")
        End If
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order. A certificate with no policy errors is accepted at once.
    ''' Next, the per-run flag or the stored SMTP option accepts any certificate without asking.
    ''' Only after both does the user see a dialog.
    ''' </summary>
    Public Function RemoteCertificateValidationCB(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        If sslPolicyErrors = Net.Security.SslPolicyErrors.None Then
            Return True
        End If
        If g_AcceptInvalidCertificates Or g_Options.SMTPAcceptInvalidCerticicate Then
            Return True
        End If
        ' The dialog receives the certificate and its errors. Any result other than OK returns
        ' False, which rejects that connection.
        Dim CertDlg As New TTexter.Test.CertificateDlg(certificate, sslPolicyErrors)
        If CertDlg.ShowDialog() = DialogResult.OK Then
            If CertDlg.m_AlwaysAccept Then
                ' Storing -1 (True as an Integer in VB) makes later calls accept without the
                ' dialog. It lasts beyond this run only once FormClosing saves g_Options.
                g_Options.SMTPAcceptInvalidCerticicate = -1
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Set to accept every server certificate with errors for this run.
    ''' </summary>
    Public g_AcceptInvalidCertificates As Boolean

    ''' <summary>
    ''' Opens the selected member's or group's dialog; the tree shows the stored result.
    ''' </summary>
    Private Sub ModifyItemFromMenu()
        ' The method needs an open database and a selected child node. The root nodes have no
        ' Parent, so they, like an empty selection, exit here.
        If DBObj Is Nothing OrElse TreeView1.SelectedNode Is Nothing OrElse TreeView1.SelectedNode.Parent Is Nothing Then Exit Sub
        ' The branch is chosen by the parent's text, which is the current root label kept in the
        ' settings. Renaming a root through AfterLabelEdit keeps the two in step.
        Select Case TreeView1.SelectedNode.Parent.Text
            Case g_Options.MemberName
                Dim us As USER_INFO = CType(TreeView1.SelectedNode.Tag, USER_INFO)
                ViewGroupModView(1, us)
                ' The member is read back by InxID after the dialog, so the tree and panel show
                ' the stored record rather than the old Tag object. If the read returns Nothing,
                ' both are left unchanged.
                us = DBObj.GetUserFromIndex(us.InxID)
                If us IsNot Nothing Then
                    ModTreeItem(us)
                    ViewMember.Display(us)
                End If
            Case g_Options.GroupName
                ModGroupProfile(CType(TreeView1.SelectedNode.Tag, GROUP_INFO))
        End Select
    End Sub

    ''' <summary>
    ''' A member's node: its name in the DisplayFirstLast order, found by that name, Tag the member.
    ''' </summary>
    Private Function MakeUserTreeNode(ByVal us As USER_INFO) As TreeNode
        Dim node As New TreeNode(us.Name.FullName(g_Options.DisplayFirstLast))
        node.Name = node.Text
        node.Tag = us
        node.ImageIndex = 4
        node.SelectedImageIndex = 4
        Return node
    End Function

    ''' <summary>
    ''' Every direct child of hTreeUser whose member has the same InxID is updated in place, which
    ''' keeps its position in the tree. A throwaway node from MakeUserTreeNode supplies the text, so
    ''' the naming rule lives in one place. With no match, nothing changes.
    ''' </summary>
    Private Sub ModTreeItem(ByVal member As USER_INFO)
        For Each node As TreeNode In hTreeUser.Nodes
            ' The cast expects every child of the members root to carry a USER_INFO Tag.
            If CType(node.Tag, USER_INFO).InxID = member.InxID Then
                Dim changed As TreeNode = MakeUserTreeNode(member)
                node.Text = changed.Text
                node.Name = changed.Name
                node.Tag = member
            End If
        Next
    End Sub

    ''' <summary>
    ''' A new label renames the member or group in the database, or the members or groups root
    ''' (saved in the settings). An empty or cancelled edit changes nothing.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        ' The label is Nothing when the edit was cancelled or the text was left as it was, so
        ' there is nothing to store.
        If e.Label Is Nothing Then Exit Sub
        ' A blank or whitespace-only label is refused by cancelling the edit, so the node keeps
        ' its old text.
        If e.Label.Trim = "" Then
            e.CancelEdit = True
            Exit Sub
        End If
        ' The root labels double as the names that the context menu and ModifyItemFromMenu match
        ' against. They are therefore stored in the settings and saved at once.
        If e.Node Is hTreeUser Then
            g_Options.MemberName = e.Label.Trim
            g_Options.save(g_ConfigFileName)
        ElseIf e.Node Is hTreeGroup Then
            g_Options.GroupName = e.Label.Trim
            g_Options.save(g_ConfigFileName)
        ElseIf e.Node.Parent Is hTreeUser Then
            ' The member is re-read from the database by InxID before renaming, so only the name
            ' changes on the stored record. The node's Tag then points to that fresh object.
            Dim us As USER_INFO = DBObj.GetUserFromIndex(CType(e.Node.Tag, USER_INFO).InxID)
            us.Name.SetName(e.Label)
            DBObj.ModUser(us)
            ' The node's Name follows the new label, so a lookup by name finds the renamed member.
            e.Node.Name = e.Label
            e.Node.Tag = us
        ElseIf e.Node.Parent Is hTreeGroup Then
            ' A group is renamed on the Tag object itself, without re-reading it, and its trimmed
            ' label is what is stored.
            Dim gp As GROUP_INFO = CType(e.Node.Tag, GROUP_INFO)
            gp.Name = e.Label.Trim
            DBObj.ModGroup(gp)
        End If
    End Sub

    ''' <summary>
    ''' With IconInTaskBar, a minimized window goes to the tray icon; while the icon shows, the
    ''' window is in the tray, and the tray's Show (still minimized) does not hide it again.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The SysIcon.Visible test keeps the handler from hiding the window again while it is
        ' already in the tray. The g_Options check covers Resize events that fire before the
        ' constructor creates the settings.
        If WindowState = FormWindowState.Minimized AndAlso g_Options IsNot Nothing AndAlso g_Options.IconInTaskBar AndAlso Not SysIcon.Visible Then
            Hide()
            SysIcon.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens unless a database object exists. When one does, every view is rebuilt
    ''' against the newly named database.
    ''' </summary>
    Private Sub OpenDatabase()
        If DBObj IsNot Nothing Then
            Dim DbName As String = g_Options.DatabaseName
            Dim Result As Integer
            Dim FullPath As String = DatabasePath(g_Options)
            ' SetDataBaseName returns -1 on failure. In that case the user is told, and the trees
            ' and views are left as they were.
            Result = DBObj.SetDataBaseName(FullPath)
            If Result = -1 Then
                MsgBox("Error Loading Database " & FullPath, MsgBoxStyle.Critical)
                Exit Sub
            End If
            ' The branches are emptied before refilling, so no nodes from the previous database
            ' remain beside the new ones.
            hTreeGroup.Nodes.Clear()
            hTreeUser.Nodes.Clear()
            If hContactTree IsNot Nothing Then
                hContactTree.Nodes.Clear()
            End If
            FillGroupTree(hTreeGroup)
            FillUserTree(hTreeUser)
            If ViewListOfMembers IsNot Nothing Then
                ViewListOfMembers.ListView1.Items.Clear()
            End If
            ' Each open creates new view instances bound to the refilled branches or to DBObj.
            ' Their events are wired here with AddHandler, on each new instance, every time this
            ' runs.
            ViewListOfMembers = New ListofMembersView(hTreeUser)
            ViewListOfMembers.Dock = DockStyle.Fill
            AddHandler ViewListOfMembers.ItemModify, AddressOf ViewMemberModView
            AddHandler ViewListOfMembers.SendMessage, AddressOf SendToMemberView
            ViewListOfMembersClone = ViewListOfMembers
            ViewListOfGroups = New ListofGroupsView(hTreeGroup)
            ViewListOfGroups.Dock = DockStyle.Fill
            AddHandler ViewListOfGroups.ModifyItem, AddressOf ModGroupProfile
            AddHandler ViewListOfGroups.DeleteItem, AddressOf DelGroupProfile
            ViewInMessages = New InMessageView(DBObj, Me)
            ViewInMessages.Clear()
            ViewInMessages.Dock = DockStyle.Fill
            ViewGroup = New ViewGroupPanel(DBObj)
            ViewGroup.Dock = DockStyle.Fill
            AddHandler ViewGroup.ItemModify, AddressOf ViewGroupModView
            AddHandler ViewGroup.SendMessage, AddressOf SendToGroupView
            ViewMember = New ViewMemberPanel(DBObj)
            ViewMember.Dock = DockStyle.Fill
            ViewMember.m_pForm = Me
            AddHandler ViewMember.ChangeUser, AddressOf ChangeMemberView
            AddHandler ViewMember.GroupMenu, AddressOf ViewMemberModView
            TreeView1.ExpandAll()
            ' Selecting afresh shows the new database's views, even when Messages was selected.
            TreeView1.SelectedNode = Nothing
            TreeView1.SelectedNode = hTreeIn
        End If
    End Sub


    ''' <summary>
    ''' The menu is rebuilt from scratch on each opening, from the selected node's text. The first
    ''' matching Case wins.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Dim MenuCnt As Integer = 0

        ContextMenuStrip1.ShowImageMargin = False

        ContextMenuStrip1.Items.Clear()

        Dim Parent As String
        Select Case TreeView1.SelectedNode.Text
            ' The literal "Contacts" case comes before the member-root case. If MemberName were
            ' "Contacts", this branch would run, and the "Paste Member" item would not be offered.
            Case "Contacts"
                MenuAdd = ContextMenuStrip1.Items.Add("Add")
                AddHandler MenuAdd.Click, AddressOf AddMenuItem_Click
                MenuSend = ContextMenuStrip1.Items.Add("Send Message")
                AddHandler MenuSend.Click, AddressOf SendMenuItem_Click
                ' The Rename item is stored in MenuDel. What an item does comes from the handler
                ' attached to it, not from the field that holds it.
                MenuDel = ContextMenuStrip1.Items.Add("Rename")
                AddHandler MenuDel.Click, AddressOf RenameMenuItem_Click
                PrintMenu = ContextMenuStrip1.Items.Add("Print " + g_Options.MemberName)
                AddHandler PrintMenu.Click, AddressOf PrintMenuItem_Click
            Case g_Options.MemberName
                MenuAdd = ContextMenuStrip1.Items.Add("Add")
                AddHandler MenuAdd.Click, AddressOf AddMenuItem_Click
                MenuSend = ContextMenuStrip1.Items.Add("Send Message")
                AddHandler MenuSend.Click, AddressOf SendMenuItem_Click
                MenuDel = ContextMenuStrip1.Items.Add("Rename")
                AddHandler MenuDel.Click, AddressOf RenameMenuItem_Click
                PrintMenu = ContextMenuStrip1.Items.Add("Print " + g_Options.MemberName)
                AddHandler PrintMenu.Click, AddressOf PrintMenuItem_Click

                ' A paste item appears only when a copy is pending and its m_PasteType matches
                ' this root. For example, a pending group copy adds nothing under the members
                ' root.
                If m_PasteReady Then
                    If m_PasteType = g_Options.MemberName Then
                        ContextMenuStrip1.Items.Add(New ToolStripSeparator)
                        MenuCopyPaste = ContextMenuStrip1.Items.Add("Paste Member")
                        AddHandler MenuCopyPaste.Click, AddressOf PasteMenuItem_Click
                    End If
                End If

            Case g_Options.GroupName
                MenuAdd = ContextMenuStrip1.Items.Add("Add")
                AddHandler MenuAdd.Click, AddressOf AddMenuItem_Click
                MenuDel = ContextMenuStrip1.Items.Add("Rename")
                AddHandler MenuDel.Click, AddressOf RenameMenuItem_Click
                If m_PasteReady Then
                    If m_PasteType = g_Options.GroupName Then
                        ContextMenuStrip1.Items.Add(New ToolStripSeparator)
                        MenuCopyPaste = ContextMenuStrip1.Items.Add("Paste Group")
                        AddHandler MenuCopyPaste.Click, AddressOf PasteMenuItem_Click
                    End If
                End If

            Case "Messages"
                MenuSend = ContextMenuStrip1.Items.Add("Clear Messages")
                AddHandler MenuSend.Click, AddressOf ClearMenuItem_Click
            Case "Status Log"
                MenuSend = ContextMenuStrip1.Items.Add("Clear Messages")
                AddHandler MenuSend.Click, AddressOf ClearMenuItem_Click
            ' This case covers leaf nodes. A node whose text matched no root label and which has
            ' no parent adds no items.
            Case Else
                'The parameters of this case CAN BE EITHER members or groups depending on parent tree branch
                If TreeView1.SelectedNode.Parent Is Nothing Then
                    Exit Sub
                End If
                Parent = TreeView1.SelectedNode.Parent.Text
                ' The parent's text decides whether the leaf gets member or group actions. Only a
                ' group leaf gets "Add Members", and only a member leaf gets "Copy Member".
                Select Case Parent
                    Case "Contacts"
                        MenuMod = ContextMenuStrip1.Items.Add("Modify")
                        AddHandler MenuMod.Click, AddressOf ModifyMenuItem_Click
                        MenuDel = ContextMenuStrip1.Items.Add("Delete")
                        AddHandler MenuDel.Click, AddressOf DeleteMenuItem_Click
                        MenuSend = ContextMenuStrip1.Items.Add("Send Message")
                        AddHandler MenuSend.Click, AddressOf SendMenuItem_Click
                        MenuDel = ContextMenuStrip1.Items.Add("Rename")
                        AddHandler MenuDel.Click, AddressOf RenameMenuItem_Click
                    Case g_Options.MemberName
                        MenuMod = ContextMenuStrip1.Items.Add("Modify")
                        AddHandler MenuMod.Click, AddressOf ModifyMenuItem_Click
                        MenuDel = ContextMenuStrip1.Items.Add("Delete")
                        AddHandler MenuDel.Click, AddressOf DeleteMenuItem_Click
                        MenuSend = ContextMenuStrip1.Items.Add("Send Message")
                        AddHandler MenuSend.Click, AddressOf SendMenuItem_Click
                        MenuDel = ContextMenuStrip1.Items.Add("Rename")
                        AddHandler MenuDel.Click, AddressOf RenameMenuItem_Click
                        PrintMenu = ContextMenuStrip1.Items.Add("Print ")
                        AddHandler PrintMenu.Click, AddressOf PrintMenuItem_Click

                        ContextMenuStrip1.Items.Add(New ToolStripSeparator)
                        MenuCopyPaste = ContextMenuStrip1.Items.Add("Copy Member")
                        AddHandler MenuCopyPaste.Click, AddressOf CopyMenuItem_Click

                    Case g_Options.GroupName
                        MenuMod = ContextMenuStrip1.Items.Add("Modify")
                        AddHandler MenuMod.Click, AddressOf ModifyMenuItem_Click
                        MenuDel = ContextMenuStrip1.Items.Add("Delete")
                        AddHandler MenuDel.Click, AddressOf DeleteMenuItem_Click
                        MenuAdd = ContextMenuStrip1.Items.Add("Add Members")
                        AddHandler MenuAdd.Click, AddressOf MembersMenuItem_Click
                        MenuDel = ContextMenuStrip1.Items.Add("Rename")
                        AddHandler MenuDel.Click, AddressOf RenameMenuItem_Click
                        MenuSend = ContextMenuStrip1.Items.Add("Send Message")
                        AddHandler MenuSend.Click, AddressOf SendMenuItem_Click

                        PrintMenu = ContextMenuStrip1.Items.Add("Print Group")
                        AddHandler PrintMenu.Click, AddressOf PrintMenuItem_Click
                        ContextMenuStrip1.Items.Add(New ToolStripSeparator)
                        MenuCopyPaste = ContextMenuStrip1.Items.Add("Copy Group")
                        AddHandler MenuCopyPaste.Click, AddressOf CopyMenuItem_Click
                End Select

        End Select

    End Sub

    ''' <summary>
    ''' Member sends go through the group send path with the same arguments. Both are ByRef, so any
    ''' change SendToGroupView makes to Cmd or members reaches this method's caller.
    ''' </summary>
    Private Sub SendToMemberView(ByRef Cmd As Integer, ByRef members As String)
        SendToGroupView(Cmd, members)
    End Sub

End Class
