<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewMemberPanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ViewMemberPanel))
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.L_Name = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.L_Address = New System.Windows.Forms.Label()
        Me.L_City = New System.Windows.Forms.Label()
        Me.L_State = New System.Windows.Forms.Label()
        Me.L_Zip = New System.Windows.Forms.Label()
        Me.L_Phone = New System.Windows.Forms.Label()
        Me.L_Cell = New System.Windows.Forms.Label()
        Me.L_Groups = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.L_Description = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ModifyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.L_Address2 = New System.Windows.Forms.Label()
        Me.L_Email = New System.Windows.Forms.LinkLabel()
        Me.Label9 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(3, 87)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(43, 13)
        Me.Label10.TabIndex = 116
        Me.Label10.Text = "Phone"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(92, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(25, 13)
        Me.Label6.TabIndex = 114
        Me.Label6.Text = "Zip"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(37, 13)
        Me.Label4.TabIndex = 113
        Me.Label4.Text = "State"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(28, 13)
        Me.Label3.TabIndex = 112
        Me.Label3.Text = "City"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(3, 103)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(28, 13)
        Me.Label11.TabIndex = 109
        Me.Label11.Text = "Cell"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(3, 121)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(37, 13)
        Me.Label8.TabIndex = 108
        Me.Label8.Text = "Email"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 106
        Me.Label2.Text = "Address"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 105
        Me.Label1.Text = "Name"
        '
        'L_Name
        '
        Me.L_Name.AutoSize = True
        Me.L_Name.Location = New System.Drawing.Point(53, 4)
        Me.L_Name.Name = "L_Name"
        Me.L_Name.Size = New System.Drawing.Size(112, 13)
        Me.L_Name.TabIndex = 117
        Me.L_Name.Text = "XXXXXXXXXXXXXXX"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Location = New System.Drawing.Point(187, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(150, 150)
        Me.PictureBox1.TabIndex = 125
        Me.PictureBox1.TabStop = False
        '
        'L_Address
        '
        Me.L_Address.AutoSize = True
        Me.L_Address.Location = New System.Drawing.Point(53, 20)
        Me.L_Address.Name = "L_Address"
        Me.L_Address.Size = New System.Drawing.Size(112, 13)
        Me.L_Address.TabIndex = 126
        Me.L_Address.Text = "XXXXXXXXXXXXXXX"
        '
        'L_City
        '
        Me.L_City.AutoSize = True
        Me.L_City.Location = New System.Drawing.Point(54, 51)
        Me.L_City.Name = "L_City"
        Me.L_City.Size = New System.Drawing.Size(112, 13)
        Me.L_City.TabIndex = 127
        Me.L_City.Text = "XXXXXXXXXXXXXXX"
        '
        'L_State
        '
        Me.L_State.AutoSize = True
        Me.L_State.Location = New System.Drawing.Point(55, 67)
        Me.L_State.Name = "L_State"
        Me.L_State.Size = New System.Drawing.Size(21, 13)
        Me.L_State.TabIndex = 128
        Me.L_State.Text = "XX"
        '
        'L_Zip
        '
        Me.L_Zip.AutoSize = True
        Me.L_Zip.Location = New System.Drawing.Point(124, 67)
        Me.L_Zip.Name = "L_Zip"
        Me.L_Zip.Size = New System.Drawing.Size(42, 13)
        Me.L_Zip.TabIndex = 129
        Me.L_Zip.Text = "XXXXX"
        '
        'L_Phone
        '
        Me.L_Phone.AutoSize = True
        Me.L_Phone.Location = New System.Drawing.Point(55, 84)
        Me.L_Phone.Name = "L_Phone"
        Me.L_Phone.Size = New System.Drawing.Size(77, 13)
        Me.L_Phone.TabIndex = 130
        Me.L_Phone.Text = "XXXXXXXXXX"
        '
        'L_Cell
        '
        Me.L_Cell.AutoSize = True
        Me.L_Cell.Location = New System.Drawing.Point(55, 101)
        Me.L_Cell.Name = "L_Cell"
        Me.L_Cell.Size = New System.Drawing.Size(77, 13)
        Me.L_Cell.TabIndex = 132
        Me.L_Cell.Text = "XXXXXXXXXX"
        '
        'L_Groups
        '
        Me.L_Groups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_Groups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.L_Groups.Location = New System.Drawing.Point(0, 199)
        Me.L_Groups.MinimumSize = New System.Drawing.Size(357, 50)
        Me.L_Groups.Name = "L_Groups"
        Me.L_Groups.Size = New System.Drawing.Size(364, 136)
        Me.L_Groups.TabIndex = 133
        Me.L_Groups.UseCompatibleStateImageBehavior = False
        Me.L_Groups.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Group Name"
        Me.ColumnHeader1.Width = 90
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Group Description"
        Me.ColumnHeader2.Width = 227
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(0, 153)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(71, 13)
        Me.Label5.TabIndex = 134
        Me.Label5.Text = "Description"
        '
        'L_Description
        '
        Me.L_Description.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.L_Description.AutoSize = True
        Me.L_Description.Location = New System.Drawing.Point(71, 153)
        Me.L_Description.Name = "L_Description"
        Me.L_Description.Size = New System.Drawing.Size(112, 13)
        Me.L_Description.TabIndex = 135
        Me.L_Description.Text = "XXXXXXXXXXXXXXX"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(1, 175)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(118, 13)
        Me.Label7.TabIndex = 136
        Me.Label7.Text = "Contact Information"
        Me.Label7.Visible = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModifyToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(107, 26)
        '
        'ModifyToolStripMenuItem
        '
        Me.ModifyToolStripMenuItem.Name = "ModifyToolStripMenuItem"
        Me.ModifyToolStripMenuItem.Size = New System.Drawing.Size(106, 22)
        Me.ModifyToolStripMenuItem.Text = "Modify"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Group.PNG")
        '
        'L_Address2
        '
        Me.L_Address2.AutoSize = True
        Me.L_Address2.Location = New System.Drawing.Point(53, 36)
        Me.L_Address2.Name = "L_Address2"
        Me.L_Address2.Size = New System.Drawing.Size(112, 13)
        Me.L_Address2.TabIndex = 138
        Me.L_Address2.Text = "XXXXXXXXXXXXXXX"
        '
        'L_Email
        '
        Me.L_Email.AutoSize = True
        Me.L_Email.Location = New System.Drawing.Point(55, 121)
        Me.L_Email.Name = "L_Email"
        Me.L_Email.Size = New System.Drawing.Size(77, 13)
        Me.L_Email.TabIndex = 139
        Me.L_Email.TabStop = True
        Me.L_Email.Text = "XXXXXXXXXX"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(126, 175)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(39, 13)
        Me.Label9.TabIndex = 140
        Me.Label9.Text = "Label9"
        '
        'ViewMemberPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.L_Email)
        Me.Controls.Add(Me.L_Address2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.L_Description)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.L_Groups)
        Me.Controls.Add(Me.L_Cell)
        Me.Controls.Add(Me.L_Phone)
        Me.Controls.Add(Me.L_Zip)
        Me.Controls.Add(Me.L_State)
        Me.Controls.Add(Me.L_City)
        Me.Controls.Add(Me.L_Address)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.L_Name)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ViewMemberPanel"
        Me.Size = New System.Drawing.Size(364, 335)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents L_Name As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents L_Address As System.Windows.Forms.Label
    Friend WithEvents L_City As System.Windows.Forms.Label
    Friend WithEvents L_State As System.Windows.Forms.Label
    Friend WithEvents L_Zip As System.Windows.Forms.Label
    Friend WithEvents L_Phone As System.Windows.Forms.Label
    Friend WithEvents L_Cell As System.Windows.Forms.Label
    Friend WithEvents L_Groups As System.Windows.Forms.ListView
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents L_Description As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ModifyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents L_Address2 As System.Windows.Forms.Label
    Friend WithEvents L_Email As System.Windows.Forms.LinkLabel
    Friend WithEvents Label9 As System.Windows.Forms.Label

End Class
