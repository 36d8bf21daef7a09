Imports TTexter.DataBase
Imports System.Threading

Partial Public Class DispatchThread
    Dim c_Version As String = "0.0.1.0"
    Dim m_Done As Boolean

    Dim m_Set As New ManualResetEvent(False)
    Public m_Kill As New ManualResetEvent(False)

    Dim m_DBobj   As AccessDBClass

    Dim m_Thread  As Thread

    Dim Pop3Thread As POP3ThreadClass
    Dim SmtpThread As SMTPThreadClass
    Dim HouseThread As HouseCleaningThreadClass

    Public Event MsgEvent()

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
        m_Thread = New Thread(AddressOf Dispatch)
        m_Thread.Start()
    End Sub

    Public Sub Send_MSG(ByVal ms As DATA_MSG)
        Dim dd As New DATA_MSG

        ' After StopIt the message is dropped without notice.
        If m_Done Then Exit Sub
        DATA_MSG.Copy(ms, dd)
        InMsgQueue.Enqueue(dd)

        ' Wakes Dispatch early from its 5 second wait.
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
        ' RaiseEvent runs the handlers on the calling thread, which is the dispatch thread when
        ' routed from ProcessDataMessage.
        RaiseEvent MsgEvent()
    End Sub

    Public Sub StopIt()
        If Not m_Done Then
            ' Clearing the form stops WriteToLog from reaching the window during shutdown.
            m_pForm = Nothing
            m_Done = True
            m_Set.Set()
            ' Dispatch sets m_Kill as its last step; after 5 seconds this returns whether or not
            ' it did.
            m_Kill.Reset()
            m_Kill.WaitOne(5000, True)
        End If
    End Sub

    Private Sub Dispatch()
        Dim cmd As Boolean = False
        Dim cnt2 As Integer = 0
        Dim str As String

        str = "Dispatch Thread " + c_Version + " Started"
        WriteToLog(ALERT_LEVEL.kNormal, str)

        ' Both workers receive m_Set, the event Send_MSG uses to wake this loop.
        Pop3Thread = New POP3ThreadClass(m_DBobj, m_Set)
        ' Workers get the form reference as it stands when this line runs.
        Pop3Thread.m_pForm = m_pForm

        SmtpThread = New SMTPThreadClass(m_DBobj, m_Set)
        SmtpThread.m_pForm = m_pForm

        HouseThread = New HouseCleaningThreadClass(m_DBobj)
        HouseThread.m_pForm = m_pForm

        Status = EMAILTH_STATUS.Running

        cnt2 = 1
        Try

            ' Each pass handles at most one message from each of the three queues. With InMsgQueue
            ' empty it waits up to 5 seconds, so worker output is polled at least that often.
            While Not m_Done

                If InMsgQueue.Count = 0 Then
                    If m_Set.WaitOne(5000, True) Then
                        ' A ManualResetEvent stays signalled until reset, which would make every
                        ' later wait return at once.
                        m_Set.Reset()
                    End If
                Else
                    Dim mm As DATA_MSG
                    mm = InMsgQueue.Dequeue
                    ProcessDataMessage(mm)
                End If

                cnt2 = 2

                If Not Pop3Thread Is Nothing Then
                    If Not Pop3Thread.MsgOutQue Is Nothing Then
                        If Pop3Thread.MsgOutQue.Count > 0 Then
                            Dim mm As DATA_MSG
                            mm = Pop3Thread.MsgOutQue.Dequeue
                            ProcessDataMessage(mm)
                        End If
                    End If
                End If

                cnt2 = 3

                If Not SmtpThread Is Nothing Then
                    If Not SmtpThread.MsgOutQue Is Nothing Then
                        If SmtpThread.MsgOutQue.Count > 0 Then
                            Dim mm As DATA_MSG
                            mm = SmtpThread.MsgOutQue.Dequeue
                            ProcessDataMessage(mm)
                        End If
                    Else
                        cnt2 = 5
                    End If
                End If

                cnt2 = 4
            End While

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

        m_Kill.Set()
    End Sub


    ''' <summary>
    ''' Only kMailMessage and kError are handled for kDispatch, and other destinations are ignored.
    ''' Errors are logged, not rethrown.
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

    Private Function FindGroupFromInput(ByRef Str3 As String) As GROUP_INFO

        Dim ginfo2 As GROUP_INFO

        ginfo2 = m_DBobj.LookupGroup(Str3.Trim)
        If ginfo2 Is Nothing Then
            ' The retry has "%" appended to the trimmed text.
            ginfo2 = m_DBobj.LookupGroup(Str3.Trim + "%")
        End If

        Return ginfo2
    End Function

    ''' <summary>
    ''' fl counts the leading words taken as the name. "Smith,John" counts as one word, and two
    ''' plain words count as two, or one when only one word follows the first (that word is the
    ''' message). The words after those are appended to outmsg.
    ''' </summary>
    Public Function FindUserFromInput(ByRef input As String, ByRef outmsg As String) As USER_INFO()

        Dim sArr(), Str1, Str2 As String
        Dim info2() As USER_INFO
        Dim fl As Integer

        Str1 = input.Trim
        sArr = DEFINES.StrTok(Str1, " ")
        If sArr Is Nothing Then Return Nothing
        fl = 0

        Str1 = Nothing
        Str2 = Nothing

        Try

            If (sArr(0).Contains(",")) Then

                Str1 = sArr(0).Trim

                Dim sArr2 As String()
                sArr2 = DEFINES.StrTok(Str1, ",")

                If (sArr2.Length = 2) Then
                    Str2 = sArr2(0).Trim
                    Str1 = sArr2(1).Trim
                    fl = 1
                Else

                    Str2 = sArr2(0).Trim
                    If sArr.Length > 1 Then Str1 = sArr(1).Trim
                End If

            Else
                Str1 = sArr(0).Trim
                ' With exactly two words, the second is left for the message text.
                If (sArr.Length) > 2 Then
                    Str2 = sArr(1).Trim
                End If
            End If

            ' Lookups try the two terms in both positions, then each term alone, stopping at the
            ' first hit.
            info2 = m_DBobj.LookupUser(Str1 + "%", Nothing, Str2 + "%", Nothing)
            If info2 Is Nothing Then
                info2 = m_DBobj.LookupUser(Str2 + "%", Nothing, Str1 + "%", Nothing)
                If info2 Is Nothing Then
                    info2 = m_DBobj.LookupUser(Nothing, Nothing, Str1 + "%", Nothing)
                    If info2 Is Nothing Then
                        info2 = m_DBobj.LookupUser(Str1 + "%", Nothing, Nothing, Nothing)
                        If Not info2 Is Nothing Then
                            fl = 1
                        End If
                    Else
                        fl = 1
                    End If
                Else
                    If fl = 0 Then fl = If(Str2 Is Nothing, 1, 2)
                End If
            Else
                If fl = 0 Then fl = If(Str2 Is Nothing, 1, 2)
            End If

            If info2 Is Nothing Then
                Dim u1 As USER_INFO
                ' Nickname and player number are matched against the whole untrimmed input, and a
                ' hit counts as one name word.
                u1 = m_DBobj.LookupNickname(input)
                If Not u1 Is Nothing Then
                    ReDim Preserve info2(0)
                    info2(0) = u1
                    fl = 1
                End If
            End If

            If info2 Is Nothing Then
                Dim u1 As USER_INFO
                u1 = m_DBobj.LookupPlayerNumber(input)
                If Not u1 Is Nothing Then
                    ReDim Preserve info2(0)
                    info2(0) = u1
                    fl = 1
                End If
            End If

            ' Example: "John Smith see you" with fl = 2 appends "see you".
            If fl < sArr.Length Then

                Dim cnt As Integer
                For cnt = fl To sArr.Length - 1
                    outmsg += sArr(cnt)
                    If ((cnt + 1) <= (sArr.Length - 1)) Then
                        outmsg += " "
                    End If
                Next
            End If

            ' Input is rewritten to the first match's name, or to the parsed terms when nothing
            ' matched.
            input = ""
            If info2 Is Nothing Then
                If Not Str1 Is Nothing Then
                    input = Str1
                End If
                If Not Str2 Is Nothing Then
                    If input <> "" Then
                        input = input + " "
                    End If
                    input = input + Str2
                End If
            Else
                If Not info2(0).Name.FirstName Is Nothing Then
                    input = info2(0).Name.FirstName
                End If

                If Not info2(0).Name.LastName Is Nothing Then
                    If input <> "" Then
                        input = input + " "
                    End If
                    input = input + info2(0).Name.LastName
                End If
            End If

        Catch ex As Exception

        End Try
        Return info2

    End Function

End Class
