Imports System.Windows.Forms
Imports TeamTexter
Imports TTexter.DataBase

''' <summary>
''' Every class in the "MainWindow" collection shares one MainWindow fixture, so these tests run one
''' at a time against the same window, database and test mail servers. Members, stored messages and
''' sent mail left by one test are still there in the next.
''' </summary>
<Collection("MainWindow"), Trait("Part", "MainWindow")>
Public Class MailInTests
    Private ReadOnly w As MainWindow

    Public Sub New(window As MainWindow)
        w = window
    End Sub

    ''' <summary>
    ''' Builds a minimal message: header lines joined by CRLF, then one empty line, then the body.
    ''' Commands go in the body. An empty subject still gives a "Subject: " header line.
    ''' </summary>
    Private Shared Function Mail(from As String, subject As String, body As String) As String
        Return "From: " & from & vbCrLf & "To: club@example.org" & vbCrLf & "Subject: " & subject & vbCrLf &
               "Date: Tue, 15 Dec 2026 10:00:00 +0000" & vbCrLf & vbCrLf & body & vbCrLf
    End Function

    ''' <summary>
    ''' Puts the message in the mailbox and waits until the polling has taken it.
    ''' </summary>
    Private Sub Deliver(raw As String)
        ' The lock is taken on the list itself, because the WaitFor below reads the list's count
        ' on the window's thread.
        SyncLock w.Pop.Messages
            w.Pop.Messages.Add(raw)
        End SyncLock
        ' The count drops to zero once the program's polling has fetched and deleted the message.
        ' Messages are polled every minute, as the fixture sets the mail check timer to 1. After
        ' 30 seconds the assert fails the test.
        Assert.True(w.WaitFor(Function() w.Pop.Messages.Count = 0, 30))
    End Sub

    ''' <summary>
    ''' Polls the SMTP test server for up to 60 seconds. It looks for mail to this address whose
    ''' text holds "Subject:" with no space, then the subject, then CRLF. It returns Nothing when
    ''' nothing matches, and the caller's assert then fails.
    ''' </summary>
    Private Function ReplyTo(address As String, subject As String) As String
        Dim found As String = Nothing
        w.WaitFor(Function()
                      ' Received(i) and Recipients(i) belong to the same mail, so both lists are
                      ' read under one lock.
                      SyncLock w.Smtp.Received
                          For i As Integer = 0 To w.Smtp.Recipients.Count - 1
                              ' The loop keeps overwriting found, so when two matching mails exist
                              ' the later one is returned.
                              If w.Smtp.Recipients(i) = address AndAlso w.Smtp.Received(i).Contains("Subject:" & subject & vbCrLf) Then found = w.Smtp.Received(i)
                          Next
                      End SyncLock
                      Return found IsNot Nothing
                  End Function, 60)
        Return found
    End Function

    <Fact>
    Public Sub RegisterFromAPhoneAddsTheMemberAndConfirms()
        ' The sender's local part is the phone number to register, and the body names the member.
        Deliver(Mail("5552223333@txt.phone.example", "", ".reg Rita Reyes"))
        Dim rita As USER_INFO = w.Db.GetUser("Rita Reyes")
        Assert.NotNull(rita)
        Assert.Equal("5552223333", rita.CellPhoneNumber)
        Assert.True(rita.Text_Send)
        ' The member tree shows names as "Last, First". The new member appears there only after
        ' the tree refreshes, hence the wait.
        Assert.True(w.WaitFor(Function() MSettings.hTreeUser.Nodes.Cast(Of TreeNode)().Any(Function(n) n.Text = "Reyes, Rita")))
        Assert.Contains("Registering Rita Reyes", ReplyTo("5552223333@txt.phone.example", "Reg Confirmation"))

        ' Another phone does not take Rita over.
        Deliver(Mail("5559990000@txt.phone.example", "", ".reg Rita Reyes"))
        ' The second phone gets an error reply, and the stored number stays that of the first
        ' phone.
        Assert.Contains("User Already Registered", ReplyTo("5559990000@txt.phone.example", "Reg Error"))
        Assert.Equal("5552223333", w.Db.GetUser("Rita Reyes").CellPhoneNumber)

        ' A member entered with no phone is found by first and last name, and takes the phone.
        w.Db.AddUser(TestDb.NewMember("Rob", "Reyes"))
        w.Db.AddUser(TestDb.NewMember("Rob", "Ross"))
        Deliver(Mail("5554445555@txt.phone.example", "", ".reg Rob Ross"))
        Assert.Contains("Rob Ross", ReplyTo("5554445555@txt.phone.example", "Reg Confirmation"))
        Assert.Equal("5554445555", w.Db.GetUser("Rob Ross").CellPhoneNumber)
    End Sub

    <Fact>
    Public Sub HelpAndUnknownCommandsAreAnswered()
        Deliver(Mail("helper@example.org", "", ".help"))
        ' The help reply lists the commands, and the ".sm" line is one of them.
        Assert.Contains(".sm last(,first) message", ReplyTo("helper@example.org", "Information"))
        Deliver(Mail("helper@example.org", "", ".xyz what"))
        ' An unknown command is answered under the "Invalid" subject. Its body has an empty line
        ' before "Command".
        Assert.Contains(vbCrLf & vbCrLf & "Command", ReplyTo("helper@example.org", "Invalid"))
    End Sub

    <Fact>
    Public Sub PlainMessageIsListedUnreadShownAndDeleted()
        ' The From header carries a quoted display name, and the From label later shows only that
        ' name.
        Deliver(Mail("""Pat Post"" <pat@example.org>", "Carpool", "Who drives on Saturday?"))
        w.SelectNode("Messages")
        ' Controls are read through w.Run because they belong to the window's thread.
        Dim view As Control = w.Run(Function() w.Form.Panel2.Controls(0))
        Dim list As ListView = w.Run(Function() Find(Of ListView)(view, "ListView1"))
        Dim item As ListViewItem = Nothing
        Assert.True(w.WaitFor(Function()
                                  ' SubItems(3) holds the subject. The list fills after the fetch,
                                  ' and on failure the subjects that are present are joined into
                                  ' the message.
                                  item = list.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) i.SubItems(3).Text = "Carpool")
                                  Return item IsNot Nothing
                              End Function), String.Join("|", w.Run(Function() list.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(3).Text).ToArray())))
        ' A message that has not been read yet is shown in bold.
        Assert.True(w.Run(Function() item.Font.Bold))
        ' Clearing the selection first makes the new item the only selected one when displayItem
        ' shows it.
        w.Run(Sub()
                  list.SelectedItems.Clear()
                  item.Selected = True
                  Priv(view, "displayItem")
              End Sub)
        ' Once shown, the message no longer counts as unread, so its bold goes.
        Assert.False(w.Run(Function() item.Font.Bold))
        Assert.Equal("Pat Post", w.Run(Function() Find(Of Label)(view, "FromLine").Text))
        Assert.Equal("Carpool", w.Run(Function() Find(Of Label)(view, "SubjectLine").Text))
        ' The body text is the first control inside Panel3.
        Assert.Contains("Who drives on Saturday?", w.Run(Function() Find(Of Control)(view, "Panel3").Controls(0).Text))

        ' The stored row rides in the item's Tag. Its IndexID is kept so the database can be
        ' checked after the item is gone.
        Dim id As String = CType(item.Tag, MAILMESSAGE_DB).IndexID
        ' ToolStripButton3 deletes the selected message from both the list and the database.
        w.Run(Sub() MessageBoxesDuring(Sub() w.Form.ToolStripButton3.PerformClick()))
        Assert.False(w.Run(Function() list.Items.Contains(item)))
        Assert.Null(w.Db.GetMailMessage(id))

        ' A view made on another thread does not own the messages' lock, and is disposed all the same.
        Using other As New InMessageView(w.Db, w.Form)
        End Using
    End Sub

    <Fact>
    Public Sub AttachmentIsSavedWhereTheUserChooses()
        ' A multipart/mixed message with boundary b1. It has a plain text part and a base64 CSV
        ' part named roster.csv, and "--b1--" closes it.
        Dim raw As String = "From: pat@example.org" & vbCrLf & "Subject: Roster" & vbCrLf &
            "Content-Type: multipart/mixed; boundary=b1" & vbCrLf & vbCrLf &
            "--b1" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Line one" & vbCrLf & "Line two" & vbCrLf &
            "--b1" & vbCrLf & "Content-Type: text/csv; name=roster.csv" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf &
            Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("a,b" & vbCrLf)) & vbCrLf & "--b1--" & vbCrLf
        Deliver(raw)
        w.SelectNode("Messages")
        Dim view As Control = w.Run(Function() w.Form.Panel2.Controls(0))
        Dim list As ListView = w.Run(Function() Find(Of ListView)(view, "ListView1"))
        Assert.True(w.WaitFor(Function() list.Items.Cast(Of ListViewItem)().Any(Function(i) i.SubItems(3).Text = "Roster")))
        ' The GUID in "N" format makes the file name unique, so runs never collide on the target
        ' file.
        Dim target As String = Path.Combine(Path.GetTempPath(), "roster" & Guid.NewGuid().ToString("N") & ".csv")
        ' Everything here runs on the window's thread, because the menu handler and its save
        ' dialog live there.
        w.Run(Sub()
                  list.SelectedItems.Clear()
                  list.Items.Cast(Of ListViewItem)().First(Function(i) i.SubItems(3).Text = "Roster").Selected = True
                  Priv(view, "displayItem")
                  ' The attachment panel is the first child of Panel1. Only direct children of the
                  ' view are searched for Panel1.
                  Dim panel As Control = view.Controls.Find("Panel1", False)(0).Controls(0)
                  ' Only the text part is shown. TrimEnd drops the line break that ends it.
                  Assert.Equal("Line one" & vbCrLf & "Line two", Find(Of Control)(view, "Panel3").Controls(0).Text.TrimEnd())
                  Dim menu As ContextMenuStrip = CType(Priv(panel, "AttachMenuStrip"), ContextMenuStrip)
                  ' The first menu item saves the attachment. The file dialog it opens is answered
                  ' with the target path.
                  AnswerDialogs(Sub() Priv(panel, "AttachMenuStrip_ItemClicked", menu, New ToolStripItemClickedEventArgs(menu.Items(0))),
                                Sub(f) AnswerFileDialog(f, target))
              End Sub)
        ' The saved file holds the decoded base64 bytes, not the encoded text.
        Assert.Equal("a,b" & vbCrLf, File.ReadAllText(target))

        ' A mixed message whose alternative part fills the panel shows no second text after it.
        Dim mixed As String = "From: pat@example.org" & vbCrLf & "Subject: Kit" & vbCrLf &
            "Content-Type: multipart/mixed; boundary=b1" & vbCrLf & vbCrLf &
            "--b1" & vbCrLf & "Content-Type: multipart/alternative; boundary=b2" & vbCrLf & vbCrLf &
            "--b2" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Orange kit" & vbCrLf & "--b2--" & vbCrLf &
            "--b1" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Sent from my phone" & vbCrLf & "--b1--" & vbCrLf
        w.Run(Sub()
                  ' The panel is built directly with the message, and DisplayMail is handed the
                  ' same message.
                  Using shown As New InMsgPanelDisplayMsg(New MAILMESSAGE_DB With {.RawEmail = mixed})
                      shown.DisplayMail(New MAILMESSAGE_DB With {.RawEmail = mixed})
                      ' Single() fails if the trailing plain part after the alternative is also
                      ' added to Panel3.
                      Assert.Equal("Orange kit", Find(Of Control)(shown, "Panel3").Controls.Cast(Of Control)().Single().Text.TrimEnd())
                  End Using
              End Sub)
    End Sub

    <Fact>
    Public Sub RefusedLoginIsRetriedAndPollingGoesOn()
        ' The log lives in a RichTextBox inside the form's private View_LogMessages view.
        Dim log As RichTextBox = w.Run(Function() Find(Of RichTextBox)(CType(Priv(w.Form, "View_LogMessages"), Control), "RichTextBox1"))
        ' Only the server's password changes, so every login the program tries is refused.
        w.Pop.Password = "changed"
        Try
            ' The program gives up after three refused attempts and logs it.
            Assert.True(w.WaitFor(Function() log.Text.Contains("Pop3 Error Connecting after 3 attempts"), 60))
        Finally
            ' Finally restores the password even on failure, so the tests that follow can still
            ' fetch.
            w.Pop.Password = "secret"
        End Try
        ' A delivery that gets taken shows the polling still runs after the failed round.
        Deliver(Mail("late@example.org", "After", "still polling"))
    End Sub

    <Fact>
    Public Sub PlainMessageFetchedWhileMinimizedPopsUp()
        w.Run(Sub() w.Form.WindowState = FormWindowState.Minimized)
        ' The popup is looked up among the application's open forms, because the program creates
        ' it itself.
        Dim popup As TTexter.NotifyWindow.NotifyWindow = Nothing
        Try
            ' Minimizing takes a window manager (test.sh starts one).
            Assert.True(w.WaitFor(Function() w.Form.WindowState = FormWindowState.Minimized))
            Deliver(Mail("""Nia Note"" <nia@example.org>", "Kit", "Bring the orange kit"))
            Assert.True(w.WaitFor(Function()
                                      popup = Application.OpenForms.OfType(Of TTexter.NotifyWindow.NotifyWindow)().FirstOrDefault()
                                      Return popup IsNot Nothing
                                  End Function))
            ' The title is "From: " plus the display name alone, and the subject gets "Subject: "
            ' in front.
            Assert.Equal("From: Nia Note", popup.Title)
            Assert.Equal("Subject: Kit", popup.Subject)
            Assert.Contains("Bring the orange kit", popup.Text)
        Finally
            ' The popup is closed and the window restored whatever happens, so later tests find a
            ' normal window.
            w.Run(Sub()
                      If popup IsNot Nothing Then popup.Close()
                      w.Form.WindowState = FormWindowState.Normal
                  End Sub)
        End Try
    End Sub

    <Fact>
    Public Sub TestMessageIsLoggedAndNotAnswered()
        Dim log As RichTextBox = w.Run(Function() Find(Of RichTextBox)(CType(Priv(w.Form, "View_LogMessages"), Control), "RichTextBox1"))
        Deliver(Mail("tester@example.org", "", ".Msg This ia an e-mail message sent"))
        ' A ".Msg" command is written to the log as "Test Message" followed by its text.
        Assert.True(w.WaitFor(Function() log.Text.Contains("Test Message This ia an e-mail message sent")))
        ' A later request's answer comes after any answer to the test message.
        Deliver(Mail("tester@example.org", "", ".help"))
        ' Requests are answered in order, so once the help reply is in, any reply to the test
        ' message would already be there.
        Assert.NotNull(ReplyTo("tester@example.org", "Information"))
        SyncLock w.Smtp.Received
            ' No other test sends from this address, so one recipient entry means only the help
            ' reply was sent.
            Assert.Equal(1, w.Smtp.Recipients.Where(Function(r) r = "tester@example.org").Count())
        End SyncLock
    End Sub
End Class
