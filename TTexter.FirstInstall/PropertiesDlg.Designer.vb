<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertiesDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.ProviderButton = New System.Windows.Forms.Button
        Me.TestButton = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.EmailPage = New System.Windows.Forms.TabPage
        Me.POP3Page = New System.Windows.Forms.TabPage
        Me.SMTPPage = New System.Windows.Forms.TabPage
        Me.DatabasePage = New System.Windows.Forms.TabPage
        Me.DisplayPage = New System.Windows.Forms.TabPage
        Me.ClubPage = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(306, 370)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'ProviderButton
        '
        Me.ProviderButton.Location = New System.Drawing.Point(12, 373)
        Me.ProviderButton.Name = "ProviderButton"
        Me.ProviderButton.Size = New System.Drawing.Size(110, 23)
        Me.ProviderButton.TabIndex = 2
        Me.ProviderButton.Text = "E-mail Provider..."
        '
        'TestButton
        '
        Me.TestButton.Location = New System.Drawing.Point(128, 373)
        Me.TestButton.Name = "TestButton"
        Me.TestButton.Size = New System.Drawing.Size(110, 23)
        Me.TestButton.TabIndex = 3
        Me.TestButton.Text = "Test Connection..."
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.EmailPage)
        Me.TabControl1.Controls.Add(Me.POP3Page)
        Me.TabControl1.Controls.Add(Me.SMTPPage)
        Me.TabControl1.Controls.Add(Me.DatabasePage)
        Me.TabControl1.Controls.Add(Me.DisplayPage)
        Me.TabControl1.Controls.Add(Me.ClubPage)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(440, 350)
        Me.TabControl1.TabIndex = 4
        '
        'EmailPage
        '
        Me.EmailPage.Name = "EmailPage"
        Me.EmailPage.Padding = New System.Windows.Forms.Padding(3)
        Me.EmailPage.TabIndex = 0
        Me.EmailPage.Text = "E-mail"
        Me.EmailPage.UseVisualStyleBackColor = True
        '
        'POP3Page
        '
        Me.POP3Page.Name = "POP3Page"
        Me.POP3Page.Padding = New System.Windows.Forms.Padding(3)
        Me.POP3Page.TabIndex = 1
        Me.POP3Page.Text = "POP3"
        Me.POP3Page.UseVisualStyleBackColor = True
        '
        'SMTPPage
        '
        Me.SMTPPage.Name = "SMTPPage"
        Me.SMTPPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SMTPPage.TabIndex = 2
        Me.SMTPPage.Text = "SMTP"
        Me.SMTPPage.UseVisualStyleBackColor = True
        '
        'DatabasePage
        '
        Me.DatabasePage.Name = "DatabasePage"
        Me.DatabasePage.Padding = New System.Windows.Forms.Padding(3)
        Me.DatabasePage.TabIndex = 3
        Me.DatabasePage.Text = "Database"
        Me.DatabasePage.UseVisualStyleBackColor = True
        '
        'DisplayPage
        '
        Me.DisplayPage.Name = "DisplayPage"
        Me.DisplayPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DisplayPage.TabIndex = 4
        Me.DisplayPage.Text = "Display"
        Me.DisplayPage.UseVisualStyleBackColor = True
        '
        'ClubPage
        '
        Me.ClubPage.Name = "ClubPage"
        Me.ClubPage.Padding = New System.Windows.Forms.Padding(3)
        Me.ClubPage.TabIndex = 5
        Me.ClubPage.Text = "Club"
        Me.ClubPage.UseVisualStyleBackColor = True
        '
        'PropertiesDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(464, 411)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.TestButton)
        Me.Controls.Add(Me.ProviderButton)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PropertiesDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ProviderButton As System.Windows.Forms.Button
    Friend WithEvents TestButton As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents EmailPage As System.Windows.Forms.TabPage
    Friend WithEvents POP3Page As System.Windows.Forms.TabPage
    Friend WithEvents SMTPPage As System.Windows.Forms.TabPage
    Friend WithEvents DatabasePage As System.Windows.Forms.TabPage
    Friend WithEvents DisplayPage As System.Windows.Forms.TabPage
    Friend WithEvents ClubPage As System.Windows.Forms.TabPage
End Class
