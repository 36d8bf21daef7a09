Imports System.Threading
Imports TTexter
Imports TTexter.DataBase
Imports Pop3

''' <summary>
''' Polls a POP3 mailbox on a worker thread and turns a dot-prefixed first body line of each message
''' into a member-registration, picture-update, forwarding or help command. The constructor starts
''' the thread, which runs Dispatch: it waits on m_Set for the MailCheckTimer interval or an early
''' wakeup, then calls CheckForMail, which fetches each message, runs ProcessMessage on it and
''' records it through m_Dobj. Outgoing work goes onto MsgOutQue as DATA_MSG copies, followed by a
''' signal on the caller's m_SetMsg event. UI updates go through m_pForm only while it is set.
''' StopIt clears the form, sets m_Done, wakes the thread and blocks on m_Kill until Dispatch has
''' finished.
''' </summary>
Public Class POP3ThreadClass

#Region "Accessors"
    'Const values
    Private c_Version As String = "0.0.1.0"

    ''' <summary>
    ''' Read by the Dispatch loop on each pass and by WriteToEmailAddress, which drops outgoing
    ''' replies once it is True. StopIt sets it, and Dispatch resets it to False when it starts.
    ''' </summary>
    Private m_Done As Boolean 'flag for the Main daemon that he wants to stop.
    ''' <summary>
    ''' Created and started in the constructor. It is never made a background thread, so it keeps
    ''' running until StopIt lets Dispatch return.
    ''' </summary>
    Private m_Thread As Thread
    ''' <summary>
    ''' A manual-reset wakeup for Dispatch, set by MessageQue and StopIt. Dispatch resets it only
    ''' after the timed wait reports it signalled. The two-second retry waits use it without
    ''' resetting it, so a signal that arrives during a retry also ends the next timed wait at once.
    ''' </summary>
    Private m_Set As New ManualResetEvent(False)
    ''' <summary>
    ''' Dispatch sets this as its very last step, and StopIt blocks on it. Nothing here resets it,
    ''' so after the first stop any later wait on it returns immediately.
    ''' </summary>
    Public m_Kill As New ManualResetEvent(False)
    ''' <summary>
    ''' Database object passed to the constructor. It is used to store and update mail records, find
    ''' and change members, and read or add TextServices options.
    ''' </summary>
    Private m_Dobj As AccessDBClass
    ''' <summary>
    ''' Synchronized wrapper, so enqueues made here are serialized with access from other threads.
    ''' ReplyMessage and WriteToEmailAddress each enqueue a new DATA_MSG and then set m_SetMsg.
    ''' </summary>
    Public MsgOutQue As Queue = Queue.Synchronized(New Queue)
    ''' <summary>
    ''' MessageQue fills this, and Dispatch dequeues one entry per pass without reading it. Only the
    ''' number of entries matters, because each one triggers a mail check.
    ''' </summary>
    Public MsgInQue As Queue = Queue.Synchronized(New Queue)
    ''' <summary>
    ''' Rebuilt at the start of every CheckForMail and set to Nothing after the disconnect, so no
    ''' connection outlives a single poll.
    ''' </summary>
    Dim WithEvents pop3 As Pop3MailClient
    ''' <summary>
    ''' Event from the constructor, signalled after every enqueue on MsgOutQue. It may be Nothing,
    ''' so each Set is guarded.
    ''' </summary>
    Private m_SetMsg As ManualResetEvent
    ''' <summary>
    ''' Public and assigned from outside after construction. Every UI helper reads it once into a
    ''' local, so updates made before it is set, or after StopIt clears it, are silently skipped.
    ''' </summary>
    Public m_pForm As Form1
    ''' <summary>
    ''' Filled by GetMailboxStats. CheckForMail uses it as the message loop bound, and DispPercent
    ''' uses it as the total in its "n of total" text.
    ''' </summary>
    Private P_NumberOfMails As Integer
    ''' <summary>
    ''' Commands found in the first body line. INVALID (0) means the line did not start with a
    ''' recognised dot word. UNKNOWN marks a dot word that matched none of the prefixes.
    ''' </summary>
    Private Enum TTCOMANDS
        INVALID = 0
        REGISTER = -1
        SENDALL = -2
        SENDMEMBER = -3
        SENDGROUP = -4
        SENDEMERGENCYCONTACT = -5
        SENDINFO = -6
        SYSMESSAGE = -7
        SENDHELP = -8
        UPDATEPIC = -9
        UNKNOWN = -10
    End Enum
#End Region

#Region "New"
    ''' <summary>
    ''' The ByRef arguments are only stored. The thread starts before the constructor returns, so
    ''' Dispatch can run before m_pForm is assigned, and its first log lines are then dropped by
    ''' WriteToLog.
    ''' </summary>
    Sub New(ByRef dobj As TTexter.DataBase.AccessDBClass, ByRef SetMsg As ManualResetEvent)
        m_Dobj = dobj 'We want to be able to send mail to the Db for entry
        m_SetMsg = SetMsg
        m_Done = False
        m_Thread = New Thread(New ThreadStart(AddressOf Me.Dispatch))
        m_Thread.Start()
    End Sub
#End Region

#Region "IPC Commands"


    ''' <summary>
    ''' Runs on the POP3 thread for every fetched message, whatever its status, so the form's list
    ''' gets failed retrievals too.
    ''' </summary>
    Private Sub WriteToEmailMessageList(ByVal mail As DataBase.MAILMESSAGE_DB)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.AddMessageListMember(mail)
        End If
    End Sub
    ''' <summary>
    ''' Every entry is tagged with HDR_ID.POP3 as its source. Dispatch also logs retries and the
    ''' thread's stop at ALERT_LEVEL.OFF through this method.
    ''' </summary>
    Private Sub WriteToLog(ByVal [err] As DataBase.ALERT_LEVEL, ByVal str As String)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.WriteToListBox([err], DataBase.HDR_ID.POP3, str)
        End If
    End Sub
    ''' <summary>
    ''' Cmd selects the status-bar slot. CheckForMail writes connect and disconnect text to slot 0,
    ''' and DispPercent writes progress to slot 1.
    ''' </summary>
    Private Sub WriteToStatusBar(ByVal Cmd As Integer, ByVal percent As Integer, ByVal str As String)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.WriteToStatus(Cmd, percent, str)
        End If
    End Sub
    ''' <summary>
    ''' Called only after m_Dobj.AddUser has succeeded, so the tree does not show a member that
    ''' failed to store.
    ''' </summary>
    Private Sub AddTreeMember(ByVal user As TTexter.DataBase.USER_INFO)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.AddTreeMember(user)
        End If
    End Sub
    ''' <summary>
    ''' Called only after m_Dobj.ModUser has succeeded for a picture or registration change.
    ''' </summary>
    Private Sub ModTreeMember(ByVal user As TTexter.DataBase.USER_INFO)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.ModTreeMember(user)
        End If
    End Sub
#End Region

#Region "Exec"
    ''' <summary>
    ''' Enqueues a new DATA_MSG filled by DATA_MSG.Copy instead of s itself, so the caller can keep
    ''' using its msg. Unlike WriteToEmailAddress it does not check m_Done.
    ''' </summary>
    Public Sub ReplyMessage(ByVal s As DataBase.DATA_MSG)
        Dim ns As New DataBase.DATA_MSG
        DataBase.DATA_MSG.Copy(s, ns)
        MsgOutQue.Enqueue(ns)
        If m_SetMsg IsNot Nothing Then
            m_SetMsg.Set()
        End If
    End Sub
    ''' <summary>
    ''' Builds a plain-text EMAIL_SEND request from POP3 to SMTP, with the subject in Str1, the body
    ''' in Str2 and the recipient in DataObj. Command forwards from ReplyMessage go to SMTPRESPONSE
    ''' with Parm1 = 1 instead.
    ''' </summary>
    Private Sub WriteToEmailAddress(ByVal EmailAddr As TTexter.DataBase.EMAIL_ADDRESS, ByVal subject As String, ByVal body As String)
        Dim ns As New TTexter.DataBase.DATA_MSG
        ns.Str1 = subject
        ns.Str2 = body
        ' Once StopIt has set m_Done, replies are discarded here, including any from a message
        ' still being processed when the stop arrived.
        If m_Done = False Then
            ns.Src_ID = DataBase.HDR_ID.POP3
            ns.Dest_ID = DataBase.HDR_ID.SMTP
            ns.Msg_Type = DataBase.HDR_TYPE.EMAIL_SEND
            ns.Msg_Var = DataBase.HDR_VAR.PLAIN_TEXT
            ns.Parm1 = 0
            ns.DataObj = EmailAddr
            MsgOutQue.Enqueue(ns)
            If m_SetMsg IsNot Nothing Then
                m_SetMsg.Set()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears the form first, so nothing more is sent to a form that may be closing, then sets the
    ''' flag and wakes the thread. The wait returns only after Dispatch finishes any poll in
    ''' progress and reaches m_Kill.Set. It must not be called on the POP3 thread itself, because
    ''' that thread would then be waiting for itself.
    ''' </summary>
    Public Sub StopIt()
        m_pForm = Nothing
        m_Done = True
        m_Set.Set()
        'Wait for thread to kill its self
        m_Kill.WaitOne()
    End Sub
    ''' <summary>
    ''' Queues a copy and wakes Dispatch, so a mail check runs now instead of after the full
    ''' MailCheckTimer interval.
    ''' </summary>
    Public Sub MessageQue(ByVal s As DataBase.DATA_MSG)
        Dim ns As DataBase.DATA_MSG = New DataBase.DATA_MSG
        DataBase.DATA_MSG.Copy(s, ns)
        MsgInQue.Enqueue(ns)
        m_Set.Set()
    End Sub
    ''' <summary>
    ''' Thread body: logs the mail settings, then loops until m_Done is set, with a wait, an
    ''' optional immediate check and up to three connection attempts per pass. It signals m_Kill on
    ''' the way out.
    ''' </summary>
    Private Sub Dispatch()
        Dim prt As String
        Dim inuse As Boolean = False

        ' Clears the stop flag set in the constructor a second time before the loop starts.
        m_Done = False

        prt = "POP3 Thread " & c_Version & " Started" & vbCrLf
        ' An empty account is only reported. The loop still runs and tries to connect with
        ' whatever POP3 settings exist. The password is never written to the log.
        If (g_Options.EmailAccount = "") Then
            prt = prt & "Email Account Not initialized Check System Options."

            WriteToLog(DataBase.ALERT_LEVEL.INFO, prt)
        Else
            prt = prt & "Email Account -> " & g_Options.EmailAccount & vbCrLf
            prt = prt & "Username      -> " & g_Options.POP3Username & vbCrLf
            prt = prt & "Server        -> " & g_Options.POP3Server & vbCrLf
            prt = prt & "Port          -> " & g_Options.POP3Port & vbCrLf
            prt = prt & "Secure        -> " & g_Options.POP3Secure
            WriteToLog(DataBase.ALERT_LEVEL.INFO, prt)
        End If

        Try
            ' Both the inner and outer handlers end in a log line, so an exception during one poll
            ' does not end the thread; only m_Done does.
            While (m_Done = False)
                Try

                    ' With nothing queued, the thread waits up to MailCheckTimer seconds; for
                    ' example, 60 gives a 60000 ms timeout. Each queued entry instead skips the
                    ' wait. Three MessageQue calls therefore give three back-to-back checks, and
                    ' the still-signalled m_Set then ends the next wait at once, giving a fourth.
                    If (MsgInQue.Count = 0) Then
                        'You dont know the next sleep cycle because mail may be pending.
                        If (m_Set.WaitOne(g_Options.MailCheckTimer * 1000, True)) Then
                            m_Set.Reset()
                        End If
                    Else
                        ' A queued request only wakes the mail check below.
                        MsgInQue.Dequeue()
                    End If

                    ' m_Done is tested again after the wait, so a wakeup caused by StopIt skips
                    ' the mail check and leaves the loop.
                    If (m_Done = False And inuse = False) Then
                        inuse = True 'Prevent Reentry
                        'Always Wait for check interval of mail review
                        If (CheckForMail()) Then
                            m_Set.WaitOne(2000, True)
                            WriteToLog(DataBase.ALERT_LEVEL.OFF, "Pop3 Retry 1") ' error alert 
                            If (CheckForMail()) Then
                                m_Set.WaitOne(2000, True)
                                WriteToLog(DataBase.ALERT_LEVEL.OFF, "Pop3 Retry 2") ' error alert 
                                If (CheckForMail()) Then
                                    WriteToLog(DataBase.ALERT_LEVEL.OFF, "Pop3 Error Connecting after 3 attempts") ' error alert 
                                End If
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' Logs a fixed line without the exception text. inuse is then cleared below so
                    ' the next pass can check mail again.
                    WriteToLog(DataBase.ALERT_LEVEL.OFF, "Pop3 Thread Exception Trapped Error") ' error alert 
                End Try
                inuse = False
            End While
        Catch myError As Exception
            ' Reached only if something outside the inner Try throws. It ends the loop, but still
            ' lets the code below signal m_Kill so StopIt is released.
            WriteToLog(DataBase.ALERT_LEVEL.OFF, "Pop3 Thread Exception Trapped Error") ' error alert 
        Finally
        End Try

        ' m_pForm has normally been cleared by StopIt by this point, so this line reaches the form
        ' only if the loop ended some other way.
        WriteToLog(DataBase.ALERT_LEVEL.OFF, "Pop3 Thread Stopped") ' error alert
        ' Releases StopIt; it must come after all other work in Dispatch.
        m_Kill.Set()
    End Sub
    ''' <summary>
    ''' Handles the POP3 client's DispMsg events and also takes direct progress calls. Index 2 is
    ''' moved to slot 1 with a count appended: for example, inx 2, percent 3, text "Reading" and 10
    ''' mails give slot 1 the text "Reading 3 of 10".
    ''' </summary>
    Private Sub DispPercent(ByVal inx As Integer, ByVal percent As Integer, ByVal text As String)
        If (inx = 2) Then
            inx = 1
            text = String.Format("{0} {1} of {2}", text, percent, P_NumberOfMails)
        End If
        WriteToStatusBar(inx, percent, text)
    End Sub

    ''' <summary>
    ''' Returns False when the poll completes and True when an exception escapes, for example while
    ''' connecting, reading stats or writing to the database. Errors inside one message's processing
    ''' are caught per message and do not fail the poll.
    ''' </summary>
    Private Function CheckForMail() As Boolean
        CheckForMail = False
        Try
            ' A new client is built with the current option values on every poll, so changed
            ' settings take effect at the next check.
            pop3 = New Pop3MailClient(g_Options.POP3Server, g_Options.POP3Port, g_Options.POP3Secure, g_Options.POP3Username, g_Options.POP3Password)
            ' The handler is added to the new instance each poll, and that instance is dropped at
            ' the end.
            AddHandler pop3.DispMsg, AddressOf DispPercent
            pop3.IsAutoReconnect = True
            pop3.ReadTimeout = g_Options.SMTPTimeout
            WriteToStatusBar(0, 0, String.Format("Connect To {0} ", g_Options.POP3Server))
            pop3.Connect()
            Dim mailboxSize As Integer
            ' Fills P_NumberOfMails and mailboxSize through ByRef arguments. POP3 numbers messages
            ' from 1, which matches the loop below; a count of 0 skips it.
            pop3.GetMailboxStats(P_NumberOfMails, mailboxSize)
            For i As Integer = 1 To P_NumberOfMails
                Dim mailmsg As New MAILMESSAGE_DB
                mailmsg.Dir = EMAIL_DIRECTION.Receive
                ' Starts as COMMAND_OK. ProcessMessage changes it to NEW_MSG for mail with no
                ' command, and a failed retrieval changes it to COMMAND_ERROR.
                mailmsg.Stat = EMAIL_STATUS.COMMAND_OK
                'get the new msg

                If (pop3.GetRawEmail(i, mailmsg.RawEmail) = True) Then
                    Try
                        ProcessMessage(mailmsg)
                        ' Reached only if ProcessMessage returns without throwing. A parse
                        ' exception, which ProcessMessage raises outside its own Try, therefore
                        ' leaves the message unmarked.
                        pop3.MarkReadEmail(i)
                        If (g_Options.RemoveMailMsg) Then
                        End If
                    Catch myError As Exception
                        ' Logs only the server name at INFO level; the exception itself is not
                        ' recorded.
                        Dim prt As String = String.Format("Error Receiving From {0} ", g_Options.POP3Server)
                        WriteToLog(ALERT_LEVEL.INFO, prt)
                    End Try
                Else
                    mailmsg.Stat = EMAIL_STATUS.COMMAND_ERROR
                End If
                'Log to database
                If (g_Options.DatabaseLog Or mailmsg.Stat = DataBase.EMAIL_STATUS.NEW_MSG) Then
                    ' An exception thrown here escapes to the outer handler, which ends the whole
                    ' poll with a failure result and causes a retry.
                    m_Dobj.UpdateMailMessage(mailmsg)
                    If (g_Options.Sound) Then
                        Try
                            Dim simpleSound As New System.Media.SoundPlayer()
                            ' Path is the application folder plus Sounds\newalert.wav. Loading
                            ' happens synchronously, and any failure is swallowed so a missing
                            ' sound file does not stop the poll.
                            simpleSound.SoundLocation = My.Application.Info.DirectoryPath & "\Sounds" & "\" & "newalert.wav"
                            simpleSound.Load()
                            If (simpleSound.IsLoadCompleted) Then
                                simpleSound.Play()
                            End If
                        Catch myError As Exception

                        End Try
                    End If
                End If
                'Update UI status window
                WriteToEmailMessageList(mailmsg)
            Next
            ' Reached only when every message has been handled, so "Finished" does not appear
            ' after a failed poll.
            DispPercent(1, 100, "Finished")
        Catch myError As Exception
            ' Marks the poll as failed so Dispatch retries.
            CheckForMail = True
        End Try

        ' Runs on both the success and failure paths. Clearing the field afterwards forces the
        ' next poll to build a new client.
        pop3.Disconnect()
        pop3 = Nothing
        ' Clears the progress slot, then shows the disconnect in slot 0.
        DispPercent(1, 0, "")
        WriteToStatusBar(0, 0, String.Format("Disconnect From {0} ", g_Options.POP3Server))
    End Function


    ''' <summary>
    ''' Parses one raw message and takes the first line of its plain-text part plus any JPEG image.
    ''' It then identifies the sender, stores the message and runs the command found. mailmsg is
    ''' updated in place with FromAddr, ToAddr and Stat, which CheckForMail then logs.
    ''' </summary>
    Private Sub ProcessMessage(ByRef mailmsg As DataBase.MAILMESSAGE_DB)
        Dim prt As String = "Received Command"
        Dim msg As New DATA_MSG
        Dim bodyReplyText As String = Nothing
        Dim bodyReplyImage As Image = Nothing
        Dim replyMsg As New MAILMESSAGE_DB
        Dim newUser As Boolean = False
        Dim regUser As USER_INFO
        Dim smtpMailParse As New Pop3MimeParse
        Dim parseEmail As DalberexMailMessage
        Dim sendSubject As String = Nothing
        Dim setPicture As Boolean = True
        Dim defImage As Boolean = False
        ' Parsing sits outside the Try, so a parser exception goes to CheckForMail's per-message
        ' handler and the message is not marked read.
        parseEmail = smtpMailParse.ParseEmail(mailmsg.RawEmail)
        Try
            If (Not (parseEmail Is Nothing)) Then
                ' Top-level parts are scanned in order, and each matching part overwrites the
                ' earlier result, so the last plain-text part and the last JPEG win.
                If (parseEmail.Entities.Count > 0) Then
                    For Each item As DalberexMailMessage In parseEmail.Entities
                        If item.MediaMainType = "text" And item.MediaSubType = "plain" Then
                            ' Only element 0, the text before the first line break, can become the
                            ' command line.
                            Dim fbody() As String = item.Body.Split(vbCrLf)
                            ' A doubled leading dot is reduced to one. Mid is 1-based, so Mid(s,
                            ' 2, Len - 1) drops the first character: "..reg Smith" becomes ".reg
                            ' Smith".
                            If (fbody(0).StartsWith("..")) Then
                                bodyReplyText = Mid(fbody(0), 2, fbody(0).Length - 1)
                            Else
                                bodyReplyText = fbody(0)
                            End If
                            sendSubject = parseEmail.Subject
                        End If
                        If item.MediaMainType = "multipart" And item.MediaSubType = "alternative" Then
                            For Each entity As DalberexMailMessage In item.Entities
                                If entity.MediaMainType = "text" And entity.MediaSubType = "plain" Then
                                    Dim fbody() As String = entity.Body.Split(vbCrLf)
                                    If (fbody(0).StartsWith("..")) Then
                                        ' The length given to Mid comes from the whole body, but
                                        ' Mid stops at the end of the string, so this returns the
                                        ' rest of the first line without its first character.
                                        bodyReplyText = Mid(fbody(0).Trim(vbLf), 2, entity.Body.Length - 1)
                                    Else
                                        bodyReplyText = fbody(0).Trim(vbCr)
                                    End If
                                    ' In this branch the subject comes from the alternative part,
                                    ' not from the outer message.
                                    sendSubject = item.Subject
                                End If
                            Next
                        End If
                        If item.MediaMainType = "multipart" And item.MediaSubType = "mixed" Then
                        End If

                        If item.MediaMainType = "image" And item.MediaSubType = "jpeg" Then
                            bodyReplyImage = Image.FromStream(item.ContentStream)
                        End If
                    Next
                Else
                    ' Single-part messages are used only when they are text/plain; any other type
                    ' leaves bodyReplyText as Nothing.
                    If parseEmail.MediaMainType = "text" And parseEmail.MediaSubType = "plain" Then
                        Dim fbody() As String = parseEmail.Body.Split(vbCrLf)
                        If (fbody(0).StartsWith("..")) Then
                            bodyReplyText = Mid(fbody(0), 2, fbody(0).Length - 1)
                        Else
                            bodyReplyText = fbody(0)
                        End If
                        sendSubject = parseEmail.Subject
                    End If
                End If
            End If
            'Now If it is in the correct from
            regUser = m_Dobj.FindUserFromCellPhone(parseEmail.From.Address)
            ' The sender is first matched as a cell-phone address and then as an email address. If
            ' parsing returned Nothing, reading From throws, and the handler below logs the bare
            ' exception message.
            If (regUser Is Nothing) Then
                regUser = m_Dobj.FindUserFromEmailAddress(parseEmail.From.Address)
            End If
            If (Not (regUser Is Nothing)) Then
                ' When the sender is a known member, the stored From becomes the member's full
                ' name instead of the raw address.
                mailmsg.FromAddr = regUser.Name.FullName(True)
            End If
            mailmsg.ToAddr = g_Options.EmailName
            ' The message is stored before any command runs, so it is kept even if the command
            ' fails or exits early.
            m_Dobj.AddNewMailMessage(mailmsg)


            ' Without a plain-text part, nothing is dispatched and the Else branch logs an invalid
            ' body.
            If (Not (bodyReplyText Is Nothing)) Then
                'Process commands
                bodyReplyText = bodyReplyText.Trim
                ' After trimming, only the first line-feed-separated line is examined.
                Dim bd() As String = bodyReplyText.Split(vbLf)
                Dim cmd As TTCOMANDS = TTCOMANDS.INVALID
                Dim ParmData As String = ""
                If Not bd Is Nothing Then
                    ' ind ends the command word: it is the first space, or the line's length when
                    ' there is none. The text after it becomes ParmData.
                    Dim ind As Integer = bd(0).IndexOf(" ")
                    If (ind = -1) Then
                        ind = bd(0).Length
                    End If
                    'Confirm we have a valid command
                    If ind <> -1 AndAlso bd.Length > 0 Then
                        'Confirm we have a valid command like
                        If bd(0).ToLower.StartsWith(".reg") Then
                            cmd = TTCOMANDS.REGISTER
                        ElseIf (bd(0).ToLower.StartsWith(".sa")) Then
                            cmd = TTCOMANDS.SENDALL
                        ElseIf (bd(0).ToLower.StartsWith(".sm")) Then
                            cmd = TTCOMANDS.SENDMEMBER
                        ElseIf (bd(0).ToLower.StartsWith(".sg")) Then
                            cmd = TTCOMANDS.SENDGROUP
                        ElseIf (bd(0).ToLower.StartsWith(".info")) Then
                            cmd = TTCOMANDS.SENDINFO
                        ElseIf (bd(0).ToLower.StartsWith(".help")) Then
                            cmd = TTCOMANDS.SENDHELP
                        ElseIf (bd(0).ToLower.StartsWith(".se")) Then
                            cmd = TTCOMANDS.SENDEMERGENCYCONTACT
                        ElseIf (bd(0).ToLower.StartsWith(".pic")) Then
                            cmd = TTCOMANDS.UPDATEPIC
                        ElseIf (bd(0).ToLower.StartsWith(".msg")) Then
                            cmd = TTCOMANDS.SYSMESSAGE
                        ElseIf (bd(0).StartsWith(".")) Then
                            cmd = TTCOMANDS.UNKNOWN
                        End If
                        If (cmd <> TTCOMANDS.INVALID AndAlso bd(0).Length - ind > 0) Then
                            ' Example: ".sm Smith hi there" gives ind 3. Mid from position 4
                            ' returns " Smith hi there", and Trim leaves "Smith hi there". With no
                            ' space, ind equals the length and ParmData stays "".
                            ParmData = Trim(Mid(bd(0), ind + 1, bd(0).Length - ind))
                        End If
                    End If
                End If
                ' The shared header is filled once for all forwarding commands: POP3 to
                ' SMTPRESPONSE, the parsed message in DataObj and the sender in OrigUser.
                ' OrigUserID is set only for known members.
                If (cmd <> TTCOMANDS.INVALID) Then
                    msg.Src_ID = DataBase.HDR_ID.POP3
                    msg.Dest_ID = DataBase.HDR_ID.SMTPRESPONSE
                    msg.Msg_Type = DataBase.HDR_TYPE.EMAIL_SEND
                    msg.OrigUser = parseEmail.From
                    If (Not (regUser Is Nothing)) Then
                        msg.OrigUserID = regUser.InxID
                    End If
                    msg.Str1 = sendSubject
                    msg.Str3 = Nothing 'not used
                    msg.Parm1 = 1  'retry times
                    msg.DataObj = parseEmail
                    Select Case cmd
                        Case TTCOMANDS.UPDATEPIC
                            ' Only known members can change a picture. The reply body here is
                            ' still the initial "Received Command", and Exit Sub skips the final
                            ' log line.
                            If regUser Is Nothing Then
                                WriteToEmailAddress(parseEmail.From, "User not Found", prt)
                                Exit Sub
                            End If
                            Dim changes As String = ""
                            ' The member is modified even when no JPEG came with the message; the
                            ' profile is then rewritten with an empty change list.
                            regUser.Status = USER_STATUS.UT_MODIFY
                            If (bodyReplyImage IsNot Nothing) Then
                                regUser.PhotoImage = bodyReplyImage
                                changes = changes & "Update Photo Image" & vbCrLf
                                defImage = True
                            End If

                            Try
                                m_Dobj.ModUser(regUser)
                                ModTreeMember(regUser)
                                prt = String.Format("Profile {0} Updated From Address <{1}> {2}", regUser.Name.FullName(True), parseEmail.From.Address, vbCrLf & changes)
                            Catch myError As Exception
                                ' On a database error the exception text goes to the log, and the
                                ' sender receives the fixed text "Image Updated" in place of the
                                ' profile summary.
                                prt = myError.Message
                                WriteToLog(ALERT_LEVEL.OFF, prt)
                                prt = "Image Updated"
                            End Try
                            ' The confirmation goes back to the sender's address, labelled with
                            ' the member's full name.
                            WriteToEmailAddress(New EMAIL_ADDRESS(parseEmail.From.Address, regUser.Name.FullName(True)), "Pic Confirmation", prt)
                        Case TTCOMANDS.REGISTER
                            ' Name search runs only for senders who are not yet linked to a member
                            ' by phone or email.
                            If regUser Is Nothing Then
                                'We want to make sure we replace a temp user
                                Dim us() As USER_INFO = Nothing
                                Dim rest As String = Nothing
                                ' Without a name after ".reg", the name falls back to the sender's
                                ' display name, then to the address user part for non-phone
                                ' senders. A phone sender with neither gets a "Reg Error" reply.
                                If (ParmData.Length = 0) Then
                                    If (parseEmail.From.DisplayName <> "") Then
                                        ParmData = parseEmail.From.DisplayName
                                    Else
                                        If (Not parseEmail.From.isPhone) Then
                                            ParmData = parseEmail.From.User
                                        End If
                                    End If
                                    If (ParmData.Length = 0) Then
                                        prt = "Invalid Command"
                                        WriteToEmailAddress(parseEmail.From, "Reg Error", prt)
                                        Exit Sub
                                    End If
                                End If
                                Dim nameInput As String = ParmData
                                ' FindUserFromInput rewrites nameInput to the matched member's
                                ' "First Last", and ParmData is set from it below. rest receives
                                ' any words after the name.
                                us = FindUserFromInput(nameInput, rest)
                                If (Not us Is Nothing) Then
                                    If (us.Length = 1) Then
                                        ' A member already reached at another address of this kind
                                        ' is not taken over by a new sender.
                                        If (If(parseEmail.From.isPhone, us(0).CellPhoneNumber, us(0).Email_Address) <> "") Then
                                            prt = "User Already Registered"
                                            WriteToEmailAddress(parseEmail.From, "Reg Error", prt)
                                            Exit Sub
                                        End If
                                        regUser = us(0)
                                        ParmData = nameInput
                                        setPicture = False
                                    End If
                                    ' Several matches are refused rather than guessed between.
                                    If (us.Length > 1) Then
                                        prt = "User Name Not Unique"
                                        WriteToEmailAddress(parseEmail.From, "Reg Error", prt)
                                        Exit Sub
                                    End If
                                End If
                            End If
                            Dim changes As String = ""
                            ' With no match, a new member is built from ParmData; otherwise the
                            ' found member is updated.
                            If (regUser Is Nothing) Then
                                regUser = New USER_INFO
                                regUser.Name.SetName(ParmData)
                                regUser.Status = USER_STATUS.UT_NEW_USER
                            Else
                                regUser.Status = USER_STATUS.UT_MODIFY
                            End If
                            If (bodyReplyImage IsNot Nothing) Then
                                regUser.PhotoImage = bodyReplyImage
                                changes = changes & "Update Photo Image" & vbCrLf
                                ' defImage is set only for existing members who send a photo. In
                                ' the phone branch below it then stops the cell provider from
                                ' being changed.
                                If (regUser.Status = USER_STATUS.UT_MODIFY) Then
                                    defImage = True
                                End If
                            End If
                            ' The phone number is the address's user part, and the provider is
                            ' looked up from its host. Example: an existing member re-registering
                            ' from a phone with a JPEG attached keeps the old CellProvider, though
                            ' GetProvider still runs and may add a new option.
                            If (parseEmail.From.isPhone) Then
                                If (regUser.CellPhoneNumber <> parseEmail.From.User) Then
                                    changes = changes & "Update Cell Number" & vbCrLf
                                End If
                                regUser.CellPhoneNumber = parseEmail.From.User
                                Dim provide As String = GetProvider(parseEmail.From.Host)
                                If Not (regUser.CellProvider = provide) And defImage = False Then
                                    changes = changes & "Update Cell Provider" & vbCrLf
                                    regUser.CellProvider = provide
                                End If
                                regUser.Text_Send = True
                                ' A description is filled in only when empty, so a member's
                                ' existing text is kept.
                                If (regUser.Description = "") Then
                                    regUser.Description = "Registered from Text Message"
                                End If
                            Else
                                ' Email senders have their email address replaced with the From
                                ' address; the "changes" text records it only when it differs.
                                If (regUser.Email_Address <> parseEmail.From.Address) Then
                                    changes = changes & "Update Email Address" & vbCrLf
                                End If
                                regUser.Email_Address = parseEmail.From.Address
                                If (regUser.Description = "") Then
                                    regUser.Description = "Registered from Email Message"
                                End If
                            End If
                            Try
                                ' Add versus modify follows the Status set above, and the tree is
                                ' updated only after the database call succeeds.
                                If regUser.Status = USER_STATUS.UT_NEW_USER Then
                                    m_Dobj.AddUser(regUser)
                                    AddTreeMember(regUser)
                                    prt = String.Format("Registering {0} with {1} from Address <{2}> on the {3} Messaging Service", regUser.Name.FullName(True), g_Options.ClubName, parseEmail.From.Address, My.Application.Info.Title)
                                Else
                                    m_Dobj.ModUser(regUser)
                                    ModTreeMember(regUser)
                                    prt = String.Format("Profile {0} Updated From Address <{1}> {2}", regUser.Name.FullName(True), parseEmail.From.Address, vbCrLf & changes)
                                End If
                            Catch myError As Exception
                                ' Database errors are logged, and the sender is still sent a
                                ' confirmation with the fixed body "Profile Updated".
                                prt = myError.Message
                                WriteToLog(ALERT_LEVEL.OFF, prt)
                                prt = "Profile Updated"
                            End Try
                            WriteToEmailAddress(New EMAIL_ADDRESS(parseEmail.From.Address, regUser.Name.FullName(True)), "Reg Confirmation", prt)
                        Case TTCOMANDS.SENDEMERGENCYCONTACT
                            prt = String.Format("Processing SENDEMERGENCYCONTACT")
                            ' The forwarding commands here act only for known members. Unknown
                            ' senders get no reply; only the log line records them.
                            If regUser IsNot Nothing Then
                                msg.Msg_Var = HDR_VAR.FORWARDEMERGENCYCONTACTINFO
                                msg.Str2 = ParmData 'User to emergency contact
                                ReplyMessage(msg)
                            Else
                                prt = String.Format("Received Invalid user <{0}>{1}", parseEmail.From.DisplayName, parseEmail.From.Address)
                            End If
                        Case TTCOMANDS.SENDALL
                            prt = String.Format("Processing SENDALL")
                            If regUser IsNot Nothing Then
                                msg.Msg_Var = DataBase.HDR_VAR.FORWARDSENDALL
                                msg.Str2 = ParmData 'Message
                                ' Str3 = "ALL" marks a send-to-all; the other forwards leave Str3
                                ' as Nothing.
                                msg.Str3 = "ALL"
                                ReplyMessage(msg)
                            Else
                                prt = String.Format("Received Invalid user <{0}>{1}", parseEmail.From.DisplayName, parseEmail.From.Address)
                            End If
                        Case TTCOMANDS.SENDMEMBER
                            prt = String.Format("Processing SENDMEMBER")
                            If regUser IsNot Nothing Then
                                msg.Msg_Var = DataBase.HDR_VAR.FORWARDSENDMEMBER
                                msg.Str2 = ParmData 'Message
                                ReplyMessage(msg)
                            Else
                                prt = String.Format("Received Invalid user <{0}>{1}", parseEmail.From.DisplayName, parseEmail.From.Address)
                            End If
                        Case TTCOMANDS.SENDGROUP
                            prt = String.Format("Processing SENDGROUP")
                            If regUser IsNot Nothing Then
                                msg.Msg_Var = DataBase.HDR_VAR.FORWARDSENDGROUP
                                msg.Str2 = ParmData 'Message
                                ReplyMessage(msg)
                            Else
                                prt = String.Format("Received Invalid user <{0}>{1}", parseEmail.From.DisplayName, parseEmail.From.Address)
                            End If
                        Case TTCOMANDS.SENDINFO
                            prt = String.Format("Processing SENDINFO")
                            If regUser IsNot Nothing Then
                                msg.Msg_Var = DataBase.HDR_VAR.FORWARDSENDINFO
                                msg.Str2 = ParmData 'Message
                                ReplyMessage(msg)
                            Else
                                prt = String.Format("Received Invalid user <{0}>{1}", parseEmail.From.DisplayName, parseEmail.From.Address)
                            End If
                        Case TTCOMANDS.SENDHELP
                            ' Help is sent whether or not the sender is registered. Phones get
                            ' compact text with an empty subject, and others get labelled lines
                            ' under "Information".
                            If parseEmail.From.isPhone Then
                                prt = ".sm last(,first) msg" & vbCrLf &
                                 ".sg group message" & vbCrLf &
                                 ".reg first last" & vbCrLf &
                                 "     last, first" & vbCrLf &
                                 ".info last(,first)" & vbCrLf &
                                 ".se last(,first)"

                                WriteToEmailAddress(parseEmail.From, "", prt)
                            Else
                                prt = "Send Message  .sm last(,first) message" & vbCrLf &
                                    "Send Group    .sg group message" & vbCrLf &
                                    "Register      .reg first last" & vbCrLf &
                                    "                   last, first" & vbCrLf &
                                    "Information   .info last<,first>" & vbCrLf &
                                    "Emergency     .se last(,first)"

                                WriteToEmailAddress(parseEmail.From, "Information", prt)
                            End If
                            ' The help text in prt is replaced so the log shows only that help was
                            ' handled.
                            prt = String.Format("Processing Help Message")
                        ' Forwarded whether or not the sender is registered, with the rest of the
                        ' line in Str2.
                        Case TTCOMANDS.SYSMESSAGE
                            prt = String.Format("Processing Test Message")
                            msg.Msg_Var = CType(-14, DataBase.HDR_VAR)
                            msg.Str2 = ParmData 'Message
                            ReplyMessage(msg)
                        ' Only UNKNOWN can reach here, since INVALID never enters this Select.
                        Case Else
                            WriteToEmailAddress(parseEmail.From, "Invalid", "Command")
                            prt = String.Format("Received Invalid Command, From <{0}>", parseEmail.From.Address)
                    End Select
                Else
                    ' Mail with no command is not logged here. Its NEW_MSG status makes
                    ' CheckForMail store it and play the alert even with database logging off.
                    prt = ""
                    mailmsg.Stat = DataBase.EMAIL_STATUS.NEW_MSG
                End If
            Else
                ' Reached when no plain-text part was found.
                prt = String.Format("Received Invalid Body <{0}>{1}", parseEmail.From.DisplayName, parseEmail.From.Address)
            End If
        Catch myerror As Exception
            ' Includes the sender when parsing succeeded, which the early From lookup needs.
            If (Not (parseEmail Is Nothing)) Then
                prt = String.Format("Received Error in Message From <{0}>{1}" & vbCrLf & myerror.Message, parseEmail.From.DisplayName, parseEmail.From.Address)
            Else
                prt = myerror.Message
            End If
        End Try
        ' Empty text means a plain message with nothing to report; Exit Sub paths never reach this
        ' line.
        If (prt <> "") Then
            WriteToLog(ALERT_LEVEL.INFO, prt)
        End If
    End Sub

    ''' <summary>
    ''' Maps a phone address host to a provider code through the "TextServices" options, comparing
    ''' Parm1 without regard to case. An unseen host is stored as a new option with Type in upper
    ''' case and Parm1 in lower case, and the upper-case form is returned.
    ''' </summary>
    Private Function GetProvider(ByRef pro As String) As String
        Dim found As Boolean = False
        ' A Nothing result is treated as no match, so the first host seen creates the option
        ' list's first entry.
        Dim services() As OPTION_INFO = m_Dobj.GetAllOptions("TextServices")
        Dim service As OPTION_INFO = Nothing
        If (Not (services Is Nothing)) Then
            ' The loop reuses the outer variable, so after Exit For it still holds the matching
            ' option whose Type is returned.
            For Each service In services
                If (service.Parm1.ToUpper = pro.ToUpper) Then
                    found = True
                    Exit For
                End If
            Next
        End If
        ' When no match is found, service may still hold the last option scanned, so it is
        ' replaced here before use.
        If (found = False) Then
            service = New OPTION_INFO
            service.Category = "TextServices"
            service.Type = pro.ToUpper
            service.Parm1 = pro.ToLower
            service.Description = "New TextServices added in from the Web"
            m_Dobj.AddOption(service)
            WriteToLog(ALERT_LEVEL.INFO, String.Format("TextServices {0} Added", service.Parm1))
        End If
        Return service.Type
    End Function
#End Region
    ''' <summary>
    ''' Resolves a member name typed in a command. It returns the matches, or Nothing if there are
    ''' none. The ByRef input is rewritten to "First Last" (of the first match, or of the parsed
    ''' words), and the words after the name are appended to outmsg.
    ''' </summary>
    Public Function FindUserFromInput(ByRef input As String, ByRef outmsg As String) As USER_INFO()
        Dim users() As USER_INFO = Nothing
        Dim nameWords As Integer = 0
        Dim first As String = Nothing
        Dim last As String = Nothing
        ' A Nothing token list returns at once, leaving input and outmsg untouched.
        Dim words() As String = StrTok(input.Trim, " ")
        If (words Is Nothing) Then
            Return Nothing
        End If
        Try
            'now try for the name
            If (words(0).Contains(",")) Then
                Dim parts() As String = StrTok(words(0).Trim, ",")
                If (parts.Length = 2) Then
                    last = parts(0).Trim
                    first = parts(1).Trim
                    nameWords = 1
                Else
                    last = parts(0).Trim
                    first = words(1).Trim
                End If
            Else
                ' Without a comma the order is "First Last". A missing last name stays Nothing;
                ' appending "%" then gives just "%", because VB concatenation treats Nothing as
                ' empty.
                first = words(0).Trim
                If (words.Length > 1) Then
                    last = words(1).Trim
                End If
            End If
            'first try looking for exact
            'Now Look for User
            users = m_Dobj.LookupUser(first & "%", Nothing, last & "%", Nothing)
            If (users Is Nothing) Then
                users = m_Dobj.LookupUser(last & "%", Nothing, first & "%", Nothing)
                If (users Is Nothing) Then
                    users = m_Dobj.LookupUser(Nothing, Nothing, first & "%", Nothing)
                    If (users Is Nothing) Then
                        users = m_Dobj.LookupUser(first & "%", Nothing, Nothing, Nothing)
                        If (users Is Nothing) Then
                            ' Reached when all four lookups fail; the name-word count stays 0.
                            GoTo DoDamage
                        Else
                            nameWords = 1
                        End If
                    Else
                        nameWords = 1
                    End If
                Else
                    If (nameWords = 0) Then nameWords = 2
                End If
            Else
                If (nameWords = 0) Then nameWords = 2
            End If
' The nickname and player-number fallbacks use the whole input string. ReDim Preserve on a Nothing
' array creates a one-element array to hold the single result.
DoDamage:
            'Then Nickname
            If (users Is Nothing) Then
                Dim user As USER_INFO = m_Dobj.LookupNickname(input)
                If Not (user Is Nothing) Then
                    ReDim Preserve users(0)
                    users(0) = user
                    nameWords = 1
                End If
            End If
            If (users Is Nothing) Then
                Dim user As USER_INFO = m_Dobj.LookupPlayerNumber(input)
                If Not (user Is Nothing) Then
                    ReDim Preserve users(0)
                    users(0) = user
                    nameWords = 1
                End If
            End If
            'at this point we have to modify the original string to return the message
            If (nameWords < words.Length) Then
                For i As Integer = nameWords To words.Length - 1
                    outmsg = outmsg & words(i)
                    If (i + 1 <= words.Length - 1) Then
                        outmsg = outmsg & " "
                    End If
                Next
            End If
            'Modify input, so that it can fed to user database
            input = ""
            If (users Is Nothing) Then
                If (first IsNot Nothing) Then
                    input = first
                End If
                If (last IsNot Nothing) Then
                    If (input <> "") Then
                        input = input & " "
                    End If
                    input = input & last
                End If
            Else
                ' Only the first match is used for the rewrite, even when several were found.
                If (users(0).Name.FirstName IsNot Nothing) Then
                    input = users(0).Name.FirstName
                End If
                If (users(0).Name.LastName IsNot Nothing) Then
                    If (input <> "") Then
                        input = input & " "
                    End If
                    input = input & users(0).Name.LastName
                End If

            End If
        Catch myerror As Exception

        End Try

        ' An exception is swallowed, so the caller can get the matches found so far with input
        ' only partly rewritten.
        Return users
    End Function

    ''' <summary>
    ''' Parses, identifies and stores a message like ProcessMessage, but parsing sits inside the
    ''' Try. Each forward command splits its own target from the text, unknown senders get a "Failed
    ''' to Process" reply, and any recognised command marks the mail NEW_MSG.
    ''' </summary>
    Private Sub ProcessMessageOld(ByRef mailmsg As DataBase.MAILMESSAGE_DB)
        Dim prt As String = "Received Command"
        Dim msg As New DATA_MSG
        Dim bodyReplyText As String = Nothing
        Dim bodyReplyImage As Image = Nothing
        Dim replyMsg As New MAILMESSAGE_DB
        Dim newUser As Boolean = False
        Dim regUser As USER_INFO
        Dim smtpMailParse As New Pop3MimeParse
        Dim parseEmail As DalberexMailMessage = Nothing
        Dim sendSubject As String = Nothing
        Try
            parseEmail = smtpMailParse.ParseEmail(mailmsg.RawEmail)
            If (Not (parseEmail Is Nothing)) Then
                If (parseEmail.Entities.Count > 0) Then
                    For Each item As DalberexMailMessage In parseEmail.Entities
                        If item.MediaMainType = "text" And item.MediaSubType = "plain" Then
                            Dim fbody() As String = item.Body.Split(vbCrLf)
                            If (fbody(0).StartsWith("..")) Then
                                bodyReplyText = Mid(fbody(0), 2, fbody(0).Length - 1)
                            Else
                                bodyReplyText = fbody(0)
                            End If
                            sendSubject = parseEmail.Subject
                        End If
                        If item.MediaMainType = "multipart" And item.MediaSubType = "alternative" Then
                            For Each entity As DalberexMailMessage In item.Entities
                                If entity.MediaMainType = "text" And entity.MediaSubType = "plain" Then
                                    Dim fbody() As String = entity.Body.Split(vbCrLf)
                                    If (fbody(0).StartsWith("..")) Then
                                        bodyReplyText = Mid(fbody(0).Trim(vbLf), 2, entity.Body.Length - 1)
                                    Else
                                        bodyReplyText = fbody(0).Trim(vbCr)
                                    End If
                                    sendSubject = item.Subject
                                End If
                            Next
                        End If
                        If item.MediaMainType = "multipart" And item.MediaSubType = "mixed" Then
                        End If

                        If item.MediaMainType = "image" And item.MediaSubType = "jpeg" Then
                            bodyReplyImage = Image.FromStream(item.ContentStream)
                        End If
                    Next
                Else
                    If parseEmail.MediaMainType = "text" And parseEmail.MediaSubType = "plain" Then
                        Dim fbody() As String = parseEmail.Body.Split(vbCrLf)
                        If (fbody(0).StartsWith("..")) Then
                            bodyReplyText = Mid(fbody(0), 2, fbody(0).Length - 1)
                        Else
                            bodyReplyText = fbody(0)
                        End If
                        sendSubject = parseEmail.Subject
                    End If
                End If
            End If
            'Now If it is in the correct from
            regUser = m_Dobj.FindUserFromCellPhone(parseEmail.From.Address)
            If (regUser Is Nothing) Then
                regUser = m_Dobj.FindUserFromEmailAddress(parseEmail.From.Address)
            End If
            If (Not (regUser Is Nothing)) Then
                mailmsg.FromAddr = regUser.Name.FullName(True)
            End If
            mailmsg.ToAddr = g_Options.EmailName
            m_Dobj.AddNewMailMessage(mailmsg)


            If (Not (bodyReplyText Is Nothing)) Then
                'Process commands
                bodyReplyText = bodyReplyText.Trim
                ' Only the first line-feed-separated line is used. The prefix list here has no
                ' ".pic" and no fallback for other dot words.
                Dim bd() As String = bodyReplyText.Split(vbLf)
                Dim cmd As TTCOMANDS = TTCOMANDS.INVALID

                Dim ParmData As String = ""
                If Not bd Is Nothing Then
                    Dim ind As Integer = bd(0).IndexOf(" ")
                    If (ind = -1) Then
                        ind = bd(0).Length
                    End If
                    'Confirm we have a valid command
                    If ind <> -1 AndAlso bd.Length > 0 Then
                        'Confirm we have a valid command like
                        If bd(0).ToLower.StartsWith(".reg") Then
                            cmd = TTCOMANDS.REGISTER
                        ElseIf (bd(0).ToLower.StartsWith(".sa")) Then
                            cmd = TTCOMANDS.SENDALL
                        ElseIf (bd(0).ToLower.StartsWith(".sm")) Then
                            cmd = TTCOMANDS.SENDMEMBER
                        ElseIf (bd(0).ToLower.StartsWith(".sg")) Then
                            cmd = TTCOMANDS.SENDGROUP
                        ElseIf (bd(0).ToLower.StartsWith(".info")) Then
                            cmd = TTCOMANDS.SENDINFO
                        ElseIf (bd(0).ToLower.StartsWith(".help")) Then
                            cmd = TTCOMANDS.SENDHELP
                        ElseIf (bd(0).ToLower.StartsWith(".se")) Then
                            cmd = TTCOMANDS.SENDEMERGENCYCONTACT
                        ElseIf (bd(0).ToLower.StartsWith(".msg")) Then
                            cmd = TTCOMANDS.SYSMESSAGE
                        End If
                        If (cmd <> TTCOMANDS.INVALID AndAlso bd(0).Length - ind > 0) Then
                            ParmData = Trim(Mid(bd(0), ind + 1, bd(0).Length - ind))
                        End If
                    End If
                End If
                If (cmd <> TTCOMANDS.INVALID) Then
                    Select Case cmd
                        Case TTCOMANDS.SENDEMERGENCYCONTACT
                            If (Not (regUser Is Nothing)) Then
                                ' The first word is the target and the rest is the text. ".se
                                ' Smith call me" gives target "Smith" and text "call me". A single
                                ' word leaves the text as Nothing.
                                Dim ind As Integer = ParmData.IndexOf(" ")
                                Dim userRequesting As String
                                If (ind = -1) Then
                                    ind = ParmData.Length
                                    userRequesting = Trim(Mid(ParmData, 1, ind))
                                    ParmData = Nothing
                                Else
                                    userRequesting = Trim(Mid(ParmData, 1, ind))
                                    ParmData = Trim(Mid(ParmData, ind + 1, ParmData.Length - ind))
                                End If
                                msg.Src_ID = DataBase.HDR_ID.POP3
                                msg.Dest_ID = DataBase.HDR_ID.SMTPRESPONSE
                                msg.Msg_Type = DataBase.HDR_TYPE.EMAIL_SEND
                                msg.Msg_Var = DataBase.HDR_VAR.FORWARDEMERGENCYCONTACTINFO
                                msg.OrigUser = parseEmail.From
                                msg.OrigUserID = regUser.InxID
                                msg.Str1 = sendSubject
                                msg.Str2 = ParmData
                                msg.Str3 = userRequesting 'To Whom
                                msg.DataObj = parseEmail
                                msg.Parm1 = 1  'retry times
                                ReplyMessage(msg)
                                prt = String.Format("Received Command to Send Emergency Contact to {0}, From <{1}>", userRequesting, regUser.Name.FullName(True))
                            Else
                                WriteToEmailAddress(parseEmail.From, parseEmail.Subject, "Failed to Process, Invalid User")
                            End If
                        Case TTCOMANDS.REGISTER
                            Dim name As New USER_NAME_INFO
                            Dim addressKind As String = ""
                            ' Registration looks up the member by full name built from ParmData,
                            ' and only when no phone or email match was found earlier.
                            name.SetName(ParmData)
                            If (regUser Is Nothing) Then
                                regUser = m_Dobj.GetUser(name.FullName(newUser))
                            End If
                            If regUser Is Nothing Then
                                regUser = New USER_INFO
                                regUser.Status = USER_STATUS.UT_NEW_USER
                                regUser.Name = name
                            Else
                                regUser.Status = USER_STATUS.UT_MODIFY
                            End If
                            If parseEmail.From.isPhone Then
                                regUser.CellPhoneNumber = parseEmail.From.User
                                ' The cell provider is replaced on every phone registration here,
                                ' with no photo-related exception.
                                regUser.CellProvider = GetProvider(parseEmail.From.Host)
                                regUser.Text_Send = True
                                addressKind = "Text"
                            Else
                                regUser.Email_Address = parseEmail.From.Address
                                addressKind = "Email"
                            End If
                            If regUser.Description = "" Then
                                regUser.Description = "Registered from " & addressKind & " Message"
                            End If
                            If Not bodyReplyImage Is Nothing Then
                                regUser.PhotoImage = bodyReplyImage
                            End If
                            Try
                                If (regUser.Status = USER_STATUS.UT_NEW_USER) Then
                                    m_Dobj.AddUser(regUser)
                                    AddTreeMember(regUser)
                                    prt = String.Format("Registering {0} with {1} from {2} Address <{3}> on the {4} Messaging Service", regUser.Name.FullName(True), g_Options.ClubName, addressKind, parseEmail.From.Address, My.Application.Info.Title)
                                Else
                                    m_Dobj.ModUser(regUser)
                                    ModTreeMember(regUser)
                                    prt = String.Format("Profile {0} Updated with New {1} Address of <{2}>", regUser.Name.FullName(True), addressKind, parseEmail.From.Address)
                                End If
                            Catch myError As Exception
                                prt = myError.Message
                                WriteToLog(ALERT_LEVEL.OFF, prt)
                                prt = "Profile Updated"
                            End Try
                            WriteToEmailAddress(parseEmail.From, "Confirmation", prt)
                        Case TTCOMANDS.SENDALL
                            If (Not (regUser Is Nothing)) Then
                                msg.Src_ID = DataBase.HDR_ID.POP3
                                msg.Dest_ID = DataBase.HDR_ID.SMTPRESPONSE
                                msg.Msg_Type = DataBase.HDR_TYPE.EMAIL_SEND
                                msg.Msg_Var = DataBase.HDR_VAR.FORWARDSENDALL
                                msg.OrigUser = parseEmail.From
                                msg.OrigUserID = regUser.InxID
                                msg.Str1 = sendSubject
                                msg.Str2 = ParmData
                                msg.Str3 = "ALL"
                                msg.DataObj = parseEmail
                                msg.Parm1 = 1  'retry times
                                ReplyMessage(msg)
                                prt = String.Format("Received Send All Message From <{0}>", regUser.Name.FullName(True))
                            Else
                                WriteToEmailAddress(parseEmail.From, parseEmail.Subject, "Failed to Process, Invalid User")
                            End If

                        Case TTCOMANDS.SENDMEMBER
                            If (Not (regUser Is Nothing)) Then
                                Dim ind As Integer
                                Dim msgorign As Integer
                                ' The target ends at the first space after the first comma, so
                                ' "Smith,John see you" gives target "Smith,John" and text "see
                                ' you". Without a comma the search starts at 0, and the first word
                                ' is the target.
                                msgorign = ParmData.IndexOf(",")
                                If (msgorign = -1) Then
                                    msgorign = 0
                                End If
                                ind = ParmData.IndexOf(" ", msgorign)
                                Dim userRequesting As String
                                If (ind = -1) Then
                                    ind = ParmData.Length
                                    userRequesting = Trim(Mid(ParmData, 1, ind))
                                    ParmData = Nothing
                                Else
                                    userRequesting = Trim(Mid(ParmData, 1, ind))
                                    ParmData = Trim(Mid(ParmData, ind + 1, ParmData.Length - ind))
                                End If
                                msg.Src_ID = DataBase.HDR_ID.POP3
                                msg.Dest_ID = DataBase.HDR_ID.SMTPRESPONSE
                                msg.Msg_Type = DataBase.HDR_TYPE.EMAIL_SEND
                                msg.Msg_Var = DataBase.HDR_VAR.FORWARDSENDMEMBER
                                msg.OrigUser = parseEmail.From
                                msg.OrigUserID = regUser.InxID
                                msg.Str1 = sendSubject
                                msg.Str2 = ParmData
                                msg.Str3 = userRequesting 'To Whom
                                msg.DataObj = parseEmail
                                msg.Parm1 = 1  'retry times
                                ReplyMessage(msg)
                                prt = String.Format("Received Command to Send Message to {0}, From <{1}>", userRequesting, regUser.Name.FullName(True))
                            Else
                                WriteToEmailAddress(parseEmail.From, parseEmail.Subject, "Failed to Process, Invalid User")
                            End If
                        Case TTCOMANDS.SENDGROUP
                            If (Not (regUser Is Nothing)) Then
                                ' The group name is the first word, and the rest is the message,
                                ' which is Nothing when only the group is given.
                                Dim ind As Integer = ParmData.IndexOf(" ")
                                Dim toWhom As String
                                If (ind = -1) Then
                                    ind = ParmData.Length
                                    toWhom = Trim(Mid(ParmData, 1, ind))
                                    ParmData = Nothing
                                Else
                                    toWhom = Trim(Mid(ParmData, 1, ind))
                                    ParmData = Trim(Mid(ParmData, ind + 1, ParmData.Length - ind))
                                End If
                                msg.Src_ID = DataBase.HDR_ID.POP3
                                msg.Dest_ID = DataBase.HDR_ID.SMTPRESPONSE
                                msg.Msg_Type = DataBase.HDR_TYPE.EMAIL_SEND
                                msg.Msg_Var = DataBase.HDR_VAR.FORWARDSENDGROUP
                                msg.OrigUserID = regUser.InxID
                                msg.OrigUser = parseEmail.From
                                msg.Str1 = sendSubject
                                msg.Str2 = ParmData
                                msg.Str3 = toWhom 'To group
                                msg.DataObj = parseEmail
                                msg.Parm1 = 1  'retry times
                                ReplyMessage(msg)
                                prt = String.Format("Received Command to Send Message to Group {0}, From <{1}>", toWhom, regUser.Name.FullName(True))
                            Else
                                WriteToEmailAddress(parseEmail.From, parseEmail.Subject, "Failed to Process, Invalid User")
                            End If
                        Case TTCOMANDS.SENDINFO
                            If (Not (regUser Is Nothing)) Then
                                msg.Src_ID = DataBase.HDR_ID.POP3
                                msg.Dest_ID = DataBase.HDR_ID.SMTPRESPONSE
                                msg.Msg_Type = DataBase.HDR_TYPE.EMAIL_SEND
                                msg.Msg_Var = DataBase.HDR_VAR.FORWARDSENDINFO
                                msg.OrigUser = parseEmail.From
                                msg.OrigUserID = regUser.InxID
                                msg.Str1 = sendSubject
                                msg.Str2 = Nothing 'msg
                                ' The person asked about goes in Str3, and Str2 is left empty.
                                msg.Str3 = ParmData 'whom is info refering to
                                msg.DataObj = parseEmail
                                msg.Parm1 = 1  'retry times
                                ReplyMessage(msg)
                                prt = String.Format("Received Command for Information on {0}, From <{1}>", ParmData, regUser.Name.FullName(True))
                            Else
                                WriteToEmailAddress(parseEmail.From, parseEmail.Subject, "Failed to Process, Invalid User")
                                prt = String.Format("Processing Info Message Failed")
                            End If
                        Case TTCOMANDS.SENDHELP
                            If parseEmail.From.isPhone Then
                                prt = ".sm last(,first) msg" & vbCrLf & _
                                 ".sg group message" & vbCrLf & _
                                 ".reg first last" & vbCrLf & _
                                 "     last, first" & vbCrLf & _
                                 ".info last(,first)" & vbCrLf & _
                                 ".se last(,first)"

                                WriteToEmailAddress(parseEmail.From, "", prt)
                            Else
                                prt = "Send Message  .sm last(,first) message" & vbCrLf & _
                                    "Send Group    .sg group message" & vbCrLf & _
                                    "Register      .reg first last" & vbCrLf & _
                                    "                   last, first" & vbCrLf & _
                                    "Information   .info last<,first>" & vbCrLf & _
                                    "Emergency     .se last(,first)"

                                WriteToEmailAddress(parseEmail.From, "Information", prt)
                            End If
                            prt = String.Format("Processing Help Message")
                        ' Only logged in this handler; nothing is forwarded.
                        Case TTCOMANDS.SYSMESSAGE
                            prt = String.Format("Processing Test Message")
                        Case Else
                            WriteToEmailAddress(parseEmail.From, "Invalid", "Command")
                            prt = String.Format("Received Invalid Command, From <{0}>", parseEmail.From.Address)
                    End Select
                    ' Every recognised command marks the mail NEW_MSG here, so CheckForMail stores
                    ' it and plays the alert whether or not database logging is on.
                    mailmsg.Stat = DataBase.EMAIL_STATUS.NEW_MSG
                Else
                    ' Lines with no recognised dot prefix are logged with the sender instead of
                    ' being treated as plain mail.
                    prt = String.Format("Received Invalid Command, From <{0}>{1}", parseEmail.From.DisplayName, parseEmail.From.Address)
                End If
                ' Logs for every message with a plain-text part, including the help and test
                ' cases.
                WriteToLog(ALERT_LEVEL.INFO, prt)
            End If
        Catch myerror As Exception
            ' Parse errors are caught here as well, since parsing happens inside this Try.
            If (Not (parseEmail Is Nothing)) Then
                prt = String.Format("Received Error in Message From <{0}>{1}" & vbCrLf & myerror.Message, parseEmail.From.DisplayName, parseEmail.From.Address)
            Else
                prt = myerror.Message
            End If
            WriteToLog(ALERT_LEVEL.INFO, prt)
        End Try
    End Sub


End Class
