Imports TTexter.DataBase

Public Class UserPropDlg
    Inherits System.Windows.Forms.Form

    Public Event TabPageCanceled()
    Public Event TabPageClosing()

#Region " Windows Form Designer generated code "

    Private db As AccessDBClass
    Private gUser As USER_INFO
    Private OldName As String
    Private Page As Integer = 1
    Private gPage As Integer = 0
    Private Status As MOD_LEVEL
    ''' <summary>
    ''' Slots 0 to MAX_GROUP are indexed by each group's Index. A Nothing slot means no group is loaded at
    ''' that index.
    ''' </summary>
    Private Groups(MAX_GROUP) As TTexter.DataBase.GROUP_INFO
    ''' <summary>
    ''' Matches the 190x190 PictureBox in the designer. The shorter image side is fitted to this
    ''' length.
    ''' </summary>
    Private Const PICTUREBOX_SZ As Integer = 190

    Public Sub New(ByRef dbaseptr As AccessDBClass)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        db = dbaseptr
        Status = MOD_LEVEL.EDIT_MEMBER 'Sets to update the table member

        AddHandler AddContact2Btn.Click, AddressOf AddContact2Btn_Click
        AddHandler AddContact1Btn.Click, AddressOf AddContact2Btn_Click
    End Sub

#End Region

    ''' <summary>
    ''' Opens the member stored under name.
    ''' </summary>
    Public Sub New(ByRef dbaseptr As AccessDBClass, ByVal name As String)
        Me.New(dbaseptr)
        gUser = db.GetUser(name)
    End Sub

    ''' <summary>
    ''' Opens a copy of user, to be saved as a new member.
    ''' </summary>
    Public Sub New(ByRef dbaseptr As AccessDBClass, ByVal user As USER_INFO, ByVal level As MOD_LEVEL)
        Me.New(dbaseptr)
        gUser = user
        gUser.InxID = ""
        Status = level
    End Sub

    ''' <summary>
    ''' The uType a new person is stored with: "1", a member.
    ''' </summary>
    Protected Overridable Function NewUserType() As String
        Return "1"
    End Function

    ''' <summary>
    ''' Indexes of the people in the contact boxes, in the boxes' order; the first choice is none.
    ''' </summary>
    Private ContactIDs As New List(Of String)

    ''' <summary>
    ''' Fills both emergency-contact boxes with the other people stored and selects contact1 and
    ''' contact2 (their IndexID).
    ''' </summary>
    Public Sub FillContactBox(ByVal contact1 As String, ByVal contact2 As String)
        Contact1Box.Items.Clear()
        Contact2Box.Items.Clear()
        ContactIDs.Clear()
        Contact1Box.Items.Add("")
        Contact2Box.Items.Add("")
        ContactIDs.Add("")
        Dim people As USER_INFO() = db.GetAllUsers()
        If people IsNot Nothing Then
            For Each person As USER_INFO In people
                If person.InxID <> gUser.InxID Then
                    Contact1Box.Items.Add(person.Name.FullName(True))
                    Contact2Box.Items.Add(person.Name.FullName(True))
                    ContactIDs.Add(person.InxID)
                End If
            Next
        End If
        Contact1Box.SelectedIndex = Math.Max(0, ContactIDs.IndexOf(contact1))
        Contact2Box.SelectedIndex = Math.Max(0, ContactIDs.IndexOf(contact2))
    End Sub

    Private Function ContactID(ByVal box As ComboBox) As String
        If box.SelectedIndex < 0 Then Return ""
        Return ContactIDs(box.SelectedIndex)
    End Function

    ''' <summary>
    ''' Both contact buttons: adds the contact, or modifies the one chosen in the button's box.
    ''' </summary>
    Private Sub AddContact2Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim box As ComboBox = Contact2Box
        If sender Is AddContact1Btn Then box = Contact1Box
        Dim dlg As ContactPropertyDlg
        If ContactID(box) = "" Then
            dlg = New ContactPropertyDlg(db)
        Else
            dlg = New ContactPropertyDlg(db, db.GetUserFromIndex(ContactID(box)).Name.FullName(False))
        End If
        If dlg.ShowDialog() = DialogResult.OK Then
            Dim contact1 As String = ContactID(Contact1Box)
            Dim contact2 As String = ContactID(Contact2Box)
            If box Is Contact1Box Then contact1 = dlg.GetUser().InxID Else contact2 = dlg.GetUser().InxID
            FillContactBox(contact1, contact2)
        End If
    End Sub

    ''' <summary>
    ''' Checks the boxes, copies them into the person and stores it: AddUser for a new person,
    ''' ModUser otherwise. False, with a message, keeps the dialog open.
    ''' </summary>
    Private Function SaveUserInfo() As Boolean
        Dim email, cell, phone As String
        Try
            If TextBox1.Text.Trim = "" OrElse TextBox6.Text.Trim = "" Then
                Throw New System.Exception("First and last name are required fields")
            End If
            phone = ValidatePhoneNumber(Home_Phone_Number)
            cell = ValidatePhoneNumber(Cell_Phone_Number)
            If CheckBox2.Checked Then
                cell = ValidateTextAddress(cell)
                email = TextBox2.Text.Trim
                If email <> "" Then email = ValidateEmailAddress(TextBox2)
            Else
                email = ValidateEmailAddress(TextBox2)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Return False
        End Try

        gUser.Name.FirstName = TextBox1.Text.Trim
        gUser.Name.MiddleName = TextBox9.Text.Trim
        gUser.Name.LastName = TextBox6.Text.Trim
        gUser.Name.Sufix = TextBox11.Text.Trim
        gUser.NickName = TextBox12.Text
        gUser.PlayerNumber = TextBox13.Text
        gUser.Address1 = TextBox5.Text
        gUser.Address2 = TextBox3.Text
        gUser.City = TextBox4.Text
        gUser.State = ComboBox2.Text
        gUser.Zip = TextBox8.Text
        gUser.PhoneNumber = phone
        gUser.CellPhoneNumber = cell
        gUser.Description = TextBox7.Text
        gUser.Email_Address = email
        gUser.Gender = ComboBox3.SelectedIndex
        gUser.Birthday = TextBox10.Text
        gUser.RegistrationID = TextBox14.Text
        gUser.Contact1ID = ContactID(Contact1Box)
        gUser.Contact2ID = ContactID(Contact2Box)
        gUser.Contact3Name = TextBox15.Text
        gUser.Contact3Phone = TextBox16.Text
        gUser.Text_Send = CheckBox2.Checked
        gUser.CellProvider = ""
        If TextBoxAddress.SelectedIndex > 0 Then gUser.CellProvider = TextBoxAddress.Text
        gUser.PhotoImage = PictureBox1.Image
        gUser.Groups = GetUserGroup()

        Dim result As Integer
        If gUser.InxID = "" Then
            gUser.uType = NewUserType()
            result = db.AddUser(gUser)
        Else
            result = db.ModUser(gUser)
        End If
        If result < 1 Then
            MsgBox("The member could not be stored: " & db.GetErrorMsg(), MsgBoxStyle.Critical)
            Return False
        End If
        Return True
    End Function

    Public Function GetUser() As USER_INFO
        Return gUser
    End Function

    Private Sub UserPropDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim index As Integer
        ' With no user set, a blank record is created and the fields keep their designer defaults.
        ' The provider, group and contact lists are filled in both cases.
        If gUser Is Nothing Then
            gUser = New USER_INFO
        Else
            Me.TextBox1.Text = gUser.Name.FirstName
            Me.TextBox9.Text = gUser.Name.MiddleName
            Me.TextBox6.Text = gUser.Name.LastName
            Me.TextBox11.Text = gUser.Name.Sufix

            Me.TextBox12.Text = gUser.NickName ' player nick name
            Me.TextBox13.Text = gUser.PlayerNumber ' player number
            Me.TextBox5.Text = gUser.Address1 ' player address
            Me.TextBox3.Text = gUser.Address2 '
            Me.TextBox4.Text = gUser.City ' string of city
            index = ComboBox2.FindStringExact(gUser.State)
            If index > -1 Then
                ComboBox2.SelectedIndex = index
            End If
            Me.TextBox8.Text = gUser.Zip
            Me.Home_Phone_Number.Text = gUser.PhoneNumber
            Me.Cell_Phone_Number.Text = gUser.CellPhoneNumber
            Me.TextBox7.Text = gUser.Description
            Me.TextBox2.Enabled = True
            Me.TextBox2.Text = gUser.Email_Address

            ' A Gender of -1 leaves the box unselected; otherwise it indexes NA, MALE, FEMALE.
            If gUser.Gender > -1 Then
                ComboBox3.SelectedIndex = gUser.Gender
            End If
            Me.TextBox10.Text = gUser.Birthday
            Me.TextBox14.Text = gUser.RegistrationID
            Me.TextBox15.Text = gUser.Contact3Name
            Me.TextBox16.Text = gUser.Contact3Phone

            Me.CheckBox2.Checked = gUser.Text_Send
            ' The provider box starts disabled in the designer and is enabled here only when
            ' texting is on.
            If Me.CheckBox2.Checked Then
                Me.TextBoxAddress.Enabled = True
            End If
            If Not (gUser.PhotoImage Is Nothing) Then
                PictureBox1.SuspendLayout()
                PictureBox1.Image = gUser.PhotoImage

                'Scale the image as needed
                If (PictureBox1.Image.Height > PictureBox1.Image.Width) Then
                    ' Taller than wide: the width stays 190 and the height grows by the ratio. A
                    ' 200x300 image gives factor 1.5 and a 190x285 box. A square image matches
                    ' neither branch, so the box keeps its current size.
                    Dim factor As Double = PictureBox1.Image.Height / PictureBox1.Image.Width

                    'Set the picture size
                    PictureBox1.Width = PICTUREBOX_SZ
                    PictureBox1.Height = CInt(PICTUREBOX_SZ * factor)
                ElseIf (PictureBox1.Image.Width > PictureBox1.Image.Height) Then
                    ' Wider than tall: a 400x300 image gives factor 1.333 and a 253x190 box after
                    ' CInt rounding.
                    Dim factor As Double = PictureBox1.Image.Width / PictureBox1.Image.Height

                    'Set the picture size
                    PictureBox1.Width = CInt(PICTUREBOX_SZ * factor)
                    PictureBox1.Height = PICTUREBOX_SZ
                End If
                Me.PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage

                PictureBox1.ResumeLayout()
            End If
        End If
        FillTextAddress(gUser.CellProvider)
        FillGroupList() 'calls the db routine and sees if any groups exist
        FillContactBox(gUser.Contact1ID, gUser.Contact2ID)

    End Sub


    Public Function GetUserGroup() As Byte()
        ' Returns MAX_GROUP + 1 flags indexed by group Index, with 1 for each group in the member list. Items
        ' without a tag are skipped.
        Dim gUserIndex(MAX_GROUP) As Byte
        Dim item As ListViewItem
        Dim gInfo As GROUP_INFO

        For Each item In UsersList.Items
            gInfo = CType(item.Tag, GROUP_INFO)

            If Not (gInfo Is Nothing) Then
                gUserIndex(gInfo.Index) = 1
            End If
        Next

        Return gUserIndex
    End Function

    Public Sub FillGroupList()
        Dim gList As GROUP_INFO()
        Dim index As Integer
        Dim item As ListViewItem
        Dim gInfo As GROUP_INFO

        gList = db.GetAllGroups()

        If Not (gList Is Nothing) Then
            If gList.Length > 0 Then
                For Each gInfo In gList
                    index = gInfo.Index
                    ' A slot already filled is skipped, so a group index returned twice is listed
                    ' once. The index must lie in 0 to 50 or the array access throws.
                    If Groups(index) Is Nothing Then
                        Groups(index) = New GROUP_INFO
                        Groups(index).Name = gInfo.Name
                        Groups(index).Index = index

                        item = New ListViewItem(Groups(index).Name)
                        item.Tag = Groups(index)    'tag the item so we know later what to edit...
                        ' Groups the member belongs to go to the right-hand list and all others to
                        ' the left, so each loaded group is placed in one list.
                        If gUser.Groups(index) = 1 Then
                            'member of group
                            UsersList.Items.Add(item)
                        Else
                            GroupsList.Items.Add(item)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    Public Sub FillTextAddress(ByRef url As String)
        Dim options() As OPTION_INFO
        Dim addr As OPTION_INFO
        Dim index As Integer        'sets itelm index to text
        options = db.GetAllOptions("TextServices")
        TextBoxAddress.Items.Clear()

        ' "New Provider" always takes index 0, ahead of the stored providers.
        TextBoxAddress.Items.Add("New Provider")
        If Not (options Is Nothing) Then
            If options.Length > 0 Then

                For Each addr In options
                    ' Names are shown in upper case but compared to url in their original case, so
                    ' a provider is selected only on an exact-case match.
                    index = TextBoxAddress.Items.Add(addr.Type.ToUpper)
                    If addr.Type = url Then
                        TextBoxAddress.SelectedIndex = index    'sets combobox index to our text
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub AddBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBtn.Click
        Dim item, newItem As ListViewItem


        For Each item In GroupsList.SelectedItems

            ' A ListViewItem can belong to only one ListView, so a copy with the same tag is added
            ' and the original removed.
            newItem = New ListViewItem(item.Text)
            newItem.Tag = item.Tag
            UsersList.Items.Add(newItem)
            GroupsList.Items.Remove(item)
        Next
    End Sub

    Private Sub DelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelBtn.Click
        Dim item, newItem As ListViewItem


        For Each item In UsersList.SelectedItems

            newItem = New ListViewItem(item.Text)
            newItem.Tag = item.Tag
            GroupsList.Items.Add(newItem)
            UsersList.Items.Remove(item)
        Next
    End Sub


    Private Sub GroupsList_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles GroupsList.AfterLabelEdit
        Dim index As Integer
        Dim item As ListViewItem
        Dim gInfo As GROUP_INFO

        index = e.Item
        item = GroupsList.Items.Item(index)
        'if the new name has been nullified, then the user
        'is asking for us to put the old text back...
        'otherwise we will replace the new text
        If (e.Label Is Nothing) Then
            'the user canceled, lets put the old text back
            item.BeginEdit()
        Else
            ' The tag is the shared Groups entry set by FillGroupList or AddGroupMenu_Click.
            gInfo = CType(item.Tag, GROUP_INFO) ' try to put a group to cycle thru
            'check to see if new group name has a space in it, this would crash our update sql
            If InStr(e.Label, " ", CompareMethod.Text) Then
                'just notifiy the user and return them
                MessageBox.Show("Group Name Cannot have a Space", "", MessageBoxButtons.OK)
                e.CancelEdit = True
                item.BeginEdit()
            Else
                'check if this is the default entry coming from the add group dialog
                If e.Label = "New Group" Then
                    MessageBox.Show("Must enter a valid Group Name", "", MessageBoxButtons.OK)
                    e.CancelEdit = True
                    item.BeginEdit()
                Else
                    'the name was changed, update our storage and 
                    'also check if we need to update the tag for its 
                    'future use....
                    ' check if the group exists and if it does tell the user to use the other edit
                    Dim i As Integer
                    For i = 0 To Groups.Length - 1

                        If Not (Groups(i) Is Nothing) Then
                            ' The comparison ignores case and covers every loaded group, this
                            ' item's own included. Changing only the case of a name is therefore
                            ' also rejected.
                            If StrComp(Groups(i).Name, e.Label, CompareMethod.Text) = 0 Then
                                MessageBox.Show("Group Name must be unique", "", MessageBoxButtons.OK)
                                e.CancelEdit = True
                                item.BeginEdit()
                                Exit Sub
                            End If
                        End If
                    Next

                    ' String = Nothing is also true for an empty name, so a group with no name is
                    ' added as new rather than modified. gInfo is the same object held in Groups,
                    ' so the new name is seen by later uniqueness checks.
                    If gInfo.Name = Nothing Then
                        'we have to add a new group to the database then
                        'Modify our group name with the new name tack on the end
                        gInfo.Name = e.Label
                        db.AddGroup(gInfo)
                    Else 'we have to modify an existing group
                        gInfo.Name = e.Label
                        db.ModGroup(gInfo)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub OK_Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Btn.Click

        'Update the new user information if this is an editing sesssoin
        If Not (SaveUserInfo()) Then
            ' A False from SaveUserInfo leaves the dialog open so the entry can be corrected.
            Return
        End If

        'Close the window
        DialogResult = DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Any text containing both a "." and an "@" anywhere passes. An empty box throws.
    ''' </summary>
    Private Function ValidateEmailAddress(ByVal txt As TextBox) As String

        If (txt.TextLength = 0) Then
            Throw New System.Exception("Email address is a required field")
        End If

        'Else Must be valid
        If ((txt.Text.IndexOf(".") = -1) Or (txt.Text.IndexOf("@") = -1)) Then
            Throw New System.Exception("E-mail address must be in a valid e-mail address format." & vbCr & "For example 'someone@yourcompany.example'")
        End If

        Return txt.Text 'end of validating email numbers
    End Function

    Private Function ValidateTextAddress(ByVal txt As String) As String
        Dim txt_sub() As String

        If (txt.Length = 0) Then
            Throw New System.Exception("Text address is a required field")
        End If

        'Else Must be valid
        txt = txt.Replace("-", "")  'strip out all "-"
        ' Only the part before the first "@" is checked. Once dashes are gone it must be numeric
        ' and exactly 10 characters, so "555-555-0100@host" passes as "5555550100@host". The
        ' returned string keeps the part after the "@".
        txt_sub = txt.Split("@"c) 'strip out best text following the @ sign
        If (Not IsNumeric(txt_sub(0)) Or txt_sub(0).Length < 10 Or txt_sub(0).Length > 10) Then
            Throw New System.Exception("Text address must contain the 10 digit Phone / Pager number @Your Service Text Messenger address." & vbCr & "For example '5555550100'")
        End If

        Return txt  'end of text address verification
    End Function

    Private Function ValidatePhoneNumber(ByRef TxtBox As TextBox) As String
        Dim pnumber As String
        ' An empty box is allowed and yields "", so a phone number can be left blank.
        If TxtBox.Text.Length = 0 Then
            Return ""
        End If


        'Else Must be valid
        pnumber = TxtBox.Text.Replace("-", "")
        ' Dashes are removed first, so "312-456-7890" (13 characters, the box's MaxLength) becomes
        ' "3124567890". The result must be numeric and exactly 10 characters.
        If (Not IsNumeric(pnumber) Or pnumber.Length < 10 Or pnumber.Length > 10) Then
            Throw New System.Exception(TxtBox.Name & " must contain a valid 10 digit Phone Number " & vbCr & "For example '3124567890'")
        End If

        Return pnumber 'end of phone number verification  
    End Function

    Private Sub TabPage3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage3.Click
        gPage = TabControl1.TabPages.Count - 1
        OK_Btn.Text = "Save"
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        gPage = TabControl1.SelectedIndex
        ' The last tab is Emergency, and reaching it labels the OK button "Save".
        If TabControl1.SelectedIndex = TabControl1.TabPages.Count - 1 Then
            OK_Btn.Text = "Save"
        End If
    End Sub


    ''' <summary>
    ''' The provider box and its add button are enabled and disabled together with texting.
    ''' </summary>
    Private Sub CheckBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.Click
        If CheckBox2.Checked = True Then
            TextBoxAddress.Enabled = True
            Button1.Enabled = True
        Else
            TextBoxAddress.Enabled = False
            Button1.Enabled = False
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dialog As DlgDBOptions = New DlgDBOptions(db, "TextServices", TextBoxAddress.Text)
        dialog.Text = "Service Providers for Text Messageing Service"
        dialog.Label1.Text = "Provider"
        dialog.Label2.Text = "URL"


        If dialog.ShowDialog() = DialogResult.OK Then
            ' Refills the list and selects the provider returned by the options dialog.
            FillTextAddress(dialog.m_Option.Type) 'updates the ddl box for text messengers
        End If
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim openDialog As New OpenFileDialog
        openDialog.Multiselect = False


        openDialog.Filter = "All Image Formats (*.bmp;*.jpg;*.jpeg;*.gif;*.tif)|*.bmp;*.jpg;*.jpeg;*.gif;*.tif|Bitmaps (*.bmp)|*.bmp|GIFs (*.gif)|*.gif|JPEGs (*.jpg)|*.jpg;*.jpeg|TIFs (*.tif)|*.tif"
        openDialog.FilterIndex = 1

        If openDialog.ShowDialog() = DialogResult.OK Then

            PictureBox1.Image = Image.FromFile(openDialog.FileName)

            'Scale the image as needed
            If (PictureBox1.Image.Height > PictureBox1.Image.Width) Then
                ' Same scaling as on load. The shorter side is fixed at 190 and the longer side
                ' keeps the image's ratio.
                Dim factor As Double = PictureBox1.Image.Height / PictureBox1.Image.Width

                'Set the picture size
                PictureBox1.Width = PICTUREBOX_SZ
                PictureBox1.Height = CInt(PICTUREBOX_SZ * factor)
            ElseIf (PictureBox1.Image.Width > PictureBox1.Image.Height) Then
                Dim factor As Double = PictureBox1.Image.Width / PictureBox1.Image.Height

                'Set the picture size
                PictureBox1.Width = CInt(PICTUREBOX_SZ * factor)
                PictureBox1.Height = PICTUREBOX_SZ
            End If

            PictureBox1.SizeMode = PictureBoxSizeMode.StretchImage
        End If
    End Sub


    Private Sub TextBoxAddress_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBoxAddress.KeyUp
        If e.KeyCode = Keys.Delete Then
            ' Asks for confirmation before deleting the provider currently shown.
            If MessageBox.Show("Delete Cell Provider " & TextBoxAddress.Text & " ?", "", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                db.DelOption("TextServices", Me.TextBoxAddress.Text)
                ' Refilling with " " selects nothing unless a provider's type is exactly " ".
                FillTextAddress(" ")
            End If
        End If
    End Sub

    Private Sub AddGroupMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddGroupMenu.Click
        'enable the groupdialog to show mod
        Dim dialog As GroupAddUsers = New GroupAddUsers(db)
        Dim gInfo As GROUP_INFO
        Dim item As ListViewItem

        'use the groupAdduser to add a group
        If dialog.ShowDialog = DialogResult.OK Then
            'put info in the db
            gInfo = dialog.GetGroup
            If Not (gInfo Is Nothing) Then

                'update the groups so the user can add new members
                Groups(gInfo.Index) = New GROUP_INFO()
                Groups(gInfo.Index).Index = gInfo.Index
                Groups(gInfo.Index).Name = gInfo.Name
                Groups(gInfo.Index).Description = gInfo.Description

                'add the item
                item = GroupsList.Items.Add(gInfo.Name)
                item.Tag = Groups(gInfo.Index)
            End If

        End If
    End Sub

    Private Sub ModGroupMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModGroupMenu.Click
        'get an object then give the object to the groupadd users window
        Dim items As Integer = GroupsList.SelectedItems.Count
        Dim item As ListViewItem
        ' Acts only when exactly one group is selected, so the loop runs once.
        If items = 1 Then

            For Each item In GroupsList.SelectedItems
                Dim dialog As GroupAddUsers = New GroupAddUsers(db, item.Text)
                Dim gInfo As GROUP_INFO

                If dialog.ShowDialog = DialogResult.OK Then
                    gInfo = dialog.GetGroup

                    If Not (gInfo Is Nothing) Then

                        'reassign the group
                        Groups(gInfo.Index) = gInfo
                        item.Text = gInfo.Name ' reassign the name to show later
                        item.Tag = gInfo ' reassign the object tag to the listview item

                    End If


                End If
            Next
        End If
    End Sub


    Private Sub DelGroupMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelGroupMenu.Click
        Dim items As Integer = GroupsList.SelectedItems.Count
        Dim item As ListViewItem
        Dim gInfo As GROUP_INFO
        Dim gMask() As Byte
        Dim i As Integer

        ' Only groups in the left list can be deleted here, because only GroupsList carries the
        ' context menu.
        If items = 1 Then

            For Each item In GroupsList.SelectedItems
                gInfo = CType(item.Tag, GROUP_INFO)
                db.DelGroup(gInfo) 'delete the group

                ' Build the mask for RemoveGroupFromUsers: slots 0 to 49 become 1, then the
                ' deleted group's slot is cleared to 0.
                gMask = New Byte(MAX_GROUP) {}
                For i = 0 To 49
                    gMask(i) = 1
                Next i

                gMask(gInfo.Index) = 0

                db.RemoveGroupFromUsers(gMask) ' takes the group info out of the db for all users
                Groups(gInfo.Index) = Nothing ' gets rid of the group object
                GroupsList.Items.Remove(item)
            Next
        End If
    End Sub


End Class
