' Sends stored outgoing mail over SMTP from a background worker. Dispatch polls the database every
' five seconds for new mail messages, opens an authenticated session on demand, passes each
' message to SendEmailMsg, and closes the session once a poll finds nothing to send. SendEmailMsg
' sends one message, marks it sent or counts a failed try, and writes the result back through the
' database object and to the form. MessageQue and StopIt both signal m_Set to wake the worker
' early, and StopIt then blocks until the worker sets m_Kill.
Option Explicit On
Imports System.Threading
Imports System.Data.OleDb
Imports TTexter.DataBase
Imports Pop3

Public Class SMTPThreadClass

    Private c_Version As String = "0.0.1.0"
    ''' <summary>
    ''' This is the stop flag read by the loop condition in Dispatch, and only StopIt sets it to
    ''' True.
    ''' </summary>
    Public m_Done As Boolean
    Private m_Thread As Thread
    ''' <summary>
    ''' This is the wake signal for the five second wait; MessageQue and StopIt set it, and Dispatch
    ''' resets it after it fires.
    ''' </summary>
    Private m_Set As New ManualResetEvent(False)
    Public m_Kill As New ManualResetEvent(False)
    Private m_Dobj As AccessDBClass
    Public MsgOutQue As Queue = Queue.Synchronized(New Queue)
    Public MsgInQue As Queue = Queue.Synchronized(New Queue)
    Event MsgEvent(ByVal str As String)
    Private LogText As String
    ''' <summary>
    ''' The open SMTP session is kept across polls, and Nothing means none is open, so the next poll
    ''' with mail connects anew.
    ''' </summary>
    Private Smtp_Mail As TTexter.SMTP.DALBEREX_SMTP
    Private m_SetMsg As ManualResetEvent
    Public m_pForm As Form1
    Sub New(ByRef dobj As AccessDBClass, ByRef SetMsg As ManualResetEvent)
        m_Dobj = dobj
        m_SetMsg = SetMsg
        m_Done = False
        Try
            m_Thread = New Thread(AddressOf Dispatch)
            m_Thread.Start()
        Catch ex As Exception
            WriteToLog(ALERT_LEVEL.LOG_FATAL, ex.ToString)
        End Try
    End Sub

    Private Sub WriteToLog(ByVal errorlevel As ALERT_LEVEL, ByVal str As String)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.WriteToListBox(errorlevel, HDR_ID.SMTP, str)
        End If

    End Sub

    Private Sub WriteToEmailMessageList(ByVal mail As MAILMESSAGE_DB)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.AddMessageListMember(mail)
        End If

    End Sub
    Private Sub WriteToStatus(ByVal p1 As Integer, ByVal p2 As Integer, ByVal str As String)
        Dim form As Form1 = m_pForm ' StopIt may clear m_pForm meanwhile
        If form IsNot Nothing Then
            form.WriteToStatus(p1, p2, str)
        End If
    End Sub

    'Nexted  thread in turn kills it's self

    Public Sub StopIt()
        ' Detaching the form first means the worker's remaining log and status writes are dropped
        ' rather than sent to a form that may be closing.
        m_pForm = Nothing
        m_Done = True
        m_Set.Set()
        ' Blocks the caller until Dispatch leaves its loop, which can take as long as a send
        ' already in progress.
        m_Kill.WaitOne()
    End Sub

    Public Sub MessageQue(ByVal s As DATA_MSG)
        Dim pNews As New DATA_MSG
        DATA_MSG.Copy(s, pNews)
        SyncLock MsgInQue.SyncRoot
            MsgInQue.Enqueue(pNews)
        End SyncLock
        ' Setting m_Set makes the worker's wait return at once; the worker resets it and takes the
        ' queued item on its next pass.
        m_Set.Set()
    End Sub

    Private Sub Dispatch()
        Dim str As String
        Dim cnt As Integer
        Dim MailList() As MAILMESSAGE_DB
        Dim mail As MAILMESSAGE_DB
        Dim msg As DATA_MSG
        Dim retStr As String
        Try
            str = "SMTP Thread " & c_Version & " Started" & vbCrLf
            If (g_Options.EmailAccount = "") Then
                str = str & "Email Account Not initialized Check System Options." & vbCrLf
            Else
                str = str & "Email Account -> " & g_Options.EmailAccount & vbCrLf
            End If

            str = str & "Username      -> " & g_Options.SMTPUser & vbCrLf & _
                        "Server        -> " & g_Options.SMTPServer & vbCrLf & _
                        "Port          -> " & g_Options.SMTPPort & vbCrLf & _
                        "Secure        -> " & g_Options.SMTPSecure

            WriteToLog(ALERT_LEVEL.LOG_INFO, str)
            Do While (Not m_Done)
                Try
                    ' Queued items come before polling, so any item present is dequeued before the
                    ' database is checked again.
                    If (MsgInQue.Count = 0) Then
                        ' WaitOne returns False only on the five second timeout, the one path that
                        ' polls the database, while a signal just resets m_Set.
                        If (Not m_Set.WaitOne(5000, True)) Then
                            MailList = m_Dobj.GetNewMailMessages
                            ' A Nothing list means there is no new mail, and the else branch then
                            ' closes any idle session.
                            If (Not (MailList Is Nothing)) Then ' work too get done
                                cnt = 1
                                If (Smtp_Mail Is Nothing) Then
                                    Smtp_Mail = New TTexter.SMTP.DALBEREX_SMTP
                                    Smtp_Mail.Host = g_Options.SMTPServer
                                    Smtp_Mail.Port = g_Options.SMTPPort
                                    Smtp_Mail.UserName = g_Options.SMTPUser
                                    Smtp_Mail.Password = g_Options.SMTPPass
                                    Smtp_Mail.EnableSsl = g_Options.SMTPSecure
                                    Smtp_Mail.Timeout = g_Options.SMTPTimeout
                                    WriteToStatus(0, 0, "SMTP Connecting to Server")
                                    retStr = Smtp_Mail.SMTPConnect()
                                    ' The connect reply must begin with 235, the SMTP code for
                                    ' successful authentication; any other reply drops the
                                    ' session, so this batch is skipped and the next poll tries to
                                    ' connect again.
                                    If (retStr.Substring(0, 3) <> "235") Then
                                        WriteToStatus(0, 0, "SMTP Failed to Connect to Server")
                                        Smtp_Mail.SMTPCLose()
                                        Smtp_Mail = Nothing
                                        WriteToLog(ALERT_LEVEL.LOG_INFO, retStr)
                                    End If

                                End If
                                If (Not Smtp_Mail Is Nothing) Then
                                    For Each mail In MailList
                                        ' SendEmailMsg sets Smtp_Mail to Nothing when a send is
                                        ' refused, so the rest of the batch waits for the next
                                        ' poll and a fresh session.
                                        If Smtp_Mail Is Nothing Then Exit For
                                        WriteToStatus(0, 0, String.Format("SMTP Sending Message {0} of {1}", cnt, MailList.Length))
                                        Me.SendEmailMsg(mail)
                                        cnt = cnt + 1
                                    Next
                                    WriteToStatus(0, 0, "SMTP Finished Sending Messages")
                                End If
                            Else
                                If ((Not Smtp_Mail Is Nothing)) Then
                                    Smtp_Mail.SMTPCLose()
                                    Smtp_Mail = Nothing
                                    WriteToStatus(0, 0, "SMTP Disconnect From " & g_Options.SMTPServer)
                                End If
                            End If
                        Else
                            m_Set.Reset()
                        End If
                    Else
                        ' The dequeued item is only logged as unexpected, and nothing else acts on
                        ' it.
                        msg = DirectCast(MsgInQue.Dequeue, DATA_MSG)
                        WriteToLog(ALERT_LEVEL.LOG_FATAL, "Should not be in here SMTP MAIL")
                    End If
                Catch ex As Exception
                    ' Any exception in one pass is logged and the session is discarded, so the
                    ' loop keeps running and reconnects on the next poll that finds mail.
                    WriteToLog(ALERT_LEVEL.LOG_FATAL, "Exception " & ex.ToString)
                    If (Not Smtp_Mail Is Nothing) Then
                        Smtp_Mail.SMTPCLose()
                    End If
                    Smtp_Mail = Nothing
                End Try
            Loop
            ' Closes a session still open when the stop request ends the loop.
            If (Not Smtp_Mail Is Nothing) Then
                Smtp_Mail.SMTPCLose()
            End If
        Catch ex As Exception
            WriteToLog(ALERT_LEVEL.LOG_FATAL, "Exception " & ex.ToString)
        Finally
        End Try
        m_Kill.Set()

    End Sub

    ''' <summary>
    ''' Sends one stored message, using the raw text as the data, the parsed From address as sender
    ''' and only the first To address as recipient; the outcome lies in mail's status and retry
    ''' count, which are written back through UpdateMailMessage.
    ''' </summary>
    Private Function SendEmailMsg(ByRef mail As MAILMESSAGE_DB) As Boolean
        Try
            Dim reply As String
            Dim str As String
            Dim Parser As New Pop3MimeParse
            Dim Email As DalberexMailMessage
            Email = Parser.ParseEmail(mail.RawEmail)
            Try
                reply = Smtp_Mail.SMTPSend(Email.From.Address, Email.ToAddr(0).Address, mail.RawEmail)
            Catch ex As TTexter.SMTP.SMTPException
                ' A refused message counts as a failed try. The session is ended, and the next
                ' poll starts a new one for the messages still to send.
                reply = ex.Message
                Try
                    Smtp_Mail.SMTPCLose()
                Catch
                End Try
                Smtp_Mail = Nothing
            End Try
            ' Any reply not beginning with 250 counts as a failed try: RetryCnt going from 5 to 6
            ' on the sixth failure marks the mail FAIL, and below that the status is left
            ' unchanged.
            If (reply.Substring(0, 3) <> "250") Then
                LogText = String.Format("Error {1} occurred when sending mail [{0}] ", Email.Subject, reply)
                mail.RetryCnt = mail.RetryCnt + 1
                If (mail.RetryCnt > 5) Then
                    mail.Stat = EMAIL_STATUS.FAIL
                End If
            Else
                ' With no subject, the body stands in for it in the log line.
                If (Email.Subject Is Nothing) Then
                    str = Email.Body
                Else
                    str = Email.Subject
                End If

                LogText = String.Format("Message sent to {0} <{1}>", Email.ToAddr(0).DisplayName, str)
                mail.Stat = EMAIL_STATUS.SENT
            End If
            ' The log level follows the final status, so a refused mail not yet at FAIL is still
            ' logged as fatal.
            If (mail.Stat = EMAIL_STATUS.SENT) Then
                Me.WriteToLog(ALERT_LEVEL.LOG_INFO, LogText)
            Else
                WriteToLog(ALERT_LEVEL.LOG_FATAL, LogText)
            End If
            ' Both branches store the outcome, but the form's message list is updated only here
            ' and not in the outer catch.
            m_Dobj.UpdateMailMessage(mail)
            WriteToEmailMessageList(mail)

        Catch ex As Exception
            ' A stored mail that cannot be read or has no recipient counts a failed try too, so it
            ' does not hold back the rest of the batch on every poll.
            mail.RetryCnt = mail.RetryCnt + 1
            If (mail.RetryCnt > 5) Then
                mail.Stat = EMAIL_STATUS.FAIL
            End If
            WriteToLog(ALERT_LEVEL.LOG_FATAL, "Send Mail Error " & ex.Message)
            m_Dobj.UpdateMailMessage(mail)
        End Try
    End Function

End Class
