' Runs a background loop that routes DATA_MSG objects between the GUI, a POP3 worker and an SMTP
' worker, and also creates a housekeeping worker. Callers queue copies of messages through
' Send_MSG, which signals m_Set. On each pass the loop waits up to five seconds only when its own
' queue is empty, then takes one message from each worker's output queue and routes them by
' destination. GUI-bound messages go to OutMsgQue and raise MsgEvent. StopIt sets m_Done, wakes
' the loop and waits on m_Kill, which the loop sets after stopping the workers.
Imports TTexter.DataBase
Imports System.Threading

Partial Public Class DispatchThread
    Dim c_Version As String = "0.0.1.0"
    ''' <summary>
    ''' Once True, Send_MSG and ForwardToGUI drop their input, and the loop exits after its current
    ''' pass.
    ''' </summary>
    Dim m_Done As Boolean

    ''' <summary>
    ''' A manual-reset event stays signaled until Dispatch resets it; the same event is handed to
    ''' the POP3 and SMTP workers.
    ''' </summary>
    Dim m_Set As New ManualResetEvent(False)
    ''' <summary>
    ''' StopIt resets this event and waits on it; Dispatch sets it as its very last step.
    ''' </summary>
    Public m_Kill As New ManualResetEvent(False)

    Dim m_DBobj   As AccessDBClass

    Dim m_Thread  As Thread

    Dim Pop3Thread As POP3ThreadClass
    Dim SmtpThread As SMTPThreadClass
    Dim HouseThread As HouseCleaningThreadClass

    Public Event MsgEvent()

    ''' <summary>
    ''' ForwardToGUI fills this queue; whoever handles MsgEvent is expected to dequeue from it.
    ''' </summary>
    Public OutMsgQue As Queue = Queue.Synchronized(New Queue)
    Public InMsgQueue As Queue = Queue.Synchronized(New Queue)

    Public Status As EMAILTH_STATUS
    Public m_pForm As Form1

    ''' <summary>
    ''' The thread starts at once. The queues exist from construction and are synchronized, since
    ''' other threads fill and empty them.
    ''' </summary>
    Public Sub New(ByRef dobj As AccessDBClass, ByVal form As Form1)
        m_DBobj = dobj
        m_pForm = form
        m_Done = False
        ' The workers are created inside Dispatch on the new thread, so they do not exist yet when
        ' the constructor returns.
        m_Thread = New Thread(AddressOf Dispatch)
        m_Thread.Start()
    End Sub

    Public Sub Send_MSG(ByVal ms As DATA_MSG)
        Dim dd As New DATA_MSG

        If m_Done Then Exit Sub
        ' The queue holds dd, filled by DATA_MSG.Copy, rather than the caller's own object.
        DATA_MSG.Copy(ms, dd)
        InMsgQueue.Enqueue(dd)

        m_Set.Set()
    End Sub

    Private Sub WriteToEmailMessageList(ByVal mail As MAILMESSAGE_DB)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.AddMessageListMember(mail)
        End If
    End Sub

    Private Sub WriteToLog(ByVal errorlevel As ALERT_LEVEL, ByVal str As String)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.WriteToListBox(errorlevel, -1, str)
        End If
    End Sub

    Public Sub ForwardToGUI(ByVal omsg As DATA_MSG)
        Dim dd As New DATA_MSG

        If m_Done Then Exit Sub
        DATA_MSG.Copy(omsg, dd)

        OutMsgQue.Enqueue(dd)
        ' Handlers run on the raising thread, which is the dispatch thread when the message was
        ' routed by ProcessDataMessage.
        RaiseEvent MsgEvent()
    End Sub

    Public Sub StopIt()
        If Not m_Done Then
            ' Clearing the form first makes the logging helpers skip the GUI during shutdown,
            ' which is why they copy m_pForm to a local before testing it.
            m_pForm = Nothing
            m_Done = True
            m_Set.Set()
            ' Resetting before waiting keeps a stale signal from releasing the wait; after 5000 ms
            ' StopIt returns whether or not the loop has finished.
            m_Kill.Reset()
            m_Kill.WaitOne(5000, True)
        End If
    End Sub

    Private Sub Dispatch()
        Dim str As String

        str = "Dispatch Thread " + c_Version + " Started"
        WriteToLog(ALERT_LEVEL.kNormal, str)

        ' The workers get m_pForm as it stands now, so they get Nothing if StopIt ran first.
        Pop3Thread = New POP3ThreadClass(m_DBobj, m_Set)
        Pop3Thread.m_pForm = m_pForm

        SmtpThread = New SMTPThreadClass(m_DBobj, m_Set)
        SmtpThread.m_pForm = m_pForm

        HouseThread = New HouseCleaningThreadClass(m_DBobj)
        HouseThread.m_pForm = m_pForm

        Status = EMAILTH_STATUS.Running

        Try

            ' Each pass handles at most one message from each of the three queues, so a burst
            ' drains over several passes.
            While Not m_Done

                If InMsgQueue.Count = 0 Then
                    ' A timeout still falls through to poll the worker queues, so worker output is
                    ' picked up at least every five seconds even without a signal.
                    If m_Set.WaitOne(5000, True) Then
                        m_Set.Reset()
                    End If
                Else
                    Dim mm As DATA_MSG
                    mm = InMsgQueue.Dequeue
                    ProcessDataMessage(mm)
                End If

                If Not Pop3Thread Is Nothing Then
                    If Not Pop3Thread.MsgOutQue Is Nothing Then
                        If Pop3Thread.MsgOutQue.Count > 0 Then
                            Dim mm As DATA_MSG
                            mm = Pop3Thread.MsgOutQue.Dequeue
                            ProcessDataMessage(mm)
                        End If
                    End If
                End If

                If Not SmtpThread Is Nothing Then
                    If Not SmtpThread.MsgOutQue Is Nothing Then
                        If SmtpThread.MsgOutQue.Count > 0 Then
                            Dim mm As DATA_MSG
                            mm = SmtpThread.MsgOutQue.Dequeue
                            ProcessDataMessage(mm)
                        End If
                    End If
                End If

            End While

            ' The loop only ends when m_Done is True, so this branch always runs on a normal exit.
            If m_Done Then
                Pop3Thread.StopIt()
                SmtpThread.StopIt()
                HouseThread.StopIt()
            End If

        Catch ex As Exception
            WriteToLog(ALERT_LEVEL.kSevere, "Dispatch " + ex.Message)
            Status = EMAILTH_STATUS.Error
            Pop3Thread.StopIt()
            SmtpThread.StopIt()
            HouseThread.StopIt()
        Finally
        End Try

        Status = EMAILTH_STATUS.Stopped
        WriteToLog(ALERT_LEVEL.kNormal, "Dispatch Stopped")

        ' Releases the wait in StopIt.
        m_Kill.Set()
    End Sub


    ''' <summary>
    ''' A kDispatch message is handled only for the kMailMessage and kError types, and other types
    ''' are dropped; destinations other than the three listed are ignored, and any exception is
    ''' logged with fixed text only.
    ''' </summary>
    Public Sub ProcessDataMessage(ByRef pMsg As DATA_MSG)
        Try
            If Not pMsg Is Nothing Then

                Select Case pMsg.Dest_ID
                    Case EMAIL_PT_ID.kDispatch
                        Select Case pMsg.Msg_Type
                            Case DATA_MSG_TYPE.kMailMessage
                                ProcessMailMessage(pMsg)
                            Case DATA_MSG_TYPE.kError
                                ForwardToGUI(pMsg)
                        End Select

                    Case EMAIL_PT_ID.kSmptClass
                        SmtpThread.MessageQue(pMsg)

                    Case EMAIL_PT_ID.kPop3Class
                        Pop3Thread.MessageQue(pMsg)
                End Select

            End If

        Catch ex As Exception
            WriteToLog(ALERT_LEVEL.kSevere, "Dispatch ProcessDataMessage Error")
        Finally

        End Try
    End Sub

    Private Function FindGroupFromInput(ByRef name As String) As GROUP_INFO

        Dim group As GROUP_INFO

        ' If the trimmed name finds no group, the lookup is retried with "%" appended.
        group = m_DBobj.LookupGroup(name.Trim)
        If group Is Nothing Then
            group = m_DBobj.LookupGroup(name.Trim + "%")
        End If

        Return group
    End Function

    ''' <summary>
    ''' nameWords counts the leading words taken as the name. "Smith,John" counts as one word, and
    ''' two plain words count as two, or one when only one word follows the first (that word is the
    ''' message). The words after those are appended to outmsg.
    ''' </summary>
    Public Function FindUserFromInput(ByRef input As String, ByRef outmsg As String) As USER_INFO()

        Dim words(), firstName, lastName As String
        Dim users() As USER_INFO
        Dim nameWords As Integer

        ' When StrTok returns Nothing, the method returns Nothing and leaves both input and outmsg
        ' unchanged.
        words = DEFINES.StrTok(input.Trim, " ")
        If words Is Nothing Then Return Nothing
        nameWords = 0

        firstName = Nothing
        lastName = Nothing

        Try

            ' "Smith,John" yields lastName Smith, firstName John and nameWords 1; when the comma
            ' split does not give two parts, the next word becomes the first name.
            If (words(0).Contains(",")) Then

                firstName = words(0).Trim

                Dim parts As String()
                parts = DEFINES.StrTok(firstName, ",")

                If (parts.Length = 2) Then
                    lastName = parts(0).Trim
                    firstName = parts(1).Trim
                    nameWords = 1
                Else

                    lastName = parts(0).Trim
                    If words.Length > 1 Then firstName = words(1).Trim
                End If

            Else
                firstName = words(0).Trim
                ' "John hi" keeps lastName Nothing, so "hi" stays message text; "John Smith hi"
                ' takes Smith as the last name.
                If (words.Length) > 2 Then
                    lastName = words(1).Trim
                End If
            End If

            ' Concatenating Nothing with "%" gives "%", so for a single word this query is
            ' firstName followed by "%" with "%" in the third position. The fallbacks then try the
            ' swapped order, firstName alone in the third position, and firstName alone in the
            ' first.
            users = m_DBobj.LookupUser(firstName + "%", Nothing, lastName + "%", Nothing)
            If users Is Nothing Then
                users = m_DBobj.LookupUser(lastName + "%", Nothing, firstName + "%", Nothing)
                If users Is Nothing Then
                    ' A match from either single-name fallback counts only one word as the name.
                    users = m_DBobj.LookupUser(Nothing, Nothing, firstName + "%", Nothing)
                    If users Is Nothing Then
                        users = m_DBobj.LookupUser(firstName + "%", Nothing, Nothing, Nothing)
                        If Not users Is Nothing Then
                            nameWords = 1
                        End If
                    Else
                        nameWords = 1
                    End If
                Else
                    If nameWords = 0 Then nameWords = If(lastName Is Nothing, 1, 2)
                End If
            Else
                If nameWords = 0 Then nameWords = If(lastName Is Nothing, 1, 2)
            End If

            If users Is Nothing Then
                Dim user As USER_INFO
                ' Nickname and player-number lookups get the whole input string, not just its
                ' first word, yet a match treats only the first word as the name.
                user = m_DBobj.LookupNickname(input)
                If Not user Is Nothing Then
                    ' ReDim Preserve on a Nothing array creates a one-element array.
                    ReDim Preserve users(0)
                    users(0) = user
                    nameWords = 1
                End If
            End If

            If users Is Nothing Then
                Dim user As USER_INFO
                user = m_DBobj.LookupPlayerNumber(input)
                If Not user Is Nothing Then
                    ReDim Preserve users(0)
                    users(0) = user
                    nameWords = 1
                End If
            End If

            ' Example: "John Smith see you" with nameWords = 2 appends "see you".
            If nameWords < words.Length Then

                Dim cnt As Integer
                For cnt = nameWords To words.Length - 1
                    ' Text is appended to whatever outmsg already holds, with single spaces
                    ' between words.
                    outmsg += words(cnt)
                    If ((cnt + 1) <= (words.Length - 1)) Then
                        outmsg += " "
                    End If
                Next
            End If

            ' input is rewritten ByRef with the first match's "First Last", or the parsed name
            ' words when nothing matched; for example, an unmatched "Smith,John" becomes "John
            ' Smith".
            input = ""
            If users Is Nothing Then
                If Not firstName Is Nothing Then
                    input = firstName
                End If
                If Not lastName Is Nothing Then
                    If input <> "" Then
                        input = input + " "
                    End If
                    input = input + lastName
                End If
            Else
                If Not users(0).Name.FirstName Is Nothing Then
                    input = users(0).Name.FirstName
                End If

                If Not users(0).Name.LastName Is Nothing Then
                    If input <> "" Then
                        input = input + " "
                    End If
                    input = input + users(0).Name.LastName
                End If
            End If

        Catch ex As Exception

        End Try
        ' Exceptions in the block above are swallowed, so this returns whatever users held when
        ' the failure occurred.
        Return users

    End Function

End Class
