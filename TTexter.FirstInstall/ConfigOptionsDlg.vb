Imports TTexter.DataBase

''' <summary>
''' The first-run setup: the e-mail provider (EmailProviderPage) and what the program cannot
''' run without. OK copies them into the settings it was given; an empty e-mail account is refused.
''' </summary>
Public Class ConfigOptionsDlg
    Private m_Settings As MySettings
    Private m_HasProviders As Boolean
    Private Fields As SettingsPanel

    Public Sub New(ByVal settings As MySettings)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_Settings = settings
        m_HasProviders = Me.ProviderPage.loadPage(settings)
        Fields = New SettingsPanel("EmailAccount|E-mail account", "EmailName|Display name", _
                                   "POP3Username|POP3 user name", "POP3Password|POP3 password", _
                                   "SMTPUser|SMTP user name", "SMTPPass|SMTP password")
        Fields.Location = New Point(12, 250)
        Fields.Size = New Size(420, 170)
        Me.Controls.Add(Fields)
        Fields.ShowSettings(settings)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Fields.Controls("EmailAccount").Text.Trim = "" Then
            MsgBox("Enter the club's e-mail account.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If m_HasProviders Then Me.ProviderPage.GetPage(m_Settings)
        Fields.StoreSettings(m_Settings)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
