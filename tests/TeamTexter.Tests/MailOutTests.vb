Imports System.Windows.Forms
Imports TeamTexter
Imports TTexter.DataBase

''' <summary>
''' Runs in the shared MainWindow collection too. Members and mail rows added here remain for the
''' other tests that use the same window.
''' </summary>
<Collection("MainWindow"), Trait("Part", "MainWindow")>
Public Class MailOutTests
    Private ReadOnly w As MainWindow

    Public Sub New(window As MainWindow)
        w = window
    End Sub

    ''' <summary>
    ''' A member stored straight in the database and put in the tree, as the start does.
    ''' </summary>
    Private Function Member(first As String, last As String, email As String) As USER_INFO
        ' Only the object is built. Callers set groups or phone on it before adding it with
        ' Db.AddUser.
        Dim us As New USER_INFO
        us.Name.FirstName = first
        us.Name.LastName = last
        us.Email_Address = email
        Return us
    End Function

    ''' <summary>
    ''' Returns the first mail sent to the address, or Nothing, without waiting. Callers wrap it in
    ''' WaitFor.
    ''' </summary>
    Private Function Received(address As String) As String
        SyncLock w.Smtp.Received
            For i As Integer = 0 To w.Smtp.Recipients.Count - 1
                If w.Smtp.Recipients(i) = address Then Return w.Smtp.Received(i)
            Next
        End SyncLock
        Return Nothing
    End Function

    ''' <summary>
    ''' Outgoing rows hold the member's "First Last" name in ToAddr. The last matching row is the
    ''' newest. The result is Nothing when there is none.
    ''' </summary>
    Private Function Row(toAddr As String) As MAILMESSAGE_DB
        Return w.Db.GetAllMailMessages().LastOrDefault(Function(m) m.Dir = EMAIL_DIRECTION.SENDING AndAlso m.ToAddr = toAddr)
    End Function

    <Fact>
    Public Sub GroupMessageGoesOutByMailAndByTextAndIsMarkedSent()
        ' This option ties the provider code TXTCO to a gateway domain. A member's text then goes
        ' to number@domain.
        w.Db.AddOption(New OPTION_INFO With {.Category = "TextServices", .Type = "TXTCO", .Parm1 = "sms.example.com", .Description = ""})
        Dim gina As USER_INFO = Member("Gina", "Gale", "gina@example.org")
        ' This member has no e-mail address, so the group reaches him only by text.
        Dim hal As USER_INFO = Member("Hal", "Gale", "")
        hal.Text_Send = True
        hal.CellPhoneNumber = "5550001111"
        hal.CellProvider = "TXTCO"
        w.Db.AddGroup(New GROUP_INFO With {.Index = 40, .Name = "GALES", .Description = ""})
        ' Index 40 matches the group added above. A 1 there marks membership.
        gina.Groups(40) = 1
        hal.Groups(40) = 1
        w.Db.AddUser(gina)
        w.Db.AddUser(hal)
        ' Reopening the database reloads the tree, so the new group appears under "Groups".
        w.Run(Sub() Priv(w.Form, "OpenDatabase"))

        w.SelectNode("Groups", "GALES")
        w.Run(Sub()
                  w.Form.SendMessageButton.PerformClick()
                  Dim dlg As SendMessageDlg = Application.OpenForms.OfType(Of SendMessageDlg)().Single()
                  ' The dialog opens already addressed to the group selected in the tree.
                  Assert.Equal("GALES", dlg.TextBox1.Text)
                  dlg.MessageText.Text = "Practice moved to 6"
                  dlg.Send_Button.PerformClick()
              End Sub)
        Assert.True(w.WaitFor(Function() Received("gina@example.org") IsNot Nothing AndAlso Received("5550001111@sms.example.com") IsNot Nothing, 60))
        Assert.Contains("Practice moved to 6", Received("gina@example.org"))
        Assert.Contains("Practice moved to 6", Received("5550001111@sms.example.com"))
        ' Each member gets a row of their own, and both rows must end marked SENT.
        Assert.True(w.WaitFor(Function() Row("Gina Gale").Stat = EMAIL_STATUS.SENT AndAlso Row("Hal Gale").Stat = EMAIL_STATUS.SENT))
    End Sub

    <Fact>
    Public Sub RequestNamingNobodyStoresNothingAndIsLogged()
        ' A database with no mail returns Nothing, which If turns into an empty array, so the
        ' count is 0.
        Dim before As Integer = If(w.Db.GetAllMailMessages(), {}).Length
        Dim msg As New DATA_MSG With {.Dest_ID = EMAIL_PT_ID.kDispatch, .Msg_Type = DATA_MSG_TYPE.kMailMessage, .Msg_Var = -10, .Str3 = "Nobody Known", .Str2 = "hello"}
        ' The handler is called directly, as the send dialog would, without opening the dialog.
        w.Run(Sub() w.Form.SendMessageDlgEventHandler(msg))
        Dim log As RichTextBox = w.Run(Function() Find(Of RichTextBox)(CType(Priv(w.Form, "View_LogMessages"), Control), "RichTextBox1"))
        Assert.True(w.WaitFor(Function() log.Text.Contains("Invalid User Nobody Known")))
        ' The unknown name is only logged, and no mail row is added.
        Assert.Equal(before, If(w.Db.GetAllMailMessages(), {}).Length)
    End Sub

    <Fact>
    Public Sub RefusedRecipientEndsFailedAfterItsRetries()
        w.Db.AddUser(Member("Ivy", "Ince", "ivy@refused.example.org"))
        ' While this is set, the SMTP test server refuses every recipient.
        w.Smtp.RefuseRecipients = True
        Try
            Dim msg As New DATA_MSG With {.Dest_ID = EMAIL_PT_ID.kDispatch, .Msg_Type = DATA_MSG_TYPE.kMailMessage, .Msg_Var = -10, .Str3 = "Ivy Ince", .Str2 = "hello"}
            w.Run(Sub() w.Form.SendMessageDlgEventHandler(msg))
            ' Waits up to 120 seconds, since the row only turns FAIL after all its retries.
            Assert.True(w.WaitFor(Function() Row("Ivy Ince") IsNot Nothing AndAlso Row("Ivy Ince").Stat = EMAIL_STATUS.FAIL, 120))
            Assert.Equal(6, Row("Ivy Ince").RetryCnt)
        Finally
            ' Refusal is switched off whatever happens, so later sends go through.
            w.Smtp.RefuseRecipients = False
        End Try
    End Sub

    <Fact>
    Public Sub StoredMailWithNoRecipientIsCountedAndHoldsBackNoOther()
        ' The row waits to be sent to "No One", a name no member has.
        Dim broken As New MAILMESSAGE_DB With {.Stat = EMAIL_STATUS.SENDMSG, .Dir = EMAIL_DIRECTION.SENDING, .ToAddr = "No One",
                                               .RawEmail = "From: club@example.org" & vbCrLf & "Subject:lost" & vbCrLf & vbCrLf & "lost" & vbCrLf & "." & vbCrLf}
        w.Db.AddNewMailMessage(broken)
        w.Db.AddUser(Member("Zed", "Zane", "zed@example.org"))
        Dim msg As New DATA_MSG With {.Dest_ID = EMAIL_PT_ID.kDispatch, .Msg_Type = DATA_MSG_TYPE.kMailMessage, .Msg_Var = -10, .Str3 = "Zed Zane", .Str2 = "found"}
        w.Run(Sub() w.Form.SendMessageDlgEventHandler(msg))
        ' The later mail still reaches its member although the broken row was queued before it.
        Assert.True(w.WaitFor(Function() Received("zed@example.org") IsNot Nothing, 60))
        ' The broken row is counted as tried, not dropped or left waiting forever.
        Assert.True(w.Db.GetMailMessage(broken.IndexID).RetryCnt > 0)
    End Sub

    <Fact>
    Public Sub ForwardToAllFromAMemberReachesEveryMember()
        Dim kim As USER_INFO = Member("Kim", "Kerr", "kim@example.org")
        w.Db.AddUser(kim)
        ' The message is shaped like a forward request fetched by POP3. OrigUserID ties it to the
        ' sending member.
        Dim msg As New DATA_MSG With {.Src_ID = HDR_ID.POP3, .Dest_ID = HDR_ID.SMTPRESPONSE, .Msg_Type = HDR_TYPE.EMAIL_SEND,
                                      .Msg_Var = HDR_VAR.FORWARDSENDALL, .Str2 = "Game is on", .OrigUserID = kim.InxID,
                                      .OrigUser = New EMAIL_ADDRESS("kim@example.org")}
        ' The expected recipients are computed from the shared database before sending. They cover
        ' members of type "1" with an e-mail address, minus the address the refusal test uses.
        Dim everyone As String() = w.Db.GetAllUsers().Where(Function(u) u.uType = "1" AndAlso u.Email_Address <> "" AndAlso Not u.Email_Address.Contains("refused")).Select(Function(u) u.Email_Address).ToArray()
        w.Run(Sub() w.Form.SendMessageDlgEventHandler(msg))
        ' Every forward carries the sender's full name and a colon in front of the text.
        Assert.True(w.WaitFor(Function() everyone.All(Function(a) Received(a) IsNot Nothing AndAlso Received(a).Contains("Kim Kerr: Game is on")), 60))

        ' To one member by first name: the one word after it is the message.
        w.Db.AddUser(Member("Quinn", "Quade", "quinn@example.org"))
        ' The same message object is reused with only the variant and text changed.
        msg.Msg_Var = HDR_VAR.FORWARDSENDMEMBER
        msg.Str2 = "Quinn thanks"
        w.Run(Sub() w.Form.SendMessageDlgEventHandler(msg))
        Assert.True(w.WaitFor(Function() Received("quinn@example.org") IsNot Nothing AndAlso Received("quinn@example.org").Contains("Kim Kerr: thanks"), 60))
    End Sub
End Class
