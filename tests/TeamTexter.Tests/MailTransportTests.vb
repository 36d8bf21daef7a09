Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Net
Imports System.Net.Mail
Imports Pop3
Imports TTexter.SMTP

''' <summary>
''' Each test starts its own POP3 or SMTP test server and talks to it directly, without the main
''' window.
''' </summary>
Public Class MailTransportTests
    ''' <summary>
    ''' Exercises header folding with a tab, a quoted display name that holds a comma, encoded words
    ''' in the subject, X-Priority and a quoted-printable body with a soft line break.
    ''' </summary>
    Private Const Plain As String =
        "From: ""Jane Doe"" <jane@example.org>" & vbCrLf &
        "To: club@example.org, ""Smith, John"" <john@example.org>" & vbCrLf &
        "Subject: =?UTF-8?B?Q2Fmw6k=?= =?UTF-8?Q?_time?=" & vbCrLf &
        "Date: Tue, 15 Dec 2026 10:00:00 +0000" & vbCrLf &
        "X-Priority: 1 (Highest)" & vbCrLf &
        "Content-Type: text/plain;" & vbCrLf & vbTab & "charset=""iso-8859-1""" & vbCrLf &
        "Content-Transfer-Encoding: quoted-printable" & vbCrLf & vbCrLf &
        "Caf=E9 at 8, a long line that is=" & vbCrLf & " folded" & vbCrLf

    ''' <summary>
    ''' Accepts any certificate whatever the policy errors. It is installed only while a TLS test
    ''' runs.
    ''' </summary>
    Private Shared Function TrustAll(sender As Object, cert As System.Security.Cryptography.X509Certificates.X509Certificate,
                                     chain As System.Security.Cryptography.X509Certificates.X509Chain, errors As System.Net.Security.SslPolicyErrors) As Boolean
        Return True
    End Function

    <Fact>
    Public Sub Pop3ClientLogsInCountsFetchesAndDeletes()
        Using server As New Pop3TestServer
            server.Messages.Add(Plain)
            ' POP3 sends body lines that begin with a dot byte-stuffed, so these lines check the
            ' dots come back as written.
            server.Messages.Add("Subject: dots" & vbCrLf & vbCrLf & ".sa Game at 6" & vbCrLf & "..." & vbCrLf)
            ' The third argument turns TLS off, and the TLS test passes True.
            Dim client As New Pop3MailClient("127.0.0.1", server.Port, False, "club", "secret")
            client.Connect()
            Dim count, size As Integer
            client.GetMailboxStats(count, size)
            Assert.Equal(2, count)
            Dim text As String = Nothing
            ' Messages are numbered from 1, and a number past the count returns False.
            Assert.True(client.GetRawEmail(1, text))
            Assert.Equal(Plain, text)
            Assert.True(client.GetRawEmail(2, text))
            Assert.Equal("Subject: dots" & vbCrLf & vbCrLf & ".sa Game at 6" & vbCrLf & "..." & vbCrLf, text)
            Assert.False(client.GetRawEmail(3, text))
            ' The deletion is marked first and takes effect when the session ends, so the server
            ' has one message left only after Disconnect.
            client.MarkReadEmail(1)
            client.Disconnect()
            Assert.Single(server.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub Pop3ClientRefusedPasswordThrows()
        Using server As New Pop3TestServer
            Dim client As New Pop3MailClient("127.0.0.1", server.Port, False, "club", "wrong")
            ' A refused password makes Connect throw, and the message names the authentication
            ' failure.
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() client.Connect())
            Assert.Contains("Authentication failed", ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub Pop3OverTlsNeedsTheProgramsCertificateDecision()
        Using server As New Pop3TestServer(True)
            ' The TLS server's certificate fails default validation, so Connect throws while no
            ' callback is set.
            Assert.ThrowsAny(Of Exception)(Sub() Call New Pop3MailClient("127.0.0.1", server.Port, True, "club", "secret").Connect())
            ' The callback is process-wide, so Finally clears it again.
            ServicePointManager.ServerCertificateValidationCallback = AddressOf TrustAll
            Try
                Dim client As New Pop3MailClient("127.0.0.1", server.Port, True, "club", "secret")
                client.Connect()
                client.Disconnect()
                ' The refused attempt never logged in, so exactly one login is counted.
                Assert.Equal(1, server.Logins)
            Finally
                ServicePointManager.ServerCertificateValidationCallback = Nothing
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub ParsesAPlainQuotedPrintableMessageWithEncodedWords()
        Dim m As DalberexMailMessage = New Pop3MimeParse().ParseEmail(Plain)
        Assert.Equal("Jane Doe", m.From.DisplayName)
        Assert.Equal("jane@example.org", m.From.Address)
        Assert.Equal(2, m.ToAddr.Count)
        ' The comma inside the quotes stays part of the name and does not split the address list.
        Assert.Equal("Smith, John", m.ToAddr(1).DisplayName)
        ' The two encoded words join without the space between them, and the underscore in the Q
        ' word stands for a space.
        Assert.Equal("Café time", m.Subject)
        ' The soft line break is removed, joining the folded line, and the escape is decoded with
        ' the charset from the folded header.
        Assert.Equal("Café at 8, a long line that is folded" & vbCrLf, m.Body)
        ' X-Priority 1 maps to MailPriority.High.
        Assert.Equal(MailPriority.High, m.Priority)
        ' DeliveryDate is the header's time converted to local time.
        Assert.Equal(New DateTimeOffset(2026, 12, 15, 10, 0, 0, TimeSpan.Zero).LocalDateTime, m.DeliveryDate)
        Dim subject As String = Nothing, body As String = Nothing
        ' The body comes before the subject in the argument order.
        Assert.True(m.GetSubjectBody(body, subject))
        Assert.Equal("Café time", subject)
    End Sub

    <Fact>
    Public Sub ParsesNestedMultipartWithAJpegAttachment()
        Dim jpeg As New MemoryStream
        ' A real 3 by 2 JPEG, so the decoded attachment can be checked as an image and byte for
        ' byte.
        Using bmp As New Bitmap(3, 2)
            bmp.Save(jpeg, ImageFormat.Jpeg)
        End Using
        ' The outer boundary is quoted and the inner one is not. The text before the first
        ' boundary is a preamble, and the base64 has line breaks inside it.
        Dim raw As String =
            "From: 5551234567@txt.example.com" & vbCrLf &
            "Subject: .pic" & vbCrLf &
            "Content-Type: multipart/mixed; boundary=""outer""" & vbCrLf & vbCrLf &
            "preamble" & vbCrLf &
            "--outer" & vbCrLf &
            "Content-Type: multipart/alternative; boundary=inner" & vbCrLf & vbCrLf &
            "--inner" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "my photo" & vbCrLf &
            "--inner" & vbCrLf & "Content-Type: text/html" & vbCrLf & vbCrLf & "<b>my photo</b>" & vbCrLf &
            "--inner--" & vbCrLf &
            "--outer" & vbCrLf &
            "Content-Type: image/jpeg; name=""me.jpg""" & vbCrLf &
            "Content-Disposition: attachment; filename=""me.jpg""" & vbCrLf &
            "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf &
            Convert.ToBase64String(jpeg.ToArray(), Base64FormattingOptions.InsertLineBreaks) & vbCrLf &
            "--outer--" & vbCrLf
        Dim m As DalberexMailMessage = New Pop3MimeParse().ParseEmail(raw)
        Assert.Equal("multipart", m.MediaMainType)
        Assert.Equal("mixed", m.MediaSubType)
        ' The preamble is not an entity. Only the alternative part and the image count.
        Assert.Equal(2, m.Entities.Count)
        Dim alt As DalberexMailMessage = m.Entities(0)
        Assert.Equal("alternative", alt.MediaSubType)
        Assert.Equal("my photo", alt.Entities(0).Body)
        Assert.Equal("html", alt.Entities(1).MediaSubType)
        Dim subject As String = Nothing, body As String = Nothing
        Assert.True(m.GetSubjectBody(body, subject))
        ' GetSubjectBody finds the plain text inside the nested alternative.
        Assert.Equal("my photo", body)

        Assert.Equal("jpeg", m.Entities(1).MediaSubType)
        Assert.Equal(3, Image.FromStream(m.Entities(1).ContentStream).Width)
        ' Only the image part is an attachment, and its name is taken from the headers.
        Assert.Single(m.Attachments)
        Assert.Equal("me.jpg", m.Attachments(0).Name)
        Assert.Equal(jpeg.ToArray(), CType(m.Attachments(0).ContentStream, MemoryStream).ToArray())
    End Sub

    ''' <summary>
    ''' Mail text as the program queues it. The doubled quotes yield two quote marks around each
    ''' name, and the subject has no space after the colon. A lone "." line ends it.
    ''' </summary>
    Private Shared Function Queued() As String
        Return "From: """"TeamTexter"""" <club@example.org>" & vbCrLf &
               "To: """"Jane Doe"""" <jane@example.org>" & vbCrLf &
               "Subject:Game moved" & vbCrLf &
               "MIME-Version: 1.0" & vbCrLf &
               "Content-Type: text/plain;" & vbCrLf &
               "Content-Transfer-Encoding: 8bit" & vbCrLf & vbCrLf &
               "Game at 6" & vbCrLf & "." & vbCrLf
    End Function

    <Fact>
    Public Sub ParsesTheProgramsOwnQueuedText()
        Dim m As DalberexMailMessage = New Pop3MimeParse().ParseEmail(Queued())
        Assert.Equal("club@example.org", m.From.Address)
        ' The extra quote marks do not end up in the display name.
        Assert.Equal("Jane Doe", m.ToAddr(0).DisplayName)
        Assert.Equal("Game moved", m.Subject)
        ' The final "." line is not part of the body.
        Assert.Equal("Game at 6" & vbCrLf, m.Body)
    End Sub

    <Fact>
    Public Sub SmtpLogsInOverStartTlsSendsAndTracesWithoutCredentials()
        Using server As New SmtpTestServer
            Dim refused As New DALBEREX_SMTP
            ' The server requires STARTTLS. Without the callback, SMTPConnect returns the
            ' handshake failure as text rather than throwing.
            Assert.StartsWith("TLS handshake failed", refused.SMTPConnect("127.0.0.1", server.Port, "club", "secret"))

            ServicePointManager.ServerCertificateValidationCallback = AddressOf TrustAll
            ' The trace file is written to the current directory, so the test moves to the temp
            ' folder and moves back in Finally.
            Dim dir As String = Directory.GetCurrentDirectory()
            Directory.SetCurrentDirectory(Path.GetTempPath())
            Try
                Dim smtp As New DALBEREX_SMTP
                smtp.TurnTraceOn()
                ' 235 is the SMTP reply for accepted authentication, and 250 the reply for an
                ' accepted send.
                Assert.StartsWith("235", smtp.SMTPConnect("127.0.0.1", server.Port, "club", "secret"))
                Assert.StartsWith("250", smtp.SMTPSend("club@example.org", "jane@example.org", Queued()))
                Assert.Equal("OK", smtp.SMTPCLose())
                smtp.TurnTraceOff()
                ' The server stored the queued text unchanged, addressed to the one recipient.
                Assert.Equal(Queued(), server.Received(0))
                Assert.Equal("jane@example.org", server.Recipients(0))
                Dim trace As String = File.ReadAllText("smtpTrace.txt")
                Assert.Contains("<credentials>", trace)
                ' AUTH PLAIN sends NUL, user, NUL, password in base64. The trace shows a
                ' placeholder instead, and never that base64 text.
                Assert.DoesNotContain(Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(ChrW(0) & "club" & ChrW(0) & "secret")), trace)
            Finally
                Directory.SetCurrentDirectory(dir)
                ServicePointManager.ServerCertificateValidationCallback = Nothing
            End Try
        End Using
    End Sub
End Class
