' Runs a step-by-step test of the configured SMTP and POP3 settings in a dialog, driven by a form
' timer. Load writes a summary of the settings into the prompt box and starts Timer1. Timer1_Tick
' counts ticks and calls StateMachine, which runs one step per call, chosen by State: SMTP name
' lookup, SMTP login, sending a test message, POP3 name lookup, POP3 connect, and a final row.
' Each step adds a row to ListView1 and appends failures to ErrorsMsg. Smtp_Mail is shared across
' steps: it is created at login, used by the send step, and closed after that step or on Cancel.
Imports TTexter.DataBase
Imports TTexter.SMTP
Imports System.Net.Sockets
Imports System.Net

Public Class ConnectionDlg
    ''' <summary>
    ''' Counted in timer ticks, not seconds; Tick must pass this value before a step runs.
    ''' </summary>
    Const Timeout As Integer = 30
    ''' <summary>
    ''' Starts at Timeout so the first step runs on the second tick after Load enables the timer: 30
    ''' becomes 31 on the first tick, then 31 &gt; 30 fires.
    ''' </summary>
    Dim Tick As Integer = Timeout

    ''' <summary>
    ''' Each test step owns one row; image index 0 marks waiting, 1 completed and 2 failed, and
    ''' SubItems(1) holds the status text.
    ''' </summary>
    Dim SmtpLookupRow As ListViewItem
    Dim SmtpLoginRow As ListViewItem
    Dim SendRow As ListViewItem
    Dim Pop3LookupRow As ListViewItem
    Dim Pop3ConnectRow As ListViewItem
    Dim ReceiveRow As ListViewItem

    Dim Opt As SYSTEM_OPTIONS

    ''' <summary>
    ''' Step index for StateMachine, 0 through 5; a failed SMTP step sets it to 2, so the increment
    ''' at the end of that step gives 3 and skips the remaining SMTP steps.
    ''' </summary>
    Dim State As Integer = 0
    ''' <summary>
    ''' Set when the run should stop: by the last step, by a POP3 failure or by Cancel; checked on
    ''' each due tick.
    ''' </summary>
    Dim MDone As Boolean = False
    Dim PromptSize As Size

    ''' <summary>
    ''' Read only by the login step, so it must be set before the timer reaches State 1.
    ''' </summary>
    Public trace As Boolean

    ''' <summary>
    ''' Created in the login step and kept open for the send step; Nothing when no connection is
    ''' held.
    ''' </summary>
    Dim Smtp_Mail As DALBEREX_SMTP

    Public Sub New(ByVal O As MySettings)

        Opt = O

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' The timer is stopped first so no step starts while the dialog closes.
        Me.Timer1.Enabled = False
        MDone = True
        ' A connection still open from the login step is closed.
        If Smtp_Mail IsNot Nothing Then Smtp_Mail.Close()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ConnectionDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Each SelectionFont, SelectionColor and SelectionBullet setting applies to the text
        ' inserted by the next SelectedText assignment, so the order of these lines decides how
        ' each part looks.
        Me.PromptMsg.Clear()
        Me.PromptMsg.SelectionFont = New Font("Arial", 16)
        Me.PromptMsg.SelectedText = "Test Connection " & vbCr
        Me.PromptMsg.SelectionBullet = True
        Me.PromptMsg.SelectionFont = New Font("Arial", 8)
        Me.PromptMsg.SelectionColor = System.Drawing.Color.Blue
        Me.PromptMsg.SelectedText = "Tests SMTP Connections" & vbCr & vbTab & _
                        "SMTP Server " & Opt.SMTPServer & _
                        "on Port " & Opt.SMTPPort & vbCr & vbTab & _
                        "SMTP User " & Opt.SMTPUser & vbCr
        Me.PromptMsg.SelectionFont = New Font("Arial", 8)
        Me.PromptMsg.SelectionColor = System.Drawing.Color.Blue
        Me.PromptMsg.SelectedText = "Tests POP3 Connection" & vbCr & vbTab & _
                        "POP3 Server " & Opt.POP3Server & _
                        "on Port " & Opt.POP3Port & vbCr & vbTab & _
                        "POP3 User " & Opt.POP3Username
        Me.PromptMsg.SelectionBullet = False
        ' Starts the test sequence; from here the steps run only from Timer1_Tick.
        Me.Timer1.Enabled = True
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' A step runs only once Tick exceeds Timeout; each step resets Tick to Timeout, so the
        ' next step comes two ticks later.
        If Tick > Timeout Then
            Tick = 0
            If Not MDone Then
                Call StateMachine()
                If MDone Then
                    ' When the run has just ended with logged errors, the second tab is shown so
                    ' the user sees them.
                    If Me.ErrorsMsg.Lines.Length > 0 Then
                        Me.TabControl1.SelectedIndex = 1
                    End If
                End If
            Else
                ' Reached on the next due tick after the run ended, since StateMachine re-enables
                ' the timer even when it sets MDone.
                Me.OK_Button.Text = "DONE"
                Me.Timer1.Enabled = False
            End If
        Else
            Tick += 1
        End If
    End Sub

    Private Sub StateMachine()
        Dim addresses As System.Net.IPAddress()
        ' Stopping the timer keeps Timer1_Tick from running while DoEvents pumps messages during
        ' the step; the timer is re-enabled at the end whatever the outcome.
        Timer1.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        Try
            Select Case State
                Case 0
                    Try
                        SmtpLookupRow = New ListViewItem(String.Format("SMTP resolving name <{0}>", _
                                                             Opt.SMTPServer), 0)
                        SmtpLookupRow.SubItems.Add("Waitting")
                        ListView1.Items.Add(SmtpLookupRow)
                        Try
                            ' Lets the new row paint before the blocking DNS call.
                            Application.DoEvents()
                            addresses = Dns.GetHostAddresses(Opt.SMTPServer)
                            ' An empty address list leaves the row at Waitting without logging a
                            ' failure.
                            If addresses.Length > 0 Then
                                SmtpLookupRow.SubItems(1).Text = "Completed"
                                SmtpLookupRow.ImageIndex = 1
                            End If
                        Catch ex As Exception
                            SmtpLookupRow.SubItems(1).Text = "Failed"
                            SmtpLookupRow.ImageIndex = 2
                            ' Set to 2 so State += 1 below gives 3, skipping login and send and
                            ' going straight to the POP3 lookup.
                            State = 2
                            Me.ErrorsMsg.SelectionColor = Color.Green
                            Me.ErrorsMsg.AppendText("SMTP DNS Lookup Failed" & vbCr)
                            Me.ErrorsMsg.SelectionColor = Color.Red
                            Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
                        End Try
                    Catch ex As Exception
                        Me.ErrorsMsg.SelectionColor = Color.Red
                        Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
                    End Try
                    State += 1
                    Tick = Timeout
                Case 1
                    Try
                        Smtp_Mail = New DALBEREX_SMTP()
                        SmtpLoginRow = New ListViewItem( _
                        String.Format("SMTP Connecting <{0}> on Port {1}", _
                            Opt.SMTPServer, Opt.SMTPPort), 0)
                        SmtpLoginRow.SubItems.Add("Waitting")
                        SmtpLoginRow.Tag = Smtp_Mail
                        ListView1.Items.Add(SmtpLoginRow)
                        Application.DoEvents()
                        If trace Then
                            Me.ErrorsMsg.SelectionColor = Color.Green
                            Me.ErrorsMsg.AppendText("SMTP Tracing" & vbCr)
                            ' Tracing is switched on before any connection property is set, and a
                            ' heading is logged so the trace output can be told apart.
                            Smtp_Mail.TurnTraceOn()
                        End If
                        With Smtp_Mail
                            .Host = Opt.SMTPServer
                            .Port = Opt.SMTPPort
                            .UserName = Opt.SMTPUser
                            .Password = Opt.SMTPPass
                            .EnableSsl = Opt.SMTPSecure
                            .Timeout = Opt.SMTPTimeout
                            Try
                                Dim code = Smtp_Mail.SMTPConnect()
                                ' SMTPConnect returns the server reply text; only a reply starting
                                ' with 235, the SMTP code for accepted authentication, counts as
                                ' success. A reply shorter than three characters makes Substring
                                ' throw, which the generic catch below logs.
                                If code.Substring(0, 3) <> "235" Then
                                    SmtpLoginRow.SubItems(1).Text = "Failed"
                                    State = 2
                                    SmtpLoginRow.ImageIndex = 2
                                    Me.ErrorsMsg.SelectionColor = Color.Green
                                    Me.ErrorsMsg.AppendText("SMTP Connecting" & vbCr)
                                    Me.ErrorsMsg.SelectionColor = Color.Red
                                    Me.ErrorsMsg.AppendText(vbTab & code & vbCr & vbCr)
                                    ' The connection is closed and dropped here, so Cancel finds
                                    ' Smtp_Mail as Nothing and the send step is skipped through
                                    ' State.
                                    Smtp_Mail.SMTPCLose()
                                    Smtp_Mail = Nothing
                                    ' Exit Try skips the Completed marking below; State is still
                                    ' incremented after the With block.
                                    Exit Try
                                End If
                                SmtpLoginRow.SubItems(1).Text = "Completed"
                                SmtpLoginRow.ImageIndex = 1
                            Catch ex As SMTPException
                                SmtpLoginRow.SubItems(1).Text = "Failed"
                                State = 2
                                SmtpLoginRow.ImageIndex = 2
                                Me.ErrorsMsg.SelectionColor = Color.Green
                                Me.ErrorsMsg.AppendText("SMTP Connecting" & vbCr)
                                Me.ErrorsMsg.SelectionColor = Color.Red
                                Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
                                Smtp_Mail.SMTPCLose()
                                Smtp_Mail = Nothing
                            Catch ex As Exception
                                Me.ErrorsMsg.SelectionColor = Color.Red
                                Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
                            End Try
                        End With
                    Catch ex As Exception
                        Me.ErrorsMsg.SelectionColor = Color.Red
                        Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
                    End Try
                    State += 1
                    Tick = Timeout
                Case 2
                    Try
                        SendRow = New ListViewItem( _
                            String.Format("SMTP Send Test Message to <{0}>", _
                                          Opt.EmailAccount), 0)
                        SendRow.SubItems.Add("Waitting")
                        ListView1.Items.Add(SendRow)
                        SendRow.ImageIndex = 1
                        Application.DoEvents()
                        Dim body_str As String = ".Msg This ia an e-mail message sent" & _
                                                 " automatically by TeamTexter while testing" & _
                                                 " the settings for your POP3 account."
                        ' With no client held, nothing is sent and the row keeps its Waitting
                        ' text.
                        If Smtp_Mail IsNot Nothing Then
                            ' The test message goes to the configured account itself. Because
                            ' body_str is passed ByRef, an SMTPException inside SMTPSendEmailMsg
                            ' replaces it with the exception message, so the log below shows that
                            ' message; a non-250 reply without an exception leaves the body text
                            ' to be logged.
                            If SMTPSendEmailMsg(Opt.EmailAccount, "Test Message", body_str) Then
                                SendRow.SubItems(1).Text = "Completed"
                                SendRow.ImageIndex = 1
                            Else
                                SendRow.SubItems(1).Text = "Failed"
                                SendRow.ImageIndex = 2
                                Me.ErrorsMsg.SelectionColor = Color.Green
                                Me.ErrorsMsg.AppendText("SMTP Send Test Message" & vbCr)
                                Me.ErrorsMsg.SelectionColor = Color.Red
                                Me.ErrorsMsg.AppendText(vbTab & body_str & vbCr & vbCr)
                            End If
                        End If
                    Catch ex As Exception
                        Me.ErrorsMsg.SelectionColor = Color.Red
                        Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
                    End Try
                    ' Closed whatever the send result; the SMTP connection is not used by any
                    ' later step.
                    Smtp_Mail.SMTPCLose()
                    Smtp_Mail = Nothing
                    State += 1
                    Tick = Timeout
                Case 3
                    Pop3LookupRow = New ListViewItem( _
                                    String.Format("POP3 resolving name <{0}>", _
                                                                     Opt.POP3Server), 0)
                    Pop3LookupRow.SubItems.Add("Waitting")
                    ListView1.Items.Add(Pop3LookupRow)
                    Application.DoEvents()
                    Try
                        addresses = Dns.GetHostAddresses(Opt.POP3Server)
                        If addresses.Length > 0 Then
                            Pop3LookupRow.SubItems(1).Text = "Completed"
                            Pop3LookupRow.ImageIndex = 1
                        End If
                    Catch ex As Exception
                        Pop3LookupRow.SubItems(1).Text = "Failed"
                        ' Unlike an SMTP failure, a POP3 failure ends the whole run through MDone;
                        ' State still advances, but no further step runs.
                        MDone = True
                        Pop3LookupRow.ImageIndex = 2
                        Me.ErrorsMsg.SelectionColor = Color.Green
                        Me.ErrorsMsg.AppendText("POP3 DNS Lookup Failed" & vbCr)
                        Me.ErrorsMsg.SelectionColor = Color.Red
                        Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
                    End Try
                    State += 1
                    Tick = Timeout
                Case 4
                    Pop3ConnectRow = New ListViewItem( _
                        String.Format("POP3 Connecting <{0}> on Port {1}", _
                                      Opt.POP3Server, Opt.POP3Port), 0)
                    Pop3ConnectRow.SubItems.Add("Waitting")
                    ListView1.Items.Add(Pop3ConnectRow)
                    Application.DoEvents()
                    Try

                        ' Built from the POP3 settings; Connect below is the call whose failure
                        ' marks this step failed.
                        Dim Pop3_Mail As New Pop3.Pop3MailClient(Opt.POP3Server, Opt.POP3Port,
                                          Opt.POP3Secure, Opt.POP3Username,
                                          Opt.POP3Password)
                        Try
                            Pop3_Mail.Connect()
                            Pop3ConnectRow.SubItems(1).Text = "Completed"
                            Pop3ConnectRow.ImageIndex = 1
                        Catch ex As Exception
                            Pop3ConnectRow.SubItems(1).Text = "Failed"
                            MDone = True
                            Pop3ConnectRow.ImageIndex = 2
                            Me.ErrorsMsg.SelectionColor = Color.Green
                            Me.ErrorsMsg.AppendText("Pop3 Connect Failed" & vbCr)
                            Me.ErrorsMsg.SelectionColor = Color.Red
                            Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
                        End Try
                    Catch ex As Exception
                        Pop3ConnectRow.SubItems(1).Text = "Failed"
                        MDone = True
                        Pop3ConnectRow.ImageIndex = 2
                    End Try
                    State += 1
                    Tick = Timeout
                Case 5
                    Try
                        ReceiveRow = New ListViewItem( _
                                           String.Format("POP3 Receive Mail <{0}>", _
                                                                            Opt.POP3Server), 0)
                        ' This step makes no network call: the row is added already marked
                        ' Completed, and MDone ends the run.
                        ReceiveRow.SubItems.Add("Completed")
                        ListView1.Items.Add(ReceiveRow)
                        State += 1
                        Tick = Timeout
                        ReceiveRow.ImageIndex = 1
                        MDone = True
                    Catch ex As Exception
                        Me.ErrorsMsg.SelectionColor = Color.Red
                        Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
                    End Try
            End Select
        Catch ex As Exception
            Me.ErrorsMsg.SelectionColor = Color.Red
            Me.ErrorsMsg.AppendText(vbTab & ex.Message & vbCr & vbCr)
        End Try
        ' Re-enabled even when MDone is set, so the next due tick can relabel OK and stop the
        ' timer.
        Timer1.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Sends a short message from the configured account through the connected client.
    ''' </summary>
    Private Function SMTPSendEmailMsg(ByRef ToEmail As String, ByRef subj As String, _
                                      ByRef body_str As String) As Boolean
        ' Builds the message with the configured account as sender and one recipient, then passes
        ' the text from DALBEREX_SMTP.BuildBody to SMTPSend on the already connected client.
        Dim msg As New DalberexMailMessage
        msg.From = New EMAIL_ADDRESS(Opt.EmailAccount, Opt.EmailName)
        msg.ToAddr.Add(New EMAIL_ADDRESS(ToEmail))
        msg.Subject = subj
        msg.Body = body_str
        Try
            ' Success means the reply starts with 250, the SMTP completion code; exceptions other
            ' than SMTPException propagate to the caller's catch in State 2.
            Return Smtp_Mail.SMTPSend(Opt.EmailAccount, ToEmail, DALBEREX_SMTP.BuildBody(msg)).StartsWith("250")
        Catch ex As SMTPException
            ' Written back through ByRef so the caller's error log shows the exception text
            ' instead of the message body.
            body_str = ex.Message
            Return False
        End Try
    End Function

End Class
