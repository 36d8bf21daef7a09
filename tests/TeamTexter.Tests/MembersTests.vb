Imports System.Windows.Forms
Imports TeamTexter

''' <summary>
''' Every test here uses surnames no other test uses, so members and groups another test left in the
''' database neither satisfy nor break its assertions.
''' </summary>
<Collection("MainWindow"), Trait("Part", "MainWindow")>
Public Class MembersTests
    Private ReadOnly w As MainWindow

    Public Sub New(window As MainWindow)
        w = window
    End Sub

    ''' <summary>
    ''' Fills the member dialog as a user does and presses OK.
    ''' </summary>
    Friend Shared Sub FillMember(f As Form, first As String, last As String, email As String)
        ' Pressing OK is where the dialog checks the entries; the refused-address test wraps this
        ' call in MessageBoxesDuring to collect the box that a bad address raises.
        Find(Of TextBox)(f, "TextBox1").Text = first
        Find(Of TextBox)(f, "TextBox6").Text = last
        Find(Of TextBox)(f, "TextBox2").Text = email
        Click(f, "OK_Btn")
    End Sub

    ''' <summary>
    ''' Edit > Add on the members root, the member dialog answered by fill.
    ''' </summary>
    Friend Shared Sub AddMember(w As MainWindow, fill As Action(Of Form))
        ' Add acts on whichever root is selected, so the members root must be selected before the
        ' menu item is clicked; AddGroup does the same with Groups.
        w.SelectNode("Name")
        ' Only a UserPropDlg is handed to fill; this callback leaves any other form shown during
        ' the click untouched.
        w.Run(Sub() AnswerDialogs(Sub() w.Form.AddToolStripMenuItem.PerformClick(),
                                  Sub(f) If TypeOf f Is UserPropDlg Then fill(f)))
    End Sub

    Private Function MemberNodes() As String()
        ' Texts come from the nodes directly under MSettings.hTreeUser, which the tests expect as
        ' "Last, First", e.g. "Able, Ann" for first name Ann and last name Able.
        Return w.Run(Function() MSettings.hTreeUser.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
    End Function

    ''' <summary>
    ''' Edit > Add on the groups root: the group dialog makes the group with these members.
    ''' </summary>
    Private Function AddGroup(name As String, ParamArray members() As String) As TTexter.DataBase.GROUP_INFO
        w.SelectNode("Groups")
        w.Run(Sub() AnswerDialogs(Sub() w.Form.AddToolStripMenuItem.PerformClick(),
                                  Sub(f)
                                      If TypeOf f Is GroupAddUsers Then
                                          Find(Of TextBox)(f, "TextBox1").Text = name
                                          ' An item is selected exactly when its text is among
                                          ' members, so an empty members list leaves every item
                                          ' unselected and makes an empty group, as U12 is made.
                                          For Each item As ListViewItem In Find(Of ListView)(f, "GroupsList").Items
                                              item.Selected = members.Contains(item.Text)
                                          Next
                                          ' The selection is made before AddBtn, and AddBtn is
                                          ' pressed before BtnSave, in the order a user follows in
                                          ' the dialog.
                                          Click(f, "AddBtn")
                                          Click(f, "BtnSave")
                                      End If
                                  End Sub))
        ' The group is read back after the dialog has closed; its Index is what the tests use to
        ' look up a member's flag in Groups.
        Return w.Db.GetGroup(name)
    End Function

    ''' <summary>
    ''' Drops the member's tree node onto the group's, as a drag in the tree does.
    ''' </summary>
    Private Sub DragOnto(member As String, group As String)
        w.Run(Sub()
                  ' First throws when no node has the given text, so the member and the group must
                  ' already be in their trees.
                  Dim node As TreeNode = MSettings.hTreeUser.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = member)
                  Dim target As TreeNode = MSettings.hTreeGroup.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = group)
                  ' The drop point is two pixels inside the target node's bounds and is turned
                  ' into screen coordinates, since the X and Y of DragEventArgs are screen
                  ' coordinates.
                  Dim at As Drawing.Point = w.Form.TreeView1.PointToScreen(New Drawing.Point(target.Bounds.X + 2, target.Bounds.Y + 2))
                  ' The handler is called directly with the member's node wrapped in a DataObject,
                  ' no key state, and Move as both the allowed and the chosen effect.
                  Priv(w.Form, "TreeView1_DragDrop", w.Form.TreeView1, New DragEventArgs(New DataObject(node), 0, at.X, at.Y, DragDropEffects.Move, DragDropEffects.Move))
              End Sub)
    End Sub

    <Fact>
    Public Sub AddedMemberIsStoredAndShownAndABadAddressIsRefused()
        ' Message box texts shown while the bad address is entered are gathered here; exactly one
        ' is expected, and Cancel then closes the dialog so nothing is stored.
        Dim refused As New List(Of String)
        AddMember(w, Sub(f)
                         refused.AddRange(MessageBoxesDuring(Sub() FillMember(f, "Ann", "Able", "not-an-address")))
                         Click(f, "CancelBtn")
                     End Sub)
        Assert.Single(refused)
        ' Members are looked up by "First Last", while the tree shows "Last, First".
        Assert.Null(w.Db.GetUser("Ann Able"))

        AddMember(w, Sub(f) FillMember(f, "Ann", "Able", "ann@example.org"))
        Assert.Equal("ann@example.org", w.Db.GetUser("Ann Able").Email_Address)
        Assert.Contains("Able, Ann", MemberNodes())
        w.SelectNode("Name")
        Assert.Contains("Able, Ann", w.Run(Function() w.Form.ViewListOfMembers.ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()))
    End Sub

    <Fact>
    Public Sub ModifyRenameAndDeleteAMember()
        AddMember(w, Sub(f) FillMember(f, "Bob", "Baker", "bob@example.org"))
        w.SelectNode("Name", "Baker, Bob")
        ' Modify opens UserPropDlg for the selected member; only TextBox4 is changed, and its text
        ' must end up as the member's City.
        w.Run(Sub() AnswerDialogs(Sub() w.Form.ModToolStripMenuItem.PerformClick(),
                                  Sub(f)
                                      If TypeOf f Is UserPropDlg Then
                                          Find(Of TextBox)(f, "TextBox4").Text = "Springfield"
                                          Click(f, "OK_Btn")
                                      End If
                                  End Sub))
        Assert.Equal("Springfield", w.Db.GetUser("Bob Baker").City)

        w.Run(Sub()
                  Dim node As TreeNode = w.Form.TreeView1.SelectedNode
                  ' The label-edit handler is called directly with the new label; the record must
                  ' move from the "Bob Baker" key to "Robert Baker" and keep its City.
                  Priv(w.Form, "TreeView1_AfterLabelEdit", w.Form.TreeView1, New NodeLabelEditEventArgs(node, "Robert Baker"))
              End Sub)
        Assert.Null(w.Db.GetUser("Bob Baker"))
        Assert.Equal("Springfield", w.Db.GetUser("Robert Baker").City)

        ' Any message box raised by Delete is taken by MessageBoxesDuring and its texts are not
        ' checked; the member must then be gone from both the database and the tree.
        w.Run(Sub() MessageBoxesDuring(Sub() w.Form.DeleteToolStripMenuItem.PerformClick()))
        Assert.Null(w.Db.GetUser("Robert Baker"))
        Assert.DoesNotContain(MemberNodes(), Function(n) n.Contains("Baker"))
    End Sub

    <Fact>
    Public Sub PasteMakesANewMemberFromACopy()
        AddMember(w, Sub(f) FillMember(f, "Cal", "Cole", "cole@example.org"))
        w.SelectNode("Name", "Cole, Cal")
        ' Copy with a member selected takes that member; Copy again with the root selected acts as
        ' paste and opens UserPropDlg filled from the copy.
        w.Run(Sub() w.Form.CopyToolStripMenuItem.PerformClick())
        w.SelectNode("Name")
        w.Run(Sub() AnswerDialogs(Sub() w.Form.CopyToolStripMenuItem.PerformClick(),
                                  Sub(f)
                                      If TypeOf f Is UserPropDlg Then
                                          ' Only the first name changes, so the last name and
                                          ' address of the new record come from Cal Cole, and his
                                          ' own record stays.
                                          Find(Of TextBox)(f, "TextBox1").Text = "Cora"
                                          Click(f, "OK_Btn")
                                      End If
                                  End Sub))
        Assert.Equal("cole@example.org", w.Db.GetUser("Cora Cole").Email_Address)
        Assert.NotNull(w.Db.GetUser("Cal Cole"))
        Assert.Contains("Cole, Cora", MemberNodes())
    End Sub

    <Fact>
    Public Sub GroupWithMembersIsStoredShownRenamedAndJoinedByDragging()
        AddMember(w, Sub(f) FillMember(f, "Dan", "Dunn", "dan@example.org"))
        AddMember(w, Sub(f) FillMember(f, "Dee", "Dunn", "dee@example.org"))
        AddMember(w, Sub(f) FillMember(f, "Eve", "Dunn", "eve@example.org"))
        ' Dan and Dee are selected in the group dialog and Eve is not, giving flags of 1 and 0 at
        ' the group's Index.
        Dim group As TTexter.DataBase.GROUP_INFO = AddGroup("DUNNS", "Dunn, Dan", "Dunn, Dee")
        Assert.Equal(1, w.Db.GetUser("Dan Dunn").Groups(group.Index))
        Assert.Equal(0, w.Db.GetUser("Eve Dunn").Groups(group.Index))

        w.SelectNode("Groups", "DUNNS")
        ' The order of the group panel's list is not asserted, so the texts are sorted before
        ' comparing; Single also requires exactly one ViewGroupPanel in Panel2.
        Assert.Equal(New String() {"Dunn, Dan", "Dunn, Dee"},
                     w.Run(Function() w.Form.Panel2.Controls.OfType(Of ViewGroupPanel)().Single().ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).OrderBy(Function(t) t).ToArray()))
        w.SelectNode("Name", "Dunn, Dee")
        Assert.Equal("DUNNS", w.Run(Function() w.Form.Panel2.Controls.OfType(Of ViewMemberPanel)().Single().L_Groups.Items(0).Text))

        DragOnto("Dunn, Eve", "DUNNS")
        Assert.Equal(1, w.Db.GetUser("Eve Dunn").Groups(group.Index))
        ' A drag is judged by the node dragged, not the one selected: a group's node starts none.
        w.Run(Sub()
                  ' Clearing the selection leaves the dragged node as the handler's only input;
                  ' nothing is asserted afterwards, so this step passes when the handler returns.
                  w.Form.TreeView1.SelectedNode = Nothing
                  Dim groupNode As TreeNode = MSettings.hTreeGroup.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "DUNNS")
                  Priv(w.Form, "TreeView1_ItemDrag", w.Form.TreeView1, New ItemDragEventArgs(MouseButtons.Left, groupNode))
              End Sub)

        w.SelectNode("Groups", "DUNNS")
        ' A group is renamed through the same label-edit handler as a member and must then be
        ' stored under the new name only.
        w.Run(Sub() Priv(w.Form, "TreeView1_AfterLabelEdit", w.Form.TreeView1, New NodeLabelEditEventArgs(w.Form.TreeView1.SelectedNode, "DUNN_FAMILY")))
        Assert.NotNull(w.Db.GetGroup("DUNN_FAMILY"))
        Assert.Null(w.Db.GetGroup("DUNNS"))

        ' The group dialog for a group that is gone opens as a new group.
        Dim boxes As List(Of String) = w.Run(Function() MessageBoxesDuring(
            Sub()
                ' The dialog is built for a name the database does not hold; showing it must raise
                ' one "Group Not Found?" box and leave TextBox1 empty.
                Using dlg As New GroupAddUsers(w.Db, "GONE")
                    dlg.Show()
                    Assert.Equal("", Find(Of TextBox)(dlg, "TextBox1").Text)
                End Using
            End Sub))
        Assert.Equal(New String() {"Group Not Found?"}, boxes)
    End Sub

    <Fact>
    Public Sub RenameAndDragKeepTheGroupsJoinedInTheGroupDialog()
        AddMember(w, Sub(f) FillMember(f, "Gil", "Grant", "gil@example.org"))
        AddMember(w, Sub(f) FillMember(f, "Hal", "Grant", "hal@example.org"))
        ' U12 starts empty and KEEPERS holds both Grants, so each Grant ends with flags at two
        ' different Index values.
        Dim u12 As TTexter.DataBase.GROUP_INFO = AddGroup("U12")
        Dim keepers As TTexter.DataBase.GROUP_INFO = AddGroup("KEEPERS", "Grant, Gil", "Grant, Hal")
        w.SelectNode("Name", "Grant, Gil")
        ' Renaming Gil must carry his KEEPERS flag over to the record stored as "Gilbert Grant".
        w.Run(Sub() Priv(w.Form, "TreeView1_AfterLabelEdit", w.Form.TreeView1, New NodeLabelEditEventArgs(w.Form.TreeView1.SelectedNode, "Gilbert Grant")))
        Assert.Equal(1, w.Db.GetUser("Gilbert Grant").Groups(keepers.Index))
        ' Joining U12 by dragging must add a flag without clearing the one Hal already has for
        ' KEEPERS.
        DragOnto("Grant, Hal", "U12")
        Assert.Equal(1, w.Db.GetUser("Hal Grant").Groups(keepers.Index))
        Assert.Equal(1, w.Db.GetUser("Hal Grant").Groups(u12.Index))
    End Sub

    <Fact>
    Public Sub TextServiceAddedInItsDialogIsOfferedInTheMemberDialog()
        Dim offered As String() = Nothing
        AddMember(w, Sub(f)
                         ' Setting Checked from code raises CheckedChanged but not Click, so the
                         ' Click handler is called directly.
                         Find(Of CheckBox)(f, "CheckBox2").Checked = True
                         Priv(f, "CheckBox2_Click", Nothing, EventArgs.Empty)
                         ' Button1 opens DlgDBOptions, which is filled with a provider name and a
                         ' host and closed with OK.
                         AnswerDialogs(Sub() Click(f, "Button1"),
                                       Sub(o)
                                           If TypeOf o Is DlgDBOptions Then
                                               Find(Of TextBox)(o, "TextBox1").Text = "Carrier"
                                               Find(Of TextBox)(o, "TextBox2").Text = "txt.example.com"
                                               Click(o, "OK_Button")
                                           End If
                                       End Sub)
                         ' Items are read before Cancel closes the member dialog; the name typed
                         ' as "Carrier" is offered as "CARRIER".
                         offered = Find(Of ComboBox)(f, "TextBoxAddress").Items.Cast(Of Object)().Select(Function(i) CStr(i)).ToArray()
                         ' Cancelling drops the member but not the text service, which its own
                         ' dialog has already stored.
                         Click(f, "CancelBtn")
                     End Sub)
        Assert.Contains("CARRIER", offered)
        ' The option is found under category TextServices with the upper-case name as its type,
        ' and Parm1 holds the host.
        Assert.Equal("txt.example.com", w.Db.GetOption("TextServices", "CARRIER").Parm1)

        ' Another provider edited to the same name is refused.
        w.Db.AddOption(New TTexter.DataBase.OPTION_INFO With {.Category = "TextServices", .Type = "OTHERCO", .Parm1 = "sms.example.com", .Description = ""})
        ' OTHERCO is opened in DlgDBOptions and renamed to Carrier; exactly one box must appear,
        ' and neither option may change.
        Dim boxes As List(Of String) = w.Run(Function() MessageBoxesDuring(
            Sub()
                Using dlg As New DlgDBOptions(w.Db, "TextServices", "OTHERCO")
                    dlg.Show()
                    Find(Of TextBox)(dlg, "TextBox1").Text = "Carrier"
                    Click(dlg, "OK_Button")
                End Using
            End Sub))
        Assert.Single(boxes)
        Assert.Equal("txt.example.com", w.Db.GetOption("TextServices", "CARRIER").Parm1)
        Assert.NotNull(w.Db.GetOption("TextServices", "OTHERCO"))
    End Sub
End Class
