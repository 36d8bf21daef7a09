Imports TTexter.DataBase
Imports TTexter.SMTP

Partial Public Class DispatchThread

    ''' <summary>
    ''' A send request: from the send dialog (Msg_Var -8 all members, -9 the group in Str3, -10 the
    ''' members in Str3 joined with ";", the text in Str2) or from the POP3 worker (an HDR_VAR, the
    ''' command's words in Str2; -14 the connection test's message, which is only logged). Each
    ''' recipient gets one stored message for the SMTP worker. Failures are logged, and a POP3
    ''' request that fails is answered to its sender.
    ''' </summary>
    Private Sub ProcessMailMessage(ByRef msg As DATA_MSG)
        Dim members As New List(Of USER_INFO)
        Dim text As String = msg.Str2
        Dim failure As String = Nothing
        Dim found() As USER_INFO
        Select Case msg.Msg_Var
            Case -8, HDR_VAR.FORWARDSENDALL
                Dim all() As USER_INFO = m_DBobj.GetAllUsers()
                If all IsNot Nothing Then members.AddRange(Array.FindAll(all, Function(u) u.uType = "1"))
            Case -9
                AddGroupMembers(msg.Str3, members)
            Case HDR_VAR.FORWARDSENDGROUP
                Dim words() As String = (msg.Str2 & " ").Split(New Char() {" "c}, 2)
                text = words(1).Trim
                AddGroupMembers(words(0), members)
            Case -10
                For Each name As String In msg.Str3.Split(";"c)
                    Dim us As USER_INFO = m_DBobj.GetUser(name)
                    If us Is Nothing Then failure = "Invalid User " & name Else members.Add(us)
                Next
            Case HDR_VAR.FORWARDSENDMEMBER
                text = ""
                found = FindUserFromInput(msg.Str2, text)
                If found IsNot Nothing Then members.AddRange(found)
            Case HDR_VAR.FORWARDSENDINFO, HDR_VAR.FORWARDEMERGENCYCONTACTINFO
                found = FindUserFromInput(msg.Str2, "")
                If found Is Nothing Then
                    failure = "Invalid User " & msg.Str2
                Else
                    QueueMail(msg.OrigUser, msg.Str1, MemberInfo(found(0), msg.Msg_Var = HDR_VAR.FORWARDEMERGENCYCONTACTINFO))
                    Exit Sub
                End If
            Case HDR_VAR.PLAIN_TEXT
                QueueMail(CType(msg.DataObj, EMAIL_ADDRESS), msg.Str1, msg.Str2)
                Exit Sub
            Case -14
                WriteToLog(ALERT_LEVEL.INFO, "Test Message " & msg.Str2)
                Exit Sub
            Case Else
                failure = "Unknown request " & msg.Msg_Var
        End Select
        If members.Count = 0 AndAlso failure Is Nothing Then failure = "Invalid User or Group " & If(msg.Str3, msg.Str2)

        ' A member's message says who sent it.
        If msg.OrigUserID <> "" Then
            Dim sender As USER_INFO = m_DBobj.GetUserFromIndex(msg.OrigUserID)
            If sender IsNot Nothing Then text = sender.Name.FullName(True) & ": " & text
        End If
        For Each us As USER_INFO In members
            Dim address As EMAIL_ADDRESS = MemberAddress(us)
            If address Is Nothing Then
                WriteToLog(ALERT_LEVEL.kSevere, "No address for " & us.Name.FullName(True))
            Else
                QueueMail(address, msg.Str1, text)
            End If
        Next
        If failure IsNot Nothing Then
            WriteToLog(ALERT_LEVEL.kSevere, failure)
            If msg.OrigUser IsNot Nothing Then QueueMail(msg.OrigUser, msg.Str1, "Failed to Process, " & failure)
        End If
    End Sub

    Private Sub AddGroupMembers(ByVal name As String, ByVal members As List(Of USER_INFO))
        Dim group As GROUP_INFO = FindGroupFromInput(name)
        If group Is Nothing Then Exit Sub
        For Each index As String In m_DBobj.GetAllUsersInGroup(New String() {group.Name})
            members.Add(m_DBobj.GetUserFromIndex(index))
        Next
    End Sub

    ''' <summary>
    ''' The cell number at its text service's domain when the member is texted, else the e-mail
    ''' address; Nothing when there is neither.
    ''' </summary>
    Private Function MemberAddress(ByVal us As USER_INFO) As EMAIL_ADDRESS
        If us.Text_Send AndAlso us.CellPhoneNumber <> "" Then
            Dim service As OPTION_INFO = m_DBobj.GetOption("TextServices", us.CellProvider)
            If service IsNot Nothing Then Return New EMAIL_ADDRESS(us.CellPhoneNumber & "@" & service.Parm1, us.Name.FullName(True))
        End If
        If us.Email_Address <> "" Then Return New EMAIL_ADDRESS(us.Email_Address, us.Name.FullName(True))
        Return Nothing
    End Function

    ''' <summary>
    ''' A member's phone numbers and address, or the member's emergency contacts.
    ''' </summary>
    Private Function MemberInfo(ByVal us As USER_INFO, ByVal emergency As Boolean) As String
        Dim info As String = us.Name.FullName(True)
        If Not emergency Then
            Return info & vbCrLf & "P" & us.PhoneNumber & " C" & us.CellPhoneNumber & vbCrLf & us.Email_Address & vbCrLf & _
                   us.Address1 & " " & us.City & " " & us.State & " " & us.Zip
        End If
        For Each id As String In New String() {us.Contact1ID, us.Contact2ID}
            Dim contact As USER_INFO = Nothing
            If id <> "" Then contact = m_DBobj.GetUserFromIndex(id)
            If contact IsNot Nothing Then info &= vbCrLf & contact.Name.FullName(True) & " P" & contact.PhoneNumber & " C" & contact.CellPhoneNumber
        Next
        If us.Contact3Name <> "" Then info &= vbCrLf & us.Contact3Name & " P" & us.Contact3Phone
        Return info
    End Function

    ''' <summary>
    ''' Stores one message from the club's account for the SMTP worker and shows it in the list.
    ''' </summary>
    Private Sub QueueMail(ByVal recipient As EMAIL_ADDRESS, ByVal subject As String, ByVal body As String)
        Dim mail As New DalberexMailMessage
        mail.From = New EMAIL_ADDRESS(g_Options.EmailAccount, g_Options.EmailName)
        mail.ToAddr.Add(recipient)
        mail.Subject = subject
        mail.Body = body
        Dim row As New MAILMESSAGE_DB
        row.Stat = EMAIL_STATUS.SENDMSG
        row.Dir = EMAIL_DIRECTION.SENDING
        row.FromAddr = g_Options.EmailName
        row.ToAddr = If(recipient.DisplayName <> "", recipient.DisplayName, recipient.Address)
        row.RawEmail = DALBEREX_SMTP.BuildBody(mail)
        If m_DBobj.AddNewMailMessage(row) = 1 Then
            WriteToEmailMessageList(row)
        Else
            WriteToLog(ALERT_LEVEL.kSevere, m_DBobj.GetErrorMsg())
        End If
    End Sub

End Class
