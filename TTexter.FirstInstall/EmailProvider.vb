' Lets the user pick an email provider during setup. The constructor loads server entries from
' EMSERVERS.XML in the application folder and adds one radio button per entry, followed by a
' preselected "Other" button. After the dialog closes, GetPage finds the checked button by
' position and copies that entry's POP3 and SMTP settings into cfg, or fixed defaults for "Other".
' Button i matches server i, so the constructor must run before GetPage.
Imports TTexter.DataBase

Public Class EmailProvider
    ''' <summary>
    ''' Starts as an empty array so GetPage's loop does nothing when no servers were loaded.
    ''' </summary>
    Private Rb As RadioButton() = {}
    Private EM_Servers() As EM_SERVER_INFO
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Public Sub New(ByRef cfg As MySettings)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Buttons are stacked from y = 20 in 20-pixel steps, so the third button sits at y = 60.
        Dim Cnt As Integer = 0, ofs As Integer = 20
        EM_Servers = CEMServers.load(My.Application.Info.DirectoryPath & "\EMSERVERS.XML")

        If EM_Servers IsNot Nothing AndAlso EM_Servers.Length > 0 Then
            ' A VB upper bound of Length gives Length + 1 slots; the extra last slot holds
            ' "Other".
            ReDim Rb(EM_Servers.Length)
            Me.SuspendLayout()

            For Each server As EM_SERVER_INFO In EM_Servers
                Rb(Cnt) = New RadioButton
                Rb(Cnt).Text = server.Name
                Rb(Cnt).TabIndex = Cnt
                Rb(Cnt).Name = "RadioButton" & Cnt
                Rb(Cnt).AutoSize = True
                Rb(Cnt).Location = New Point(17, ofs)
                Rb(Cnt).Size = New System.Drawing.Size(90, 17)
                Rb(Cnt).TabStop = True
                Rb(Cnt).UseVisualStyleBackColor = True
                Me.Controls.Add(Rb(Cnt))
                ofs += 20
                Cnt += 1
            Next

            ' "Other" lands at index EM_Servers.Length and is checked, so some button is always
            ' selected.
            Rb(Cnt) = New RadioButton
            Rb(Cnt).Text = "Other"
            Rb(Cnt).TabIndex = Cnt
            Rb(Cnt).Name = "RadioButton" & Cnt
            Rb(Cnt).AutoSize = True
            Rb(Cnt).Location = New Point(17, ofs)
            Rb(Cnt).Size = New System.Drawing.Size(90, 17)
            Rb(Cnt).TabStop = True
            Rb(Cnt).UseVisualStyleBackColor = True
            Rb(Cnt).Checked = True
            Me.Controls.Add(Rb(Cnt))
            Me.ResumeLayout(False)
        End If
    End Sub
    Public Sub GetPage(ByRef cfg As MySettings)
        Dim Cnt As Integer = 0, parts As String(), dparts As String(), sparts As String()
        ' Cnt ends at the checked button's index, or at Rb.Length if none is checked.
        For Each r As RadioButton In Rb
            If r.Checked Then Exit For
            Cnt += 1
        Next

        If Cnt < Rb.Length AndAlso Rb(Cnt) IsNot Nothing Then
            ' An index equal to EM_Servers.Length is the "Other" button.
            If Cnt < EM_Servers.Length Then
                If Not EM_Servers(Cnt) Is Nothing Then

                    cfg.POP3Server = EM_Servers(Cnt).POP3Addr
                    cfg.POP3Port = EM_Servers(Cnt).POP3Port
                    cfg.POP3Secure = EM_Servers(Cnt).POP3Secure
                    cfg.SMTPServer = EM_Servers(Cnt).SMTPAddr
                    cfg.SMTPPort = EM_Servers(Cnt).SMTPPort
                    cfg.SMTPSecure = EM_Servers(Cnt).SMTPSecure
                    cfg.Authenticate = EM_Servers(Cnt).Authenticate

                    parts = cfg.EmailAccount.Split("@"c)
                    If parts.Length > 1 Then
                        dparts = parts(1).Split("."c)
                        If dparts.Length > 1 Then
                            sparts = cfg.POP3Server.Split("."c)
                            If sparts.Length = 3 Then
                                cfg.EmailAccount = parts(0) & "@" & sparts(1) & "." & sparts(2)
                            End If
                        End If
                    End If
                End If
            Else
                ' For "Other", plain unsecured ports 110 and 25 are used, without authentication.
                cfg.POP3Server = "pop.mail.com"
                cfg.POP3Port = 110
                cfg.POP3Secure = False
                cfg.SMTPServer = "smtp.mail.com"
                cfg.SMTPPort = 25
                cfg.SMTPSecure = False
                cfg.Authenticate = False
            End If
        End If

    End Sub
End Class
