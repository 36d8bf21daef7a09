Imports System.Net
Imports System.Windows.Forms
Imports TTexter.FirstInstall
Imports TTexter.Test

Public Class SetupDialogTests
    ''' <summary>
    ''' Only RadioButtons directly inside parent are read, in Controls order, so the expected list
    ''' also fixes the order of the choices.
    ''' </summary>
    Private Shared Function Choices(parent As Control) As String()
        Return parent.Controls.OfType(Of RadioButton)().Select(Function(r) r.Text).ToArray()
    End Function

    <Fact>
    Public Sub ShippedProvidersAreListedByBothPages()
        Dim expected As String() = {"Gmail", "Yahoo", "Outlook", "AOL", "Other"}
        Dim s As New MySettings
        Assert.Equal(expected, Choices(New EmailProvider(s)))
        Dim page As New EmailProviderPage
        ' loadPage must report success before its buttons are read.
        Assert.True(page.loadPage(s))
        Assert.Equal(expected, Choices(page))

        ' Without the list there are no choices, and the settings stay as they were.
        Dim list As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EMSERVERS.XML")
        File.Move(list, list & ".away")
        Try
            Dim none As New EmailProvider(s)
            Assert.Empty(Choices(none))
            none.GetPage(s)
            ' GetPage with no choices leaves POP3Server at the default a new MySettings has.
            Assert.Equal(New MySettings().POP3Server, s.POP3Server)
        Finally
            File.Move(list & ".away", list)
        End Try
    End Sub

    <Fact>
    Public Sub FirstRunSetupStoresTheProviderAndTheAccount()
        Dim s As New MySettings
        Using dlg As New ConfigOptionsDlg(s)
            dlg.Show()
            ' An empty account must raise exactly one box, keep DialogResult at None so the dialog
            ' stays open, and leave the settings untouched.
            Find(Of TextBox)(dlg, "EmailAccount").Text = ""
            Dim boxes As List(Of String) = MessageBoxesDuring(Sub() Click(dlg, "OK_Button"))
            Assert.Single(boxes)
            Assert.Equal(DialogResult.None, dlg.DialogResult)
            Assert.Equal("MyEmail@mail.com", s.EmailAccount)

            ' The radio buttons sit inside the control named ProviderPage, which is found by a
            ' recursive Controls.Find.
            dlg.Controls.Find("ProviderPage", True)(0).Controls.OfType(Of RadioButton)().First(Function(r) r.Text = "Yahoo").Checked = True
            Find(Of TextBox)(dlg, "EmailAccount").Text = "club@example.org"
            Find(Of TextBox)(dlg, "EmailName").Text = "Lions"
            Find(Of TextBox)(dlg, "POP3Username").Text = "popuser"
            Find(Of TextBox)(dlg, "SMTPPass").Text = "smtppass"
            Click(dlg, "OK_Button")
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
        End Using
        Assert.Equal("club@example.org", s.EmailAccount)
        Assert.Equal("Lions", s.EmailName)
        Assert.Equal("popuser", s.POP3Username)
        Assert.Equal("smtppass", s.SMTPPass)
        ' Server, port and security were never typed; they must come from the Yahoo entry picked
        ' above.
        Assert.Equal("pop.mail.yahoo.com", s.POP3Server)
        Assert.Equal(587, s.SMTPPort)
        Assert.True(s.SMTPSecure)
    End Sub

    <Fact>
    Public Sub OptionsChangeOnOkOnlyAndRefuseABadNumber()
        Dim s As New MySettings
        Using dlg As New PropertiesDlg(s)
            dlg.Show()
            Find(Of TextBox)(dlg, "POP3Server").Text = "pop.changed.test"
            ' Cancel must discard the changed server.
            Click(dlg, "Cancel_Button")
        End Using
        Assert.Equal("pop.mail.com", s.POP3Server)

        Using dlg As New PropertiesDlg(s)
            dlg.Show()
            Find(Of TextBox)(dlg, "POP3Server").Text = "pop.changed.test"
            Find(Of TextBox)(dlg, "POP3Port").Text = "many"
            ' A port that is not a number is refused with one box, and nothing is applied, not
            ' even the valid server; the same holds next for BackupDays.
            Assert.Single(MessageBoxesDuring(Sub() Click(dlg, "OK_Button")))
            Assert.Equal("pop.mail.com", s.POP3Server)
            Find(Of TextBox)(dlg, "POP3Port").Text = "995"
            Find(Of TextBox)(dlg, "BackupDays").Text = "week"
            Assert.Single(MessageBoxesDuring(Sub() Click(dlg, "OK_Button")))
            Assert.Equal("pop.mail.com", s.POP3Server)
            Find(Of TextBox)(dlg, "BackupDays").Text = "14"
            Find(Of CheckBox)(dlg, "SMTPAcceptInvalidCerticicate").Checked = True
            Find(Of CheckBox)(dlg, "DisplayFirstLast").Checked = True
            Click(dlg, "OK_Button")
        End Using
        Assert.Equal("pop.changed.test", s.POP3Server)
        Assert.Equal(995, s.POP3Port)
        Assert.Equal("14", s.BackupDays)
        ' The checked certificate box is saved as -1, not 1.
        Assert.Equal(-1, s.SMTPAcceptInvalidCerticicate)
        Assert.True(s.DisplayFirstLast)
    End Sub

    <Fact>
    Public Sub CertificatePromptAcceptsAndRemembers()
        ' The certificate is the one TestServer makes with subject CN=localhost, which the details
        ' box must show.
        Using dlg As New CertificateDlg(TestServer.Certificate(), Security.SslPolicyErrors.RemoteCertificateChainErrors)
            dlg.Show()
            Assert.Contains("CN=localhost", Find(Of TextBox)(dlg, "DetailsBox").Text)
            Find(Of CheckBox)(dlg, "AlwaysCheck").Checked = True
            Click(dlg, "OK_Button")
            Assert.Equal(DialogResult.OK, dlg.DialogResult)
            Assert.True(dlg.m_AlwaysAccept)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionTestStepsThroughBothServersAndSendsTheTestMessage()
        Using smtp As New SmtpTestServer, pop As New Pop3TestServer
            ' SMTP runs without TLS until STARTTLS, and POP3 without TLS at all; both sides use
            ' the user and password the test servers accept by default.
            Dim s As New MySettings With {.SMTPServer = "127.0.0.1", .SMTPPort = smtp.Port, .SMTPUser = "club", .SMTPPass = "secret",
                                          .POP3Server = "127.0.0.1", .POP3Port = pop.Port, .POP3Username = "club", .POP3Password = "secret",
                                          .EmailAccount = "club@example.org"}
            ' The SMTP server switches to TLS with a self-signed certificate, so every certificate
            ' is accepted here; the callback is process-wide and is cleared in Finally.
            ServicePointManager.ServerCertificateValidationCallback = Function(a, b, c, d) True
            Try
                Using dlg As New ConnectionDlg(s)
                    dlg.Show()
                    ' The dialog steps through the checks on its own; the test pumps until
                    ' OK_Button reads DONE, with 60 passed to PumpUntil as its limit.
                    Assert.True(PumpUntil(Function() Find(Of Button)(dlg, "OK_Button").Text = "DONE", 60))
                    Dim rows As ListView.ListViewItemCollection = Find(Of ListView)(dlg, "ListView1").Items
                    ' Every one of the six steps must have completed, with the POP3 receive step
                    ' last.
                    Assert.Equal(6, rows.Count)
                    For Each row As ListViewItem In rows
                        Assert.Equal("Completed", row.SubItems(1).Text)
                    Next
                    Assert.Equal("POP3 Receive Mail <127.0.0.1>", rows(5).Text)
                End Using
            Finally
                ServicePointManager.ServerCertificateValidationCallback = Nothing
            End Try
            Assert.Equal("club@example.org", smtp.Recipients.Single())
            ' Received keeps the DATA text as sent, so a message line beginning with a dot appears
            ' with the dot doubled by the sender.
            Assert.Contains(vbCrLf & "..Msg This ia an e-mail message sent", smtp.Received.Single())
            ' One successful PASS means the POP3 steps logged in once.
            Assert.Equal(1, pop.Logins)
        End Using
    End Sub
End Class
