Imports TTexter.DataBase

''' <summary>
''' Tools > Options: edits the program's settings. OK stores the boxes into the settings it was
''' given; Cancel leaves them unchanged. The provider choice and the connection test work on the
''' values in the boxes.
''' </summary>
Public Class PropertiesDlg
    Private m_Settings As MySettings
    Private Pages As New List(Of SettingsPanel)

    Public Sub New(ByVal settings As MySettings)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_Settings = settings
        AddPage(Me.EmailPage, "EmailAccount|E-mail account", "EmailName|Display name", "MailCheckTimer|Check mail every (seconds)")
        AddPage(Me.POP3Page, "POP3Server|POP3 server", "POP3Port|POP3 port", "POP3Secure|Secure connection (SSL)", _
                "POP3Username|User name", "POP3Password|Password")
        AddPage(Me.SMTPPage, "SMTPServer|SMTP server", "SMTPPort|SMTP port", "SMTPSecure|Secure connection (SSL)", _
                "SMTPUser|User name", "SMTPPass|Password", "SMTPTimeout|Timeout (ms)", _
                "SMTPAcceptInvalidCerticicate|Accept certificates with errors")
        AddPage(Me.DatabasePage, "DatabaseName|Database file", "DatabaseLog|Keep every message in the database", _
                "DatabaseInCleanupDays|Delete received messages after (days)", "DatabaseOutCleanupDays|Delete sent messages after (days)", _
                "BackupReminder|Remind me to back up", "BackupDays|Back up every (days)")
        AddPage(Me.DisplayPage, "DisplayFirstLast|Show names as First Last", "MimAtStartup|Start minimized", _
                "IconInTaskBar|Minimize to the tray icon", "Sound|Sound on new mail")
        AddPage(Me.ClubPage, "TeamName|Team", "ClubName|Club", "ClubAddress1|Address", "ClubAddress2|Address 2", _
                "ClubCity|City", "ClubState|State", "ClubZip|Zip", "ClubPhone|Phone", "ClubDivision|Division", _
                "ClubWeb|Web site", "ClubLogoFile|Logo file")
        ShowSettings(settings)
    End Sub

    Private Sub AddPage(ByVal tab As TabPage, ByVal ParamArray fields() As String)
        Dim page As New SettingsPanel(fields)
        page.Dock = DockStyle.Fill
        tab.Controls.Add(page)
        Pages.Add(page)
    End Sub

    Private Sub ShowSettings(ByVal s As MySettings)
        For Each page As SettingsPanel In Pages
            page.ShowSettings(s)
        Next
    End Sub

    ''' <summary>
    ''' Stores the boxes' values into s; False, with s unchanged, when a box holds a bad value.
    ''' </summary>
    Private Function StoreInto(ByVal s As MySettings) As Boolean
        For Each page As SettingsPanel In Pages
            If Not page.IsValid() Then Return False
        Next
        For Each page As SettingsPanel In Pages
            page.StoreSettings(s)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Nothing when a box holds a bad value; otherwise a copy of the settings with the boxes' values.
    ''' </summary>
    Private Function Edited() As MySettings
        Dim s As New MySettings
        If Not StoreInto(s) Then Return Nothing
        Return s
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Not StoreInto(m_Settings) Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ProviderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProviderButton.Click
        Dim s As MySettings = Edited()
        If s Is Nothing Then Exit Sub
        Dim dlg As New EmailProvider(s)
        If dlg.ShowDialog() = DialogResult.OK Then
            dlg.GetPage(s)
            ShowSettings(s)
        End If
    End Sub

    Private Sub TestButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TestButton.Click
        Dim s As MySettings = Edited()
        If s Is Nothing Then Exit Sub
        Dim dlg As New TTexter.Test.ConnectionDlg(s)
        dlg.ShowDialog()
        ' The certificate prompt stores "always accept" straight into the settings.
        If m_Settings.SMTPAcceptInvalidCerticicate <> 0 Then CType(Controls.Find("SMTPAcceptInvalidCerticicate", True)(0), CheckBox).Checked = True
    End Sub
End Class
