<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewGroupPanel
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
        Me.GName = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ModifyGroupMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddMemberMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModifyMemberMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteMemberMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendMessageMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GName
        '
        Me.GName.Dock = System.Windows.Forms.DockStyle.Top
        Me.GName.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold)
        Me.GName.Location = New System.Drawing.Point(0, 0)
        Me.GName.Name = "GName"
        Me.GName.Size = New System.Drawing.Size(400, 30)
        Me.GName.TabIndex = 0
        Me.GName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.Location = New System.Drawing.Point(0, 30)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(400, 320)
        Me.ListView1.TabIndex = 1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 160
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Description"
        Me.ColumnHeader2.Width = 220
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ModifyGroupMenuItem, Me.AddMemberMenuItem, Me.ModifyMemberMenuItem, Me.DeleteMemberMenuItem, Me.SendMessageMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(160, 114)
        '
        'ModifyGroupMenuItem
        '
        Me.ModifyGroupMenuItem.Name = "ModifyGroupMenuItem"
        Me.ModifyGroupMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.ModifyGroupMenuItem.Text = "Modify Group"
        '
        'AddMemberMenuItem
        '
        Me.AddMemberMenuItem.Name = "AddMemberMenuItem"
        Me.AddMemberMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.AddMemberMenuItem.Text = "Add Member"
        '
        'ModifyMemberMenuItem
        '
        Me.ModifyMemberMenuItem.Name = "ModifyMemberMenuItem"
        Me.ModifyMemberMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.ModifyMemberMenuItem.Text = "Modify Member"
        '
        'DeleteMemberMenuItem
        '
        Me.DeleteMemberMenuItem.Name = "DeleteMemberMenuItem"
        Me.DeleteMemberMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.DeleteMemberMenuItem.Text = "Delete Member"
        '
        'SendMessageMenuItem
        '
        Me.SendMessageMenuItem.Name = "SendMessageMenuItem"
        Me.SendMessageMenuItem.Size = New System.Drawing.Size(159, 22)
        Me.SendMessageMenuItem.Text = "Send Message"
        '
        'ViewGroupPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.GName)
        Me.Name = "ViewGroupPanel"
        Me.Size = New System.Drawing.Size(400, 350)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GName As System.Windows.Forms.Label
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ModifyGroupMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddMemberMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModifyMemberMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteMemberMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SendMessageMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
