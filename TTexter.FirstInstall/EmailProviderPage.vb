Imports TTexter.DataBase

Public Class EmailProviderPage
    Dim Rb() As RadioButton = {}
    Dim EM_Servers() As EM_SERVER_INFO

    ' Loads the listed servers
    Public Function loadPage(ByRef cfg As MySettings) As Boolean
        Dim i As Integer = 0
        Dim y As Integer = 20, s As EM_SERVER_INFO

        ' Nothing means the list could not be loaded; only that case reports failure to the
        ' caller.
        EM_Servers = CEMServers.load(My.Application.Info.DirectoryPath & "\EMSERVERS.XML")
        If EM_Servers Is Nothing Then
            Return False
        End If
        ' An empty list reports success without creating any buttons, so Rb stays empty.
        If EM_Servers.Length <= 0 Then
            Return True
        End If

        ' The bound is the upper index, so this gives Length + 1 slots: one per provider plus the
        ' final "Other" button.
        ReDim Rb(EM_Servers.Length)

        SuspendLayout()

        For Each s In EM_Servers
            ' add a radio button
            Rb(i) = New RadioButton
            Rb(i).Text = s.Name
            Rb(i).TabIndex = i
            Rb(i).Name = "RadioButton" & i
            Rb(i).AutoSize = True
            ' With two providers they sit at y 20 and 40, and "Other" at 60.
            Rb(i).Location = New Point(17, y)
            Rb(i).Size = New System.Drawing.Size(90, 17)
            Rb(i).TabStop = True
            Rb(i).UseVisualStyleBackColor = True
            Me.Controls.Add(Rb(i))
            y += 20 ' the next radio button will appear this much under the current one
            i += 1
        Next
        ' Add the "Other" radio button at the end
        Rb(i) = New RadioButton
        Rb(i).Text = "Other"
        Rb(i).TabIndex = i
        Rb(i).Name = "RadioButton" & i
        Rb(i).AutoSize = True
        Rb(i).Location = New Point(17, y)
        Rb(i).Size = New System.Drawing.Size(90, 17)
        Rb(i).TabStop = True
        Rb(i).UseVisualStyleBackColor = True
        ' Checking "Other" means a choice is selected when the page first shows.
        Rb(i).Checked = True
        Me.Controls.Add(Rb(i))

        ResumeLayout(False)
        Return True
    End Function

    Public Sub GetPage(ByRef cfg As MySettings)
        Dim Index As Integer = 0, r As RadioButton

        ' Index stops at the checked button, or reaches Rb.Length when none is checked, which
        ' leaves cfg unchanged.
        For Each r In Rb
            If r.Checked Then
                Exit For
            End If
            Index += 1
        Next
        If Index >= Rb.Length Then
            Return
        Else
            If Rb(Index) Is Nothing Then
                Return
            End If
        End If
        ' If index is less than the length of our array plus one and the button is not nothing
        ' then the index matches the one of the buttons.
        If Index < EM_Servers.Length Then
            ' this prevents a jump outside of our array and the setting of the mail server info
            If EM_Servers(Index) IsNot Nothing Then
                ' Button i was built from EM_Servers(i), so the same index picks its provider.
                With cfg
                    ' set the mail servers options
                    .POP3Server = EM_Servers(Index).POP3Addr
                    .POP3Port = EM_Servers(Index).POP3Port
                    .POP3Secure = EM_Servers(Index).POP3Secure

                    .SMTPServer = EM_Servers(Index).SMTPAddr
                    .SMTPPort = EM_Servers(Index).SMTPPort
                    .SMTPSecure = EM_Servers(Index).SMTPSecure

                    .Authenticate = EM_Servers(Index).Authenticate
                End With
            End If
        Else
            ' Set the default settings since the index matches the last radio button which is "Other"
            With cfg
                .POP3Server = "mail.web.com"
                .POP3Port = 110
                .POP3Secure = False

                .SMTPServer = "smtp.web.com"
                .SMTPPort = 25
                .SMTPSecure = False

                .Authenticate = False
            End With
        End If
    End Sub
End Class
