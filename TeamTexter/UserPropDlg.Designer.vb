<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserPropDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.OK_Btn = New System.Windows.Forms.Button
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.AddContact2Btn = New System.Windows.Forms.Button
        Me.AddContact1Btn = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TextBox16 = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.TextBox15 = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.Contact2Box = New System.Windows.Forms.ComboBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Contact1Box = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.UsersList = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.GroupsList = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddGroupMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.ModGroupMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.DelGroupMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.DelBtn = New System.Windows.Forms.Button
        Me.AddBtn = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBoxAddress = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.Home_Phone_Number = New System.Windows.Forms.TextBox
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.Cell_Phone_Number = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TextBox14 = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.TextBox13 = New System.Windows.Forms.TextBox
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.OK_Btn)
        Me.Panel1.Controls.Add(Me.CancelBtn)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 340)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(390, 43)
        Me.Panel1.TabIndex = 5
        '
        'OK_Btn
        '
        Me.OK_Btn.Location = New System.Drawing.Point(225, 6)
        Me.OK_Btn.Name = "OK_Btn"
        Me.OK_Btn.Size = New System.Drawing.Size(75, 32)
        Me.OK_Btn.TabIndex = 17
        Me.OK_Btn.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.OK_Btn, "Proceed to next screen")
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(306, 6)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 32)
        Me.CancelBtn.TabIndex = 31
        Me.CancelBtn.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.CancelBtn, "Cancel this entry")
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.AddContact2Btn)
        Me.TabPage2.Controls.Add(Me.AddContact1Btn)
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.Contact2Box)
        Me.TabPage2.Controls.Add(Me.Label23)
        Me.TabPage2.Controls.Add(Me.Contact1Box)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(382, 357)
        Me.TabPage2.TabIndex = 3
        Me.TabPage2.Text = "Emergency"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'AddContact2Btn
        '
        Me.AddContact2Btn.Location = New System.Drawing.Point(204, 83)
        Me.AddContact2Btn.Name = "AddContact2Btn"
        Me.AddContact2Btn.Size = New System.Drawing.Size(104, 23)
        Me.AddContact2Btn.TabIndex = 93
        Me.AddContact2Btn.TabStop = False
        Me.AddContact2Btn.Text = "Add/Modify Profile"
        Me.ToolTip1.SetToolTip(Me.AddContact2Btn, "Update Information for Contact 2 property")
        '
        'AddContact1Btn
        '
        Me.AddContact1Btn.Location = New System.Drawing.Point(204, 32)
        Me.AddContact1Btn.Name = "AddContact1Btn"
        Me.AddContact1Btn.Size = New System.Drawing.Size(104, 23)
        Me.AddContact1Btn.TabIndex = 92
        Me.AddContact1Btn.TabStop = False
        Me.AddContact1Btn.Text = "Add/Modify Profile"
        Me.ToolTip1.SetToolTip(Me.AddContact1Btn, "Update Information for Contact 1 property")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TextBox16)
        Me.GroupBox2.Controls.Add(Me.Label25)
        Me.GroupBox2.Controls.Add(Me.TextBox15)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 129)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(187, 73)
        Me.GroupBox2.TabIndex = 91
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Contact 3"
        '
        'TextBox16
        '
        Me.TextBox16.Location = New System.Drawing.Point(46, 48)
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New System.Drawing.Size(135, 20)
        Me.TextBox16.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.TextBox16, "This is a phone number to contact in case there is an emergency")
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(6, 50)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(42, 16)
        Me.Label25.TabIndex = 93
        Me.Label25.Text = "Phone"
        '
        'TextBox15
        '
        Me.TextBox15.Location = New System.Drawing.Point(46, 20)
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New System.Drawing.Size(135, 20)
        Me.TextBox15.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TextBox15, "This is a name of a person that can be contacted if the other two contacts can't " & _
                "be contacted ")
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(6, 21)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(42, 16)
        Me.Label24.TabIndex = 91
        Me.Label24.Text = "Name"
        '
        'Contact2Box
        '
        Me.Contact2Box.FormattingEnabled = True
        Me.Contact2Box.Location = New System.Drawing.Point(11, 85)
        Me.Contact2Box.Name = "Contact2Box"
        Me.Contact2Box.Size = New System.Drawing.Size(187, 21)
        Me.Contact2Box.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.Contact2Box, "This is a contact member that is defined to Team texter")
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(10, 65)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(100, 16)
        Me.Label23.TabIndex = 90
        Me.Label23.Text = "Contact 2"
        '
        'Contact1Box
        '
        Me.Contact1Box.FormattingEnabled = True
        Me.Contact1Box.Location = New System.Drawing.Point(11, 32)
        Me.Contact1Box.Name = "Contact1Box"
        Me.Contact1Box.Size = New System.Drawing.Size(187, 21)
        Me.Contact1Box.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.Contact1Box, "This is a contact member that is defined to Team texter")
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(10, 12)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 16)
        Me.Label14.TabIndex = 88
        Me.Label14.Text = "Contact 1"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.UsersList)
        Me.TabPage3.Controls.Add(Me.GroupsList)
        Me.TabPage3.Controls.Add(Me.DelBtn)
        Me.TabPage3.Controls.Add(Me.AddBtn)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(382, 357)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Member Of"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'UsersList
        '
        Me.UsersList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2})
        Me.UsersList.Location = New System.Drawing.Point(221, 8)
        Me.UsersList.Name = "UsersList"
        Me.UsersList.Size = New System.Drawing.Size(152, 304)
        Me.UsersList.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.UsersList, "List groups this member belongs to")
        Me.UsersList.UseCompatibleStateImageBehavior = False
        Me.UsersList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Members Of Group"
        Me.ColumnHeader2.Width = 148
        '
        'GroupsList
        '
        Me.GroupsList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.GroupsList.ContextMenuStrip = Me.ContextMenuStrip1
        Me.GroupsList.Location = New System.Drawing.Point(8, 8)
        Me.GroupsList.Name = "GroupsList"
        Me.GroupsList.Size = New System.Drawing.Size(144, 304)
        Me.GroupsList.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.GroupsList, "List of all the Groups that have been defined to the system")
        Me.GroupsList.UseCompatibleStateImageBehavior = False
        Me.GroupsList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Groups"
        Me.ColumnHeader1.Width = 140
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddGroupMenu, Me.ModGroupMenu, Me.DelGroupMenu})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(139, 70)
        '
        'AddGroupMenu
        '
        Me.AddGroupMenu.Name = "AddGroupMenu"
        Me.AddGroupMenu.Size = New System.Drawing.Size(138, 22)
        Me.AddGroupMenu.Text = "Add Group"
        '
        'ModGroupMenu
        '
        Me.ModGroupMenu.Name = "ModGroupMenu"
        Me.ModGroupMenu.Size = New System.Drawing.Size(138, 22)
        Me.ModGroupMenu.Text = "Modify Group"
        '
        'DelGroupMenu
        '
        Me.DelGroupMenu.Name = "DelGroupMenu"
        Me.DelGroupMenu.Size = New System.Drawing.Size(138, 22)
        Me.DelGroupMenu.Text = "Delete Group"
        '
        'DelBtn
        '
        Me.DelBtn.Location = New System.Drawing.Point(166, 72)
        Me.DelBtn.Name = "DelBtn"
        Me.DelBtn.Size = New System.Drawing.Size(45, 31)
        Me.DelBtn.TabIndex = 3
        Me.DelBtn.Text = "<<"
        '
        'AddBtn
        '
        Me.AddBtn.Location = New System.Drawing.Point(165, 33)
        Me.AddBtn.Name = "AddBtn"
        Me.AddBtn.Size = New System.Drawing.Size(45, 30)
        Me.AddBtn.TabIndex = 2
        Me.AddBtn.Text = ">>"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = True
        Me.TabControl1.Size = New System.Drawing.Size(390, 383)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.TextBox10)
        Me.TabPage1.Controls.Add(Me.Label21)
        Me.TabPage1.Controls.Add(Me.ComboBox3)
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.Label19)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.TextBox7)
        Me.TabPage1.Controls.Add(Me.TextBox11)
        Me.TabPage1.Controls.Add(Me.Home_Phone_Number)
        Me.TabPage1.Controls.Add(Me.TextBox9)
        Me.TabPage1.Controls.Add(Me.TextBox6)
        Me.TabPage1.Controls.Add(Me.Cell_Phone_Number)
        Me.TabPage1.Controls.Add(Me.TextBox2)
        Me.TabPage1.Controls.Add(Me.TextBox1)
        Me.TabPage1.Controls.Add(Me.Label16)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.CheckBox2)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(382, 357)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBox3)
        Me.GroupBox3.Controls.Add(Me.TextBox8)
        Me.GroupBox3.Controls.Add(Me.TextBox4)
        Me.GroupBox3.Controls.Add(Me.TextBox5)
        Me.GroupBox3.Controls.Add(Me.ComboBox2)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupBox3.Location = New System.Drawing.Point(6, 40)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(325, 109)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Address"
        Me.ToolTip1.SetToolTip(Me.GroupBox3, "Address Area")
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(13, 41)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(301, 20)
        Me.TextBox3.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.TextBox3, "The members second line of there Address")
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(240, 79)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(74, 20)
        Me.TextBox8.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.TextBox8, "The postal zip code for the address")
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(13, 80)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(134, 20)
        Me.TextBox4.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.TextBox4, "The members City where there address resides")
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(13, 17)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(301, 20)
        Me.TextBox5.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.TextBox5, "The members  first line of there Address")
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.Items.AddRange(New Object() {"AK", "AL", "AR", "AZ", "CA", "CO", "CT", "DC", "DE", "FL", "GA", "HI", "IA", "ID", "IL", "IN", "KS", "KY", "LA", "MA", "MD", "ME", "MI", "MN", "MO", "MS", "MT", "NC", "ND", "NE", "NH", "NJ", "NM", "NV", "NY", "OH", "OK", "OR", "PA", "PR", "RI", "SC", "SD", "TN", "TX", "UT", "VA", "VI", "VT", "WA", "WI", "WV", "WY"})
        Me.ComboBox2.Location = New System.Drawing.Point(156, 80)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(49, 21)
        Me.ComboBox2.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.ComboBox2, "The members state that this address resides")
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(236, 63)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(78, 16)
        Me.Label6.TabIndex = 90
        Me.Label6.Text = "Postal/Zip"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(151, 63)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 16)
        Me.Label4.TabIndex = 89
        Me.Label4.Text = "State/Province"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(13, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 16)
        Me.Label3.TabIndex = 88
        Me.Label3.Text = "City/Town"
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(231, 178)
        Me.TextBox10.MaxLength = 13
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(96, 20)
        Me.TextBox10.TabIndex = 11
        Me.ToolTip1.SetToolTip(Me.TextBox10, "The members Birthday")
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(228, 159)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(100, 16)
        Me.Label21.TabIndex = 105
        Me.Label21.Text = "Birthday"
        '
        'ComboBox3
        '
        Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {"NA", "MALE", "FEMALE"})
        Me.ComboBox3.Location = New System.Drawing.Point(120, 178)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(88, 21)
        Me.ComboBox3.TabIndex = 10
        Me.ToolTip1.SetToolTip(Me.ComboBox3, "The members gender Male or female of Not applicapable")
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(118, 159)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(100, 16)
        Me.Label20.TabIndex = 102
        Me.Label20.Text = "Gender"
        '
        'Label19
        '
        Me.Label19.ForeColor = System.Drawing.Color.Red
        Me.Label19.Location = New System.Drawing.Point(260, 1)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(52, 16)
        Me.Label19.TabIndex = 101
        Me.Label19.Text = "(required)"
        '
        'Label13
        '
        Me.Label13.ForeColor = System.Drawing.Color.Red
        Me.Label13.Location = New System.Drawing.Point(58, 1)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(51, 16)
        Me.Label13.TabIndex = 100
        Me.Label13.Text = "(required)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBoxAddress)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(157, 217)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(177, 45)
        Me.GroupBox1.TabIndex = 99
        Me.GroupBox1.TabStop = False
        '
        'TextBoxAddress
        '
        Me.TextBoxAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TextBoxAddress.Enabled = False
        Me.TextBoxAddress.Location = New System.Drawing.Point(49, 15)
        Me.TextBoxAddress.Name = "TextBoxAddress"
        Me.TextBoxAddress.Size = New System.Drawing.Size(106, 21)
        Me.TextBoxAddress.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.TextBoxAddress, "This is the Cellphone's text messenging providers url")
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(158, 15)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(16, 23)
        Me.Button1.TabIndex = 14
        Me.Button1.TabStop = False
        Me.Button1.Text = ">"
        Me.ToolTip1.SetToolTip(Me.Button1, "Add a new cellphone providers url")
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(-1, 18)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(49, 16)
        Me.Label9.TabIndex = 74
        Me.Label9.Text = "Provider"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(78, 292)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(296, 20)
        Me.TextBox7.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.TextBox7, "Information about the members position or any other comments about the member")
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(317, 18)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(28, 20)
        Me.TextBox11.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.TextBox11, "The members Sufix like Jr")
        '
        'Home_Phone_Number
        '
        Me.Home_Phone_Number.Location = New System.Drawing.Point(5, 178)
        Me.Home_Phone_Number.MaxLength = 13
        Me.Home_Phone_Number.Name = "Home_Phone_Number"
        Me.Home_Phone_Number.Size = New System.Drawing.Size(96, 20)
        Me.Home_Phone_Number.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.Home_Phone_Number, "The members home phone number")
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(115, 17)
        Me.TextBox9.MaxLength = 10
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(28, 20)
        Me.TextBox9.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.TextBox9, "The members Middle initial")
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(157, 17)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(149, 20)
        Me.TextBox6.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.TextBox6, "The members Last name")
        '
        'Cell_Phone_Number
        '
        Me.Cell_Phone_Number.Location = New System.Drawing.Point(5, 227)
        Me.Cell_Phone_Number.MaxLength = 13
        Me.Cell_Phone_Number.Name = "Cell_Phone_Number"
        Me.Cell_Phone_Number.Size = New System.Drawing.Size(96, 20)
        Me.Cell_Phone_Number.TabIndex = 12
        Me.ToolTip1.SetToolTip(Me.Cell_Phone_Number, "The members Cellphone number including area code")
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(78, 266)
        Me.TextBox2.MaxLength = 50
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(296, 20)
        Me.TextBox2.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.TextBox2, "The members Email address")
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(5, 17)
        Me.TextBox1.MaxLength = 30
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TextBox1, "The members First name")
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(3, 296)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(65, 16)
        Me.Label16.TabIndex = 90
        Me.Label16.Text = "Description"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(312, 3)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(39, 16)
        Me.Label12.TabIndex = 89
        Me.Label12.Text = "Sufix"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(3, 159)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(119, 16)
        Me.Label10.TabIndex = 86
        Me.Label10.Text = "Home Phone Number"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(110, 2)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 16)
        Me.Label7.TabIndex = 84
        Me.Label7.Text = "Middle"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(2, 208)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 16)
        Me.Label11.TabIndex = 71
        Me.Label11.Text = "Cell Phone Number"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(3, 269)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(77, 14)
        Me.Label8.TabIndex = 70
        Me.Label8.Text = "Email Address"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(141, 196)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(129, 32)
        Me.CheckBox2.TabIndex = 13
        Me.CheckBox2.Text = "Send Text Message "
        Me.ToolTip1.SetToolTip(Me.CheckBox2, "Enables sending text messages to the celphone number")
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(154, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 16)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Last *"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(5, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "First *"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TextBox14)
        Me.TabPage4.Controls.Add(Me.Label22)
        Me.TabPage4.Controls.Add(Me.Button3)
        Me.TabPage4.Controls.Add(Me.PictureBox1)
        Me.TabPage4.Controls.Add(Me.Label15)
        Me.TabPage4.Controls.Add(Me.TextBox13)
        Me.TabPage4.Controls.Add(Me.TextBox12)
        Me.TabPage4.Controls.Add(Me.Label18)
        Me.TabPage4.Controls.Add(Me.Label17)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(382, 357)
        Me.TabPage4.TabIndex = 4
        Me.TabPage4.Text = "Team"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TextBox14
        '
        Me.TextBox14.Location = New System.Drawing.Point(204, 15)
        Me.TextBox14.MaxLength = 30
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New System.Drawing.Size(159, 20)
        Me.TextBox14.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.TextBox14, "Registration number for this player")
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(204, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(100, 16)
        Me.Label22.TabIndex = 104
        Me.Label22.Text = "Registration ID"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(94, 12)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 23)
        Me.Button3.TabIndex = 3
        Me.Button3.Text = "Browse For Image"
        Me.ToolTip1.SetToolTip(Me.Button3, "Browse your computer for a picture for the photo Identification")
        Me.Button3.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(8, 41)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(190, 190)
        Me.PictureBox1.TabIndex = 102
        Me.PictureBox1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PictureBox1, "This is a photo of the member for visual identification")
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(5, 21)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 16)
        Me.Label15.TabIndex = 101
        Me.Label15.Text = "Photo ID"
        '
        'TextBox13
        '
        Me.TextBox13.Location = New System.Drawing.Point(272, 99)
        Me.TextBox13.MaxLength = 3
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New System.Drawing.Size(61, 20)
        Me.TextBox13.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.TextBox13, "The members number that is assigned to them")
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(272, 57)
        Me.TextBox12.MaxLength = 8
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(91, 20)
        Me.TextBox12.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.TextBox12, "The players nick name on the team if they have one")
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(269, 80)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(79, 16)
        Me.Label18.TabIndex = 99
        Me.Label18.Text = "Jersey Number"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(269, 38)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(64, 16)
        Me.Label17.TabIndex = 98
        Me.Label17.Text = "Nick Name"
        '
        'UserPropDlg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(390, 383)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UserPropDlg"
        Me.ShowInTaskbar = False
        Me.Text = "Properties"
        Me.Panel1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OK_Btn As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Contact1Box As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents UsersList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupsList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents DelBtn As System.Windows.Forms.Button
    Friend WithEvents AddBtn As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxAddress As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Home_Phone_Number As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Cell_Phone_Number As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Private WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TextBox13 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBox14 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox16 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TextBox15 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Contact2Box As System.Windows.Forms.ComboBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents AddContact2Btn As System.Windows.Forms.Button
    Friend WithEvents AddContact1Btn As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddGroupMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModGroupMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DelGroupMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
