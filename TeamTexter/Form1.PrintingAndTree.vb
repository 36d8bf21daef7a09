' Prints member entries and drives the tree that switches Panel2 between members, groups, messages
' and the status log. PrintMember draws one member as a bordered band 50 units high, placed
' yoffset below the top of PageArea. The band holds the player number, nickname, full name,
' address and a phone column listing up to two contacts fetched through DBObj.GetUserFromIndex.
' The drag and selection handlers tell node kinds apart by comparing node or parent text with
' MSettings.g_Options.MemberName, GroupName and the fixed texts Messages and Status Log. A member
' leaf dropped on a group leaf joins that group and is saved through DBObj.ModUser. Selecting a
' node clears Panel2, disables the edit, message and toolbar commands, then enables only those
' that fit the node.
Option Strict On

Imports System.Drawing.Printing


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dialog shown by the Page Setup menu handler, which hands it PrintPageSettings to edit in
    ''' place.
    ''' </summary>
    Private WithEvents SetupPage As PageSetupDialog

    ''' <summary>
    ''' Created the first time Page Setup is opened and reused after that, so choices made once are
    ''' shown again the next time the dialog opens.
    ''' </summary>
    Private PrintPageSettings As PageSettings

#Region " printing "

    ''' <summary>
    ''' The page's printable area, or the whole page where the printer gives none (Mono's printers).
    ''' </summary>
    Private Shared Function PageArea(ByVal settings As PageSettings) As RectangleF
        ' IsEmpty holds only when X, Y, Width and Height are all zero; the full page Bounds are
        ' used then.
        If settings.PrintableArea.IsEmpty Then Return settings.Bounds
        Return settings.PrintableArea
    End Function

    ''' <summary>
    ''' yoffset is only read here, so spacing successive bands is left to the caller. Every pen,
    ''' font and format created here is disposed at the end.
    ''' </summary>
    Private Sub PrintMember(ByRef evv As PrintPageEventArgs, ByRef us As TTexter.DataBase.USER_INFO, ByRef yoffset As Integer)
        Dim rectPen As New Pen(Color.Black, 1)

        Dim fontsmall As Font
        Dim fontLarge As Font
        Dim fontXLarge As Font
        Dim rect1 As RectangleF
        Dim playerwidth As Integer
        Dim namerect As Rectangle
        Dim addressrect As Rectangle
        Dim phonerect As Rectangle
        Dim penborder As New Pen(Color.Red, 1)
        Dim t1 As String
        Dim format1 As StringFormat
        '
        '	Get Users printable area
        '
        Dim pb As RectangleF = PageArea(evv.PageSettings)

        fontsmall = New Font("arial", 8, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        fontLarge = New Font("arial", 16, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        fontXLarge = New Font("arial", 32, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

        Dim playeralign As StringFormat

        format1 = New StringFormat

        ' The band spans the printable width minus HardMarginX, and every later rectangle is
        ' measured from it. With pb.X 25, pb.Width 800 and HardMarginX 25, it runs from x 25 to x
        ' 800.
        rect1 = New RectangleF(pb.X, yoffset + pb.Top, pb.Width - evv.PageSettings.HardMarginX, 50)
        evv.Graphics.DrawRectangle(penborder, rect1.X, rect1.Y, rect1.Width, rect1.Height)


        t1 = us.PlayerNumber
        ' The player number gets a 96-wide box at the band's left edge, in the 32-point font.
        evv.Graphics.DrawString(t1, fontXLarge, Brushes.Black, New RectangleF(rect1.X, rect1.Y, 96, fontXLarge.Height), format1)

        ' Despite its name, this is an absolute x position where the name and address columns
        ' start, 160 right of the band's left edge; with rect1.X 25 it is 185.
        playerwidth = CType(rect1.X + 160, Integer)

        If Not us.NickName = "" Then
            playeralign = New StringFormat
            playeralign.Alignment = StringAlignment.Near
            t1 = us.NickName
            ' Just right of the number box, which ends at rect1.X + 96.
            evv.Graphics.DrawString(t1, fontLarge, Brushes.Black, New RectangleF(rect1.X + 104, rect1.Y + 10, 96, fontLarge.Height), playeralign)
            playeralign.Dispose()
        End If

        ' Width rect1.Width - playerwidth + rect1.X makes the name box end at the band's right
        ' edge: 775 - 185 + 25 = 615, so it spans 185 to 800.
        namerect = New Rectangle(playerwidth, CType(rect1.Y, Integer), CType(rect1.Width - playerwidth + rect1.X, Integer), fontLarge.Height)
        t1 = us.Name.FullName(False)
        evv.Graphics.DrawString(t1, fontLarge, Brushes.Black, New RectangleF(namerect.X, namerect.Y, namerect.Width, namerect.Height), format1)

        ' The address sits 20 further right, directly under the name line, and fills the rest of
        ' the band's 50-unit height; text beyond the layout rectangle is clipped by DrawString.
        addressrect = New Rectangle(playerwidth + 20, CType(rect1.Y + fontLarge.Height, Integer), CType(rect1.Width - playerwidth + rect1.X - 20, Integer), CType(rect1.Height - fontLarge.Height, Integer))

        ' The Address2 line is added only when it is non-empty, so a one-line street address
        ' leaves no blank line before city, state and zip.
        t1 = us.Address1 & vbCrLf
        If Not us.Address2 = "" Then
            t1 = t1 & us.Address2 & vbCrLf
        End If
        t1 = t1 & us.City & " " & us.State & " " & us.Zip
        evv.Graphics.DrawString(t1, fontsmall, Brushes.Black, New RectangleF(addressrect.X, addressrect.Y, addressrect.Width, addressrect.Height), format1)


        Dim t As Double
        Dim s As String, d As String

        ' The phone column starts half the band width plus 20 from the page origin, not from
        ' rect1.X. Its width brings its right edge to the band's right edge: with width 775,
        ' CInt(407.5) rounds to even 408, and the width is 25 + 775 - 408 = 392.
        Dim xloc As Integer = CInt(rect1.Width / 2 + 20)
        phonerect = New Rectangle(xloc, CType(rect1.Y, Integer), CType(rect1.X + rect1.Width - xloc, Integer), CType(rect1.Height, Integer))

        ' Switched to monospaced Courier New so that contact names padded to 18 characters line up
        ' the numbers after them. The Arial instance is disposed first because the variable is
        ' reused.
        fontsmall.Dispose()
        fontsmall = New Font("Courier New", 8, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

        ' "Phone " and "Cell  " are both six characters, so in Courier New their numbers start in
        ' the same column. Each label always prints; the number is appended only when one is
        ' stored.
        t1 = "Phone "
        If Not us.PhoneNumber = "" Then
            ' Only the digits of PhoneNumber count. Each "#" is filled from the right and prints
            ' nothing when no digit is left: 555-123-4567 prints (555)123-4567, 1234567 prints
            ' ()123-4567, and leading zeros are dropped.
            t = PhoneDigits(us.PhoneNumber)
            s = t.ToString("(###)###-####")
            t1 += s
        End If
        t1 += vbCrLf & "Cell  "
        If Not us.CellPhoneNumber = "" Then
            t = PhoneDigits(us.CellPhoneNumber)
            s = t.ToString("(###)###-####")
            t1 += s
        End If
        '
        '	Add contacts
        '
        If Not us.Contact1ID = "" Then
            Dim tmpuser As TTexter.DataBase.USER_INFO
            ' Contact IDs are looked up as user index keys. An ID that finds no user adds nothing,
            ' not even an empty line.
            tmpuser = DBObj.GetUserFromIndex(us.Contact1ID)
            If Not (tmpuser Is Nothing) Then
                ' Each contact gets its own line: two spaces, the name from FullName(True) padded
                ' to 18 characters, then the numbers. PadRight never truncates, so a longer name
                ' pushes the numbers right on that line only.
                t1 = String.Concat(t1, vbCrLf & "  ", tmpuser.Name.FullName(True).PadRight(18))
                If Not tmpuser.PhoneNumber = "" Then
                    t = PhoneDigits(tmpuser.PhoneNumber)
                    ' The trailing space in this format separates the home number from the cell
                    ' part. With no home number, the cell part follows the name directly.
                    d = t.ToString("(###)###-#### ")
                    t1 += d
                End If
                If Not tmpuser.CellPhoneNumber = "" Then
                    t = PhoneDigits(tmpuser.CellPhoneNumber)
                    ' The word Cell before the placeholders labels the contact's cell number
                    ' inside the same formatted string.
                    s = t.ToString("Cell (###)###-####")
                    t1 += s
                End If
            End If
        End If
        ' The second contact is handled exactly like the first, giving at most two contact lines.
        If Not us.Contact2ID = "" Then
            Dim tmpuser As TTexter.DataBase.USER_INFO
            tmpuser = DBObj.GetUserFromIndex(us.Contact2ID)
            If Not (tmpuser Is Nothing) Then
                t1 = String.Concat(t1, vbCrLf & "  ", tmpuser.Name.FullName(True).PadRight(18))
                If Not tmpuser.PhoneNumber = "" Then
                    t = PhoneDigits(tmpuser.PhoneNumber)
                    d = t.ToString("(###)###-#### ")
                    t1 += d
                End If
                If Not tmpuser.CellPhoneNumber = "" Then
                    t = PhoneDigits(tmpuser.CellPhoneNumber)
                    s = t.ToString("Cell (###)###-####")
                    t1 += s
                End If
            End If
        End If
        ' The whole column is one DrawString call, so lines past the band's 50-unit height are
        ' clipped at its bottom.
        evv.Graphics.DrawString(t1, fontsmall, Brushes.Black, New RectangleF(phonerect.X, phonerect.Y, phonerect.Width, phonerect.Height), format1)
        rectPen.Dispose() : penborder.Dispose() : format1.Dispose()
        fontsmall.Dispose() : fontLarge.Dispose() : fontXLarge.Dispose()
    End Sub

    ''' <summary>
    ''' The digits of a phone number as entered: "(555) 123-4567" gives 5551234567, and none gives 0.
    ''' </summary>
    Private Shared Function PhoneDigits(ByVal phone As String) As Double
        Dim digits As String = System.Text.RegularExpressions.Regex.Replace(phone, "[^0-9]", "")
        ' An 11-digit entry such as "+1 555 123 4567" gives 15551234567; the format's leftmost #
        ' then takes the extra digit and prints (1555)123-4567.
        Return If(digits = "", 0, CDbl(digits))
    End Function

    ''' <summary>
    ''' Draws the same kind of band with a different layout. It uses 10, 20 and 40 point fonts and a
    ''' 160-wide number box, with the nickname centred below the band. The name comes from
    ''' FullName(True), phone numbers print as stored rather than reformatted, and the band takes
    ''' the full printable width without subtracting HardMarginX.
    ''' </summary>
    Private Sub PrintMemberold(ByRef evv As PrintPageEventArgs, ByRef us As TTexter.DataBase.USER_INFO, ByRef yoffset As Integer)
        Dim rectPen As New Pen(Color.Black, 1)

        Dim fontsmall As Font
        Dim fontLarge As Font
        Dim fontXLarge As Font
        Dim rect1 As RectangleF
        Dim playerwidth As Integer
        Dim namerect As Rectangle
        Dim addressrect As Rectangle
        Dim phonerect As Rectangle
        Dim penborder As New Pen(Color.Red, 1)
        Dim t1 As String
        Dim format1 As StringFormat
        '
        '	Get Users printable area
        '
        Dim pb As RectangleF = PageArea(evv.PageSettings)

        fontsmall = New Font("arial", 10, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        fontLarge = New Font("arial", 20, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        fontXLarge = New Font("arial", 40, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

        Dim playeralign As StringFormat

        format1 = New StringFormat

        rect1 = New RectangleF(pb.X, yoffset + pb.Top, pb.Width, 50)
        evv.Graphics.DrawRectangle(penborder, rect1.X, rect1.Y, rect1.Width, rect1.Height)


        t1 = us.PlayerNumber
        evv.Graphics.DrawString(t1, fontXLarge, Brushes.Black, New RectangleF(rect1.X, rect1.Y, 160, fontXLarge.Height), format1)

        playerwidth = CType(rect1.X + 160, Integer)

        If Not us.NickName = "" Then
            playeralign = New StringFormat
            playeralign.Alignment = StringAlignment.Center
            t1 = us.NickName
            ' Starts at rect1.Y + 50, the band's bottom edge, so the nickname is drawn beneath the
            ' border, centred under the number column.
            evv.Graphics.DrawString(t1, fontLarge, Brushes.Black, New RectangleF(rect1.X, rect1.Y + 50, 160, fontLarge.Height), playeralign)
        End If

        namerect = New Rectangle(playerwidth, CType(rect1.Y, Integer), CType(rect1.Width - playerwidth + rect1.X, Integer), fontLarge.Height)
        t1 = us.Name.FullName(True)
        evv.Graphics.DrawString(t1, fontLarge, Brushes.Black, New RectangleF(namerect.X, namerect.Y, namerect.Width, namerect.Height), format1)

        addressrect = New Rectangle(playerwidth + 20, CType(rect1.Y + fontLarge.Height, Integer), CType(rect1.Width - playerwidth + rect1.X - 20, Integer), CType(rect1.Height - fontLarge.Height, Integer))

        t1 = us.Address1 & vbCrLf
        If Not us.Address2 = "" Then
            t1 = t1 & us.Address2 & vbCrLf
        End If
        t1 = t1 & us.City & " " & us.State & " " & us.Zip
        evv.Graphics.DrawString(t1, fontsmall, Brushes.Black, New RectangleF(addressrect.X, addressrect.Y, addressrect.Width, addressrect.Height), format1)

        '
        '	Do Phones
        '
        Dim xloc As Integer = CInt(rect1.Width / 2 + 20)
        phonerect = New Rectangle(xloc, CType(rect1.Y, Integer), CType(xloc + rect1.X, Integer), CType(rect1.Height, Integer))

        fontsmall = New Font("Courier New", 10, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))

        t1 = "Phone " & us.PhoneNumber & vbCrLf & "Cell  " & us.CellPhoneNumber
        ' Not applies to the whole Or, so the Contacts heading appears only when both contact IDs
        ' are set; with one contact, its line is printed without a heading.
        If Not (us.Contact1ID = "" Or us.Contact2ID = "") Then t1 += vbCrLf & "  Contacts"
        '
        '	Add contacts
        '
        If Not us.Contact1ID = "" Then
            Dim tmpuser As TTexter.DataBase.USER_INFO
            tmpuser = DBObj.GetUserFromIndex(us.Contact1ID)
            If Not (tmpuser Is Nothing) Then
                ' The contact's name and numbers are separated by a tab, and the cell number is
                ' prefixed with C.
                t1 = t1 & vbCrLf & "  " & tmpuser.Name.FullName(True) & " " & vbTab & tmpuser.PhoneNumber & " C" & tmpuser.CellPhoneNumber
            End If
        End If
        If Not us.Contact2ID = "" Then
            Dim tmpuser As TTexter.DataBase.USER_INFO
            tmpuser = DBObj.GetUserFromIndex(us.Contact2ID)
            If Not (tmpuser Is Nothing) Then
                t1 = t1 & vbCrLf & "  " & tmpuser.Name.FullName(True) & " " & vbTab & tmpuser.PhoneNumber & " C" & tmpuser.CellPhoneNumber
            End If
        End If
        evv.Graphics.DrawString(t1, fontsmall, Brushes.Black, New RectangleF(phonerect.X, phonerect.Y, phonerect.Width, phonerect.Height), format1)
    End Sub

    Private Sub PageSetupToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageSetupToolStripMenuItem.Click
        Try
            ' The settings object is created only the first time and handed to the dialog on every
            ' opening. Any exception from showing the dialog is reported in a message box instead
            ' of leaving the click handler.
            If PrintPageSettings Is Nothing Then PrintPageSettings = New PageSettings()
            SetupPage.PageSettings = PrintPageSettings

            SetupPage.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region ' printing

#Region " Variables "


    ''' <summary>
    ''' Edit menu entries and four toolbar buttons that TreeView1_AfterSelect disables and
    ''' re-enables on every selection. Their tooltips are set there to add, modify, delete and print
    ''' texts for buttons 1 to 4.
    ''' </summary>
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MessageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendMessageButton As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
#End Region ' variables

#Region " global Controls "

#End Region ' controls

#Region " threaded "
    ''' <summary>
    ''' Delegate types shaped for passing a member record, a mail message, two status integers with
    ''' text, or an alert level, sender and text to the methods they are bound to.
    ''' </summary>
    Public Delegate Sub AddTreeDelegate(ByVal member As TTexter.DataBase.USER_INFO)
    Public Delegate Sub ModTreeDelegate(ByVal member As TTexter.DataBase.USER_INFO)

    Public Delegate Sub AddMessageListDelegate(ByVal member As TTexter.DataBase.MAILMESSAGE_DB)

    Public Delegate Sub WriteToStatusDelegate(ByVal Parm1 As Integer, ByVal Parm2 As Integer, ByVal output As String)
    Public Delegate Sub WriteToListBoxDelegate(ByVal errorlevel As TTexter.DataBase.ALERT_LEVEL, ByVal who As TTexter.DataBase.HDR_ID, ByVal output As String)

#End Region ' threaded


    'handles treeView1.BeforeLabelEdit
    Private Sub TreeView1_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        ''stop rename of static entries
        If e.Node.Text = "Messages" Then
            ' AfterSelect and the database check match Messages and Status Log by node text, so
            ' renaming them would stop their panels showing. Their label edits are cancelled.
            e.CancelEdit = True
        End If
        If e.Node.Text = "Status Log" Then
            e.CancelEdit = True
        End If
    End Sub
    'handles TreeView1.DragEnter
    Private Sub TreeView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragEnter
        '' on drag enter, check we are over a member
        Dim DraggedNode As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
        ' The payload is read by the TreeNode type name, the format under which DoDragDrop in
        ' TreeView1_ItemDrag stores a TreeNode. Other data or an untagged node leaves the effect
        ' unchanged.
        If DraggedNode Is Nothing OrElse DraggedNode.Tag Is Nothing Then Return
        If Not DraggedNode.Parent Is Nothing Then
            ' Only a child of the members category node may be moved.
            If DraggedNode.Parent.Text = MSettings.g_Options.MemberName Then
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub
    'handles TreeView1.ItemDrag
    Private Sub TreeView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TreeView1.ItemDrag
        ''run treeview on drag  only valid for member  not group/messages/status 
        Dim ClickNode As System.Windows.Forms.TreeNode = CType(e.Item, TreeNode)

        ' Untagged nodes, category nodes and nodes with no parent are filtered out. Only a member
        ' leaf under the members category starts a move drag.
        If ClickNode.Tag Is Nothing Then Return
        If ClickNode.Text = MSettings.g_Options.GroupName Then Return
        If ClickNode.Text = MSettings.g_Options.MemberName Then Return
        If ClickNode.Parent Is Nothing Then Return

        If ClickNode.Parent.Text = MSettings.g_Options.MemberName Then
            ' The form's DoDragDrop runs the whole drag and returns once it ends.
            DoDragDrop(e.Item, DragDropEffects.Move)
        End If

    End Sub

    Private Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragDrop
        ''run treeview DragDrop only valid for member  
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim senderTree As TreeView = CType(sender, TreeView)
            Dim mypoint As New Point(e.X, e.Y)
            ' e.X and e.Y are screen coordinates, so they are converted to the tree's client area
            ' before hit testing.
            Dim newPoint As Point = senderTree.PointToClient(mypoint)
            Dim DestinationNode As TreeNode = CType(sender, TreeView).GetNodeAt(newPoint)
            Dim NodeDraggedAndDropped As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
            Try
                ' we have group in hand  and have member in source
                Dim groupInfo As TTexter.DataBase.GROUP_INFO = CType(DestinationNode.Tag, TTexter.DataBase.GROUP_INFO)
                ' The member is read fresh from DBObj by its InxID rather than taken from the
                ' node's Tag. A group whose Index is 3 then sets Groups(3) = 1. Dropping on a
                ' group the member already has just saves the same value again.
                Dim UserInfo As TTexter.DataBase.USER_INFO = DBObj.GetUserFromIndex(CType(NodeDraggedAndDropped.Tag, TTexter.DataBase.USER_INFO).InxID)
                Dim GroupNumber As Integer = groupInfo.Index
                UserInfo.Groups(GroupNumber) = 1
                DBObj.ModUser(UserInfo)
                ' The node's Tag is replaced with the saved record, so later drags and selections
                ' see the new membership.
                NodeDraggedAndDropped.Tag = UserInfo
                ' The group view is redrawn so the new member shows at once.
                ViewGroup.Display(groupInfo)
            Catch ex As Exception

            End Try
        End If

    End Sub
    Private Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TreeView1.DragOver
        ''run treeview dragover  only valid for member 
        Dim senderTree As TreeView = TreeView1
        Dim mypoint As New Point(e.X, e.Y)
        Dim newPoint As Point = senderTree.PointToClient(mypoint)
        ' Same screen-to-client conversion as the drop, so the node selected here is the one a
        ' drop at this point would hit.
        Dim DestinationNode As TreeNode = TreeView1.GetNodeAt(newPoint)
        If DestinationNode Is Nothing Then Return
        If DestinationNode.Tag Is Nothing Then Return
        If DestinationNode.Text = MSettings.g_Options.GroupName Then Return
        If DestinationNode.Text = MSettings.g_Options.MemberName Then Return
        If DestinationNode.Parent Is Nothing Then Return

        ' Only a child of the groups category is selected. Setting SelectedNode raises
        ' AfterSelect, so Panel2 switches to that group while the member is held over it.
        If DestinationNode.Parent.Text = MSettings.g_Options.GroupName Then
            TreeView1.SelectedNode = TreeView1.GetNodeAt(newPoint)
        End If
    End Sub

    Private Sub TreeView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TreeView1.KeyUp
        ' After a paste, the copy/paste menu entry is hidden until a later selection shows it
        ' again.
        If e.Control Then
            If e.KeyCode = Keys.C Then
                CopyItemFromTree()
            End If
            If e.KeyCode = Keys.V Then
                PasteItemToTree()
                CopyToolStripMenuItem.Visible = False
            End If
        End If
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        Dim ClickNode As TreeNode = TreeView1.SelectedNode
        ' Panel2 is cleared and the commands are disabled first, so each branch below only enables
        ' what its node supports. Anything not re-enabled stays off.
        Panel2.Controls.Clear()

        EditToolStripMenuItem.Enabled = False
        ToolStripButton1.Enabled = False
        ToolStripButton2.Enabled = False
        ToolStripButton3.Enabled = False
        ToolStripButton4.Enabled = False
        ''  
        CopyToolStripMenuItem.Visible = False
        MessageToolStripMenuItem.Enabled = False
        SendMessageButton.Enabled = False

        If Not DBObj Is Nothing Then
            ' With DBObj present but DB_OK false, only Status Log can be shown. When DBObj is
            ' Nothing, selection goes on as usual.
            If Not DBObj.DB_OK Then
                If Not ClickNode.Text = "Status Log" Then Return
            End If
        End If

        ' find out which node has been clicked
        Select Case ClickNode.Text
            ' MemberName and GroupName come from the options, so the category node texts are
            ' configurable. Select Case compares the cases in order at run time.
            Case MSettings.g_Options.MemberName
                ToolStripButton1.ToolTipText = "Add New " & MSettings.g_Options.MemberName
                ToolStripButton1.Enabled = True

                ToolStripButton4.Enabled = True
                ToolStripButton4.ToolTipText = "Print All Member " & MSettings.g_Options.MemberName

                EditToolStripMenuItem.Enabled = True

                AddToolStripMenuItem.Enabled = True
                AddToolStripMenuItem.Text = "Add New " & MSettings.g_Options.MemberName

                ModToolStripMenuItem.Enabled = False

                DeleteToolStripMenuItem.Enabled = False

                ' Paste is offered only on the category matching what was copied: a copied member
                ' can be pasted only on the members node.
                If m_PasteReady Then
                    If m_PasteType = MSettings.g_Options.MemberName Then
                        CopyToolStripMenuItem.Text = "Paste " & MSettings.g_Options.MemberName
                        CopyToolStripMenuItem.Visible = True
                    End If
                End If

                ' When a member list view exists, a new one is built from MSettings.hTreeUser. It
                ' is wired to the modify and send handlers and added to Panel2.
                If Not (ViewListOfMembers Is Nothing) Then
                    ViewListOfMembers = New ListofMembersView(MSettings.hTreeUser)
                    ViewListOfMembers.Dock = DockStyle.Fill
                    ViewListOfMembers.Size = Panel2.Size
                    AddHandler ViewListOfMembers.ItemModify, AddressOf ViewMemberModView
                    AddHandler ViewListOfMembers.SendMessage, AddressOf SendToMemberView
                    Panel2.Controls.Add(ViewListOfMembers)
                End If

                MessageToolStripMenuItem.Enabled = True
                SendMessageButton.Enabled = True
                SendMessageButton.Text = "Send to All"

            Case MSettings.g_Options.GroupName
                ToolStripButton1.ToolTipText = "Add New " & MSettings.g_Options.GroupName
                ToolStripButton1.Enabled = True

                EditToolStripMenuItem.Enabled = True

                AddToolStripMenuItem.Enabled = True
                AddToolStripMenuItem.Text = "Add New " & MSettings.g_Options.GroupName

                ModToolStripMenuItem.Enabled = False

                DeleteToolStripMenuItem.Enabled = False
                If m_PasteReady Then
                    If m_PasteType = MSettings.g_Options.GroupName Then
                        CopyToolStripMenuItem.Text = "Paste " & MSettings.g_Options.GroupName
                        CopyToolStripMenuItem.Visible = True
                    End If
                End If

                ' The group list is handled the same way, built from MSettings.hTreeGroup, with
                ' modify and delete wired to the profile handlers.
                If Not (ViewListOfGroups Is Nothing) Then
                    ViewListOfGroups = New ListofGroupsView(MSettings.hTreeGroup)
                    ViewListOfGroups.Dock = DockStyle.Fill
                    ViewListOfGroups.Size = Panel2.Size
                    AddHandler ViewListOfGroups.ModifyItem, AddressOf ModGroupProfile
                    AddHandler ViewListOfGroups.DeleteItem, AddressOf DelGroupProfile
                    Panel2.Controls.Add(ViewListOfGroups)
                End If

            Case "Messages"
                ' The message view is shown only when one exists, and only then is button 3
                ' enabled.
                If Not (ViewInMessages Is Nothing) Then
                    ViewInMessages.Size = Panel2.Size
                    Panel2.Controls.Add(ViewInMessages)
                    ToolStripButton3.Enabled = True
                End If

            Case "Status Log"
                View_LogMessages.Size = Panel2.Size
                Panel2.Controls.Add(View_LogMessages)

            Case Else
                ' A root node that matched none of the fixed texts shows nothing and leaves every
                ' command disabled.
                If ClickNode.Parent Is Nothing Then
                    Return
                Else
                    ' The parent's text tells whether the leaf is a member or a group; any other
                    ' parent leaves all commands disabled.
                    Select Case ClickNode.Parent.Text
                        Case MSettings.g_Options.MemberName
                            ToolStripButton2.Enabled = True
                            ToolStripButton2.ToolTipText = "Modify " & MSettings.g_Options.MemberName
                            ToolStripButton3.Enabled = True
                            ToolStripButton3.ToolTipText = "Delete " & MSettings.g_Options.MemberName
                            ToolStripButton4.Enabled = True
                            ToolStripButton4.ToolTipText = "Print Member " & MSettings.g_Options.MemberName

                            EditToolStripMenuItem.Enabled = True

                            AddToolStripMenuItem.Enabled = False

                            ModToolStripMenuItem.Enabled = True
                            ModToolStripMenuItem.Text = "Modify " & MSettings.g_Options.MemberName

                            DeleteToolStripMenuItem.Enabled = True
                            DeleteToolStripMenuItem.Text = "Delete " & MSettings.g_Options.MemberName

                            CopyToolStripMenuItem.Text = "Copy " & MSettings.g_Options.MemberName

                            CopyToolStripMenuItem.Visible = True

                            ' ViewMember.Display gets the node text as its key, and the wait
                            ' cursor covers only that call.
                            Me.Cursor = Cursors.WaitCursor
                            Panel2.Controls.Add(ViewMember)
                            ViewMember.Display(ClickNode.Text)
                            Me.Cursor = Cursors.Default


                            MessageToolStripMenuItem.Enabled = True
                            SendMessageButton.Enabled = True

                            SendMessageButton.Text = "Send to Member"

                            ' Image 4 is set for both the normal and selected states the first
                            ' time a member leaf is selected, and it stays after the selection
                            ' moves on.
                            If ClickNode.ImageIndex <> 4 Then
                                ClickNode.ImageIndex = 4
                                ClickNode.SelectedImageIndex = 4
                            End If
                        Case MSettings.g_Options.GroupName
                            ToolStripButton2.Enabled = True
                            ToolStripButton2.ToolTipText = "Modify " & MSettings.g_Options.GroupName
                            ToolStripButton3.Enabled = True
                            ToolStripButton3.ToolTipText = "Delete " & MSettings.g_Options.GroupName
                            ToolStripButton4.Enabled = True
                            ToolStripButton4.ToolTipText = "Print Group " & MSettings.g_Options.GroupName
                            EditToolStripMenuItem.Enabled = True

                            AddToolStripMenuItem.Enabled = False

                            ModToolStripMenuItem.Enabled = True
                            ModToolStripMenuItem.Text = "Modify " & MSettings.g_Options.GroupName

                            DeleteToolStripMenuItem.Enabled = True
                            DeleteToolStripMenuItem.Text = "Delete " & MSettings.g_Options.GroupName

                            CopyToolStripMenuItem.Text = "Copy " & MSettings.g_Options.GroupName

                            CopyToolStripMenuItem.Visible = True

                            Me.Cursor = Cursors.WaitCursor
                            ' Group leaves mirror member leaves, passing the node text to
                            ' ViewGroup.Display and switching the send command to Send to Group.
                            Panel2.Controls.Add(ViewGroup)
                            ViewGroup.Display(ClickNode.Text)
                            Me.Cursor = Cursors.Default


                            MessageToolStripMenuItem.Enabled = True
                            SendMessageButton.Enabled = True
                            SendMessageButton.Text = "Send to Group"
                    End Select
                End If

        End Select

    End Sub

End Class
