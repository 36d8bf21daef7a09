Imports TTexter.DataBase
Imports Licensor
Imports System.IO

Public Class InMsgPanelDisplayMsg

#Region "Internal Class Variables.   "
    Private p_mailmsg As MAILMESSAGE_DB
    Private p_RxMsg As DalberexMailMessage
#End Region

#Region "Constructors, properties, Etc.   "

    Public Sub New(ByVal mail As MAILMESSAGE_DB)
        p_mailmsg = mail

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

#End Region

    Private Sub InMsgPanelDisplayMsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If p_mailmsg Is Nothing Then Return
        DisplayMail(p_mailmsg)
    End Sub


    Public Sub DisplayMail(ByRef p_mail As MAILMESSAGE_DB)

        Dim objMailParse As New Pop3.Pop3MimeParse

        Panel3.SuspendLayout()
        Me.SuspendLayout()
        Panel3.Controls.Clear()


        'Parse the msgto Determine
        p_RxMsg = objMailParse.ParseEmail(p_mail.RawEmail)
        'What is the  Mime multipar/mime-type
        'txt/plain 
        'text/html
        'And the time to sort out the text/type if it exists

        If p_RxMsg.MediaMainType = "text" And p_RxMsg.MediaSubType = "html" Then
            'If I find an mime document of type = text/html
            'I will display it. 
            'We have an indication of what text/mime is in the body aka : RxMsg.Body.ToString
            'A TEXT/HTML section is always GREAT :)
            Dim msg As New System.Windows.Forms.WebBrowser
            msg.Size = Panel3.Size
            msg.AllowNavigation = False
            msg.Dock = DockStyle.Fill
            Panel3.Controls.Add(msg)
            msg.DocumentText = p_RxMsg.Body.ToString

        ElseIf p_RxMsg.MediaMainType = "text" And p_RxMsg.MediaSubType = "plain" Then

            'cool has it mailer... pure mail, A very good mime type. no 
            'need to have special software to view it just notepad can handle it....
            'we already parse out all the neccessary septoratosr so we TRUST the data is 
            'the same as it was sent with the exprception of any special attachments.. 

            Dim msg As New System.Windows.Forms.RichTextBox
            msg.Dock = DockStyle.Fill
            msg.Text = p_RxMsg.Body.ToString
            Panel3.Controls.Add(msg)

        ElseIf p_RxMsg.MediaMainType = "multipart" And p_RxMsg.MediaSubType = "mixed" Then

            'Test to see if there is an alternative - multipart alternative entry


            'Find the first  HTML Section
            Dim blnOK As Boolean = False
            For Each M As DalberexMailMessage In p_RxMsg.Entities

                If M.MediaMainType = "multipart" And M.MediaSubType = "alternative" Then
                    If FindMsgToFillPanel(M.Entities) = True Then
                        blnOK = True
                        Exit For
                    Else
                        Continue For
                    End If
                ElseIf M.MediaMainType = "text" And M.MediaSubType = "html" Then
                    Dim msg As New System.Windows.Forms.WebBrowser
                    msg.Size = Panel3.Size
                    msg.AllowNavigation = False
                    msg.Dock = DockStyle.Fill
                    Panel3.Controls.Add(msg)
                    msg.DocumentText = M.Body.ToString
                    blnOK = True
                    Exit For
                End If
            Next

            If blnOK = False Then
                'Find the first  Plain Text Section
                For Each M As DalberexMailMessage In p_RxMsg.Entities

                    If M.MediaMainType = "text" And M.MediaSubType = "plain" Then

                        Dim msg As New System.Windows.Forms.RichTextBox
                        msg.Size = Panel3.Size
                        msg.Dock = DockStyle.Fill
                        Panel3.Controls.Add(msg)
                        msg.Text = M.Body.ToString
                        Exit For
                    End If
                Next

            End If


        ElseIf (p_RxMsg.MediaMainType = "multipart" And p_RxMsg.MediaSubType = "alternative") Or _
              (p_RxMsg.MediaMainType = "multipart" And p_RxMsg.MediaSubType = "report") _
                Then
            FindMsgToFillPanel(p_RxMsg.Entities)
            'Find the an HTML section for the email message viewing enjoyment
            'JSut dump the message and worry about the contents later...
        End If
        AttachMenuStrip.Items.Clear()

        'If there is an mime attachment msg, then construct the items in the AttachMenuStrip enum collection
        If p_RxMsg.Attachments.Count > 0 Then
            Me.IconPanel.Visible = True
            For Each a As System.Net.Mail.Attachment In p_RxMsg.Attachments
                AttachMenuStrip.Items.Add(a.Name)
            Next

            'And Last but not Least add a BULK -Save All Attachment to DISK. selection key

            AttachMenuStrip.Items.Add(New ToolStripSeparator)
            AttachMenuStrip.Items.Add("Save All attachments")
        Else : Me.IconPanel.Visible = False
        End If

        Dim strMailFromAddress As String = ""
        'Let just see if we really need to dig into the mime document..

        If p_mail.FromAddr = "" Then

            If p_RxMsg.From Is Nothing = False Then
                If p_RxMsg.From.DisplayName = "" Then
                    strMailFromAddress = p_RxMsg.From.Address
                Else

                    strMailFromAddress = p_RxMsg.From.DisplayName


                End If
            End If
        Else
            'ahhh, The TBO listeDB table has FromAddr data so just dump it and save the the CPU
            'cycles for something else
            strMailFromAddress = p_mail.FromAddr
        End If

        'Determine if we have To Addresses
        Dim strTotal As String = ""
        If p_RxMsg IsNot Nothing Then


            If p_RxMsg.ToAddr Is Nothing = False Then
                Dim strTemp As String = ""


                For Each msg In p_RxMsg.ToAddr
                    If strTemp <> "" Then strTemp &= ";"
                    'Passed both tests... Dump it...


                    If msg.DisplayName = "" Then
                        strTemp &= msg.Address
                    Else
                        strTemp &= msg.DisplayName
                    End If
                Next

                'Dump the result to the ToByrf string.

                strTotal = strTemp

            End If
        End If


        Select Case p_mail.Dir

            Case MailDir.IN

                Me.Label1.Text = "From:"
                Me.Label3.Text = "  To:"
                Me.FromLine.Text = strMailFromAddress
                Me.ToLine.Text = strTotal
            Case MailDir.OUT  'SHould not happen
                Me.Label1.Text = "  To:"
                Me.Label3.Text = "From:"
                Me.FromLine.Text = strTotal
                Me.ToLine.Text = strMailFromAddress
        End Select

        Dim oHandle As System.IntPtr = Me.Handle
        Dim oGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(oHandle)
        Dim myStringSize As SizeF
        Dim LineLen As Integer

        myStringSize = oGraphics.MeasureString(Me.FromLine.Text, Me.FromLine.Font)
        LineLen = CInt(myStringSize.Width + 1)
        oGraphics.Dispose()
        Me.Splitter1.SplitPosition = LineLen + 5

        If p_RxMsg.Subject Is Nothing = False Then Me.SubjectLine.Text = p_RxMsg.Subject
        Dim BodyText As String = p_RxMsg.Body
        Panel3.ResumeLayout(False)
        Panel3.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Public Function FindMsgToFillPanel(ByRef Entities As List(Of DalberexMailMessage)) As Boolean

        Dim blnOK As Boolean = False
        For Each M As DalberexMailMessage In Entities

            If M.MediaMainType = "text" And M.MediaSubType = "html" Then
                Dim msg As New System.Windows.Forms.WebBrowser
                msg.Size = Panel3.Size
                msg.AllowNavigation = False
                msg.Dock = DockStyle.Fill
                Panel3.Controls.Add(msg)
                msg.DocumentText = M.Body.ToString
                blnOK = True
                Exit For
            End If
        Next


        If blnOK = False Then
            'Find the first  Plain Text Section
            For Each M As DalberexMailMessage In Entities

                If M.MediaMainType = "text" And M.MediaSubType = "plain" Then

                    Dim msg As New System.Windows.Forms.RichTextBox
                    msg.Size = Panel3.Size
                    msg.Dock = DockStyle.Fill
                    Panel3.Controls.Add(msg)
                    msg.Text = M.Body.ToString
                    blnOK = True
                    Exit For
                End If
            Next

        End If
        Return blnOK
    End Function

    Private Sub AttachMenuStrip_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles AttachMenuStrip.ItemClicked
        If e.ClickedItem.Text = "Save All attachments" Then

            Dim objfolder As New FolderBrowserDialog
            If objfolder.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim baseDir As String = Path.GetFullPath(objfolder.SelectedPath)
                If Not baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then baseDir &= Path.DirectorySeparatorChar
                For Each a As System.Net.Mail.Attachment In p_RxMsg.Attachments
                    Dim target As String = Path.GetFullPath(Path.Combine(baseDir, Path.GetFileName(a.Name)))
                    If target.Length > baseDir.Length AndAlso target.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) Then
                        MakeFile(a.ContentStream, target)
                    End If
                Next
            End If


        Else
            For Each a As System.Net.Mail.Attachment In p_RxMsg.Attachments

                If e.ClickedItem.Text = a.Name Then
                    Dim OB As New SaveFileDialog
                    OB.FileName = a.Name
                    If OB.ShowDialog = Windows.Forms.DialogResult.OK Then
                        MakeFile(a.ContentStream, OB.FileName)
                    End If
                End If
            Next
        End If


    End Sub


    Sub MakeFile(ByRef x As System.IO.MemoryStream, ByVal filename As String)

        Dim fs As New FileStream(filename, FileMode.Create)

        x.Position = 0
        Try
            Dim w As New BinaryWriter(fs)
            Dim r As New BinaryReader(x)
            Dim b() As Byte = r.ReadBytes(CInt(x.Length))
            w.Write(b)
        Catch ex As Exception
            'do nothing
        End Try
        fs.Close()
    End Sub

    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint

    End Sub
End Class
