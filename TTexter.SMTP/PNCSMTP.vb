Imports System.Net.Sockets
Imports System.IO
Imports System.Net.Security
Imports System.Threading
Imports System.Security.Authentication
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' The message holds the server reply that failed the check.
''' </summary>
Public Class SMTPException
    Inherits System.ApplicationException
    Public Sub New(ByVal msg As String)
        MyBase.New(msg)
    End Sub
End Class

''' <summary>
''' One session per instance: SMTPConnect, then SMTPSend, then SMTPCLose. The socket comes from the
''' inherited TcpClient.
''' </summary>
Public Class DALBEREX_SMTP
    Inherits TcpClient
    Private LineTerm As String = vbCrLf
    Private myNetworkStream As System.Net.Sockets.NetworkStream
    Private myssl As SslStream
    Private bodyend As String = vbCrLf & "." & vbCrLf
    ''' <summary>
    ''' Set only after the server accepts the message body.
    ''' </summary>
    Public traceID As String               '12/21/07 ID returned in OK after Data sent
    Public TraceFlag As Boolean                  '12/21/07 trace turned on if true
    Private tracefile As StreamWriter            '12/21/07 file for trace information
    Event SendCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    Private pHost As String
    Private pPort As Integer
    Private pUser As String
    Private pPassword As String
    Private UseSSL As Boolean
    Private pTimeout As Integer
    Private pPriority As Integer

    Public Sub TurnTraceOn()                    '12/21/07
        TraceFlag = True
        ' The file is relative to the current directory and is overwritten on each call because
        ' append is False.
        tracefile = New StreamWriter("smtpTrace.txt", False)
    End Sub
    Public Sub TurnTraceOff()                   '12/21/07
        If TraceFlag Then
            tracefile.Close()
            TraceFlag = False
        End If
    End Sub
    Property EnableSsl() As Boolean
        Get
            Return UseSSL
        End Get
        Set(ByVal value As Boolean)
            UseSSL = value
        End Set

    End Property
    Property Host() As String
        Get
            Return pHost
        End Get
        Set(ByVal value As String)
            pHost = value
        End Set
    End Property
    Property Port() As Integer
        Get
            Return pPort
        End Get
        Set(ByVal value As Integer)
            pPort = value
        End Set
    End Property
    Property UserName() As String
        Get
            Return pUser
        End Get
        Set(ByVal value As String)
            pUser = value
        End Set
    End Property
    Property Password() As String
        Get
            Return pPassword
        End Get
        Set(ByVal value As String)
            pPassword = value
        End Set
    End Property
    Property Timeout() As Integer
        Get
            Return pTimeout
        End Get
        Set(ByVal value As Integer)
            pTimeout = value
        End Set
    End Property
    Property Priority() As Integer
        Get
            Return pPriority
        End Get
        Set(ByVal value As Integer)
            pPriority = value
        End Set
    End Property

    ''' <summary>
    ''' This overload stores the settings, then connects with them.
    ''' </summary>
    Public Function SMTPConnect(ByVal server As String, ByVal port As Integer, ByVal username As String, ByVal password As String) As String
        pHost = server
        pPort = port
        pUser = username
        pPassword = password
        Return SMTPConnect()
    End Function
    Public Function SMTPConnect() As String
        '11/3/07 Create Connection to SMTP server - wait for 2000 - OK expected back
        '12/12/07 implemented UseSSL logic and STARTTLS stuff
        Dim response As String = Nothing
        Dim cmd As String
        ' This uses the Port property, which holds pPort.
        Connect(pHost, Me.Port)
        Dim ntk As NetworkStream = GetStream()
        myNetworkStream = ntk                  'save to close and destroy
        ' The pause gives a plaintext server time to send its greeting. If nothing is waiting
        ' afterwards and EnableSsl is set, the server is taken to expect TLS from the first byte.
        Thread.Sleep(2000)
        Try
            'Read in any greeting message from server 
            If Not ntk.DataAvailable And UseSSL Then
                Dim base64 As String
                Dim b() As Byte
                ' With leaveInnerStreamOpen set to False, disposing this SslStream also closes
                ' myNetworkStream.
                myssl = New SslStream(myNetworkStream, False, AddressOf ValidateServerCertificate)
                Try
                    ' The certificate must be issued for pHost. ValidateServerCertificate rejects
                    ' any policy error that the program's certificate callback does not accept.
                    myssl.AuthenticateAsClient(pHost)
                Catch e As Exception
                    Console.WriteLine("Exception: {0}", e.Message)
                    If e.InnerException IsNot Nothing Then
                        tracemsg(String.Format("Inner exception: {0}", e.InnerException.Message))
                    End If
                    tracemsg("Authentication failed - closing the connection.")
                    myNetworkStream.Close()
                    ' A failed handshake returns the error instead of throwing. The socket is
                    ' already closed at this point.
                    Return "TLS handshake failed: " & e.Message
                End Try
                ' With direct TLS the 220 greeting can only be read after the handshake.
                response = GetSSLResponse()
                If response.Substring(0, 3) <> "220" Then
                    Throw New SMTPException(response)
                End If
                cmd = "EHLO " & Environment.MachineName & LineTerm  '11/21/07 EHLO command
                WriteSSL(cmd)
                response = GetSSLResponses(2000)
                ' Only the code on the first line of a multi-line reply is checked.
                If response.Substring(0, 3) <> "250" Then     '12/12/08 Check for good response
                    Throw New SMTPException(response)
                End If
                cmd = "AUTH PLAIN " & LineTerm       '12/11/07 auth plain
                WriteSSL(cmd)
                response = GetSSLResponse()
                If response.Substring(0, 3) <> "334" Then '12/12/08 Check for good response
                    Throw New SMTPException(response)
                End If
                ' The AUTH PLAIN payload is NUL, user, NUL, password, encoded as ASCII. For user
                ' "a" and password "b" the bytes are 00 61 00 62, which encode to "AGEAYg==".
                b = System.Text.Encoding.ASCII.GetBytes(ControlChars.NullChar + UserName + ControlChars.NullChar + Password) '11/19/07 build user/password
                base64 = Convert.ToBase64String(b)      '11/19/07 convert to base64
                cmd = base64 & LineTerm
                Dim saveTrace As Boolean = TraceFlag
                ' Tracing is off only for this write, so the base64 credentials never reach the
                ' trace file. Only the placeholder below is logged.
                TraceFlag = False
                WriteSSL(cmd)
                TraceFlag = saveTrace
                tracemsg("SSLWRITE:<credentials>")
                response = GetSSLResponse()
                If response.Substring(0, 3) <> "235" Then '12/12/08 Check for good response
                    Throw New SMTPException(response)
                End If
            Else
                response = GetResponse()     '2/13/07 Read first response 220 OK for SMTP server
                If response.Substring(0, 3) <> "220" Then
                    Throw New SMTPException(response)
                End If
                cmd = "EHLO " & Environment.MachineName & LineTerm
                Write(cmd)
                response = GetResponses(2000)
                If response.Substring(0, 3) <> "250" Then     '12/12/08 Check for good response
                    Throw New SMTPException(response)
                End If
                ' A login is attempted only if the EHLO reply advertises STARTTLS. Otherwise the
                ' session stays plaintext without AUTH, and the EHLO reply is returned.
                If response.Contains("STARTTLS") Then
                    cmd = "STARTTLS " & LineTerm       '12/11/07 request starttls
                    Write(cmd)
                    response = GetResponses(2000)
                    ' After this 220 the TLS handshake must start on the same socket. No further
                    ' plaintext read may happen before it.
                    If response.Substring(0, 3) <> "220" Then
                        Throw New SMTPException(response)
                    End If
                    ' Create an SSL stream that will close the client's stream.
                    myssl = New SslStream(myNetworkStream, False, AddressOf ValidateServerCertificate)
                    ' The server name must match the name on the server certificate.
                    Try
                        myssl.AuthenticateAsClient(pHost)
                    Catch e As Exception
                        Console.WriteLine("Exception: {0}", e.Message)
                        If e.InnerException IsNot Nothing Then
                            Console.WriteLine("Inner exception: {0}", e.InnerException.Message)
                        End If
                        Console.WriteLine("Authentication failed - closing the connection.")
                        myNetworkStream.Close()
                        Return "TLS handshake failed: " & e.Message
                    End Try
                    ' The server forgets what it knew before the handshake, so EHLO is sent again.
                    cmd = "EHLO " & Environment.MachineName & LineTerm
                    WriteSSL(cmd)
                    response = GetSSLResponses(2000)
                    If response.Substring(0, 3) <> "250" Then
                        Throw New SMTPException(response)
                    End If
                    cmd = "AUTH PLAIN " & LineTerm       '12/11/07 auth plain
                    WriteSSL(cmd)
                    response = GetSSLResponse()
                    If response.Substring(0, 3) <> "334" Then '12/12/08 Check for good response
                        Throw New SMTPException(response)
                    End If
                    Dim base64 As String
                    tracemsg("USERCODE = " & UserName)
                    ' This path lowercases the user name. The direct-TLS path sends it unchanged.
                    Dim b() As Byte = System.Text.Encoding.ASCII.GetBytes(ControlChars.NullChar + UserName.ToLower + ControlChars.NullChar + Password) '11/19/07 build user/password
                    base64 = Convert.ToBase64String(b)      '11/19/07 convert to base64
                    cmd = base64 & LineTerm
                    Dim saveTrace As Boolean = TraceFlag
                    TraceFlag = False
                    WriteSSL(cmd)
                    TraceFlag = saveTrace
                    tracemsg("SSLWRITE:<credentials>")
                    response = GetSSLResponse()
                    If response.Substring(0, 3) <> "235" Then '12/12/08 Check for good response
                        Throw New SMTPException(response)
                    End If
                End If
            End If
        Catch ex As Exception
            ' An SMTPException thrown above also ends here. The method then returns the last reply
            ' read, or the error when no whole reply was read, so the caller must check the reply
            ' code itself.
            If response Is Nothing OrElse response.Length < 3 Then response = "Connection failed: " & ex.Message
        End Try
        Return response
    End Function
    Public Sub tracemsg(ByVal msg As String)      '12/21/07
        If TraceFlag Then
            tracefile.WriteLine(msg)
        End If
    End Sub
    Public Sub tracemsg(ByVal format As String, ByVal arg() As Object)      '12/21/07
        If TraceFlag Then
            tracefile.WriteLine(format, arg)
        End If
    End Sub
    Public Function SMTPSend(ByVal From As String, ByVal ToAddr As String, ByVal Body As String)
        'Sends a mail message from the source to get across to the target dalberex member
        Dim response As String
        Dim cmd As String
        cmd = "MAIL FROM:<" & From & ">" & LineTerm
        If myssl IsNot Nothing Then
            WriteSSL(cmd)
            response = GetSSLResponse()
        Else
            Write(cmd)
            response = GetResponse()
        End If
        If response.Substring(0, 3) <> "250" Then     '12/12/08 Check for good response
            Throw New SMTPException(response)
        End If
        cmd = "RCPT TO: <" & ToAddr & ">" & LineTerm      '11/21/07 send recipient tp address
        If myssl IsNot Nothing Then
            WriteSSL(cmd)
            response = GetSSLResponse()
        Else
            Write(cmd)
            response = GetResponse()
        End If
        If response.Substring(0, 3) <> "250" Then     '12/12/08 Check for good response
            Throw New SMTPException(response)
        End If
        cmd = "DATA" & LineTerm        '11/21/07 Ok to send DATA
        If myssl IsNot Nothing Then
            WriteSSL(cmd)
            response = GetSSLResponse()
        Else
            Write(cmd)
            response = GetResponse()
        End If
        ' Only the first two characters are checked, so the expected 354 passes.
        If response.Substring(0, 2) <> "35" Then    '10/12/08 Check for good response
            Throw New SMTPException(response)
        End If
        ' Body is sent exactly as given and nothing is appended. The caller's text must already
        ' end with the line holding a single dot.
        If myssl IsNot Nothing Then
            WriteSSL(Body)
            response = GetSSLResponse()
        Else
            Write(Body)
            response = GetResponse()
        End If
        If response.Substring(0, 3) <> "250" Then     '12/12/08 Check for good response
            Throw New SMTPException(response)
        End If
        ' The text after "250 " is kept, including the trailing CRLF. "250 2.0.0 Ok: queued" gives
        ' "2.0.0 Ok: queued" plus CRLF.
        traceID = response.Substring(4)
        Return response
    End Function
    Public Function SMTPCLose() As String
        Dim response As String
        If myNetworkStream IsNot Nothing Then
            Dim cmd As String
            cmd = "QUIT" & LineTerm
            If myssl IsNot Nothing Then
                WriteSSL(cmd)
                response = GetSSLResponse()
            Else
                Write(cmd)
                response = GetResponse()
            End If
            ' Any 22x reply is accepted, normally 221.
            If response.Substring(0, 2) <> "22" Then     '12/12/08 Check for good response
                Throw New SMTPException(response)
            End If
            ' The stream is closed first, then the TcpClient itself.
            myNetworkStream.Close()
            Me.Close()
            Return "OK"
        Else
            ' myNetworkStream is set only once SMTPConnect or Write has run.
            Return "Already Closed"
        End If
    End Function
    ''' <summary>
    ''' Creates the Body to be Sent for SMTP Message to Team Texter: the message text as SMTPSend
    ''' takes it, dot-stuffed and ending with the line holding a single dot.
    ''' </summary>
    ''' <remarks> Initial Creation 11/3/07</remarks>
    Public Shared Function BuildBody(ByVal dalberex As TTexter.DataBase.DalberexMailMessage) As String
        Dim body As String

        body = String.Format("From: """"{0}"""" <{1}>", dalberex.From.DisplayName, dalberex.From.Address) & vbCrLf
        ' Only the first recipient is written into the To header.
        body &= String.Format("To: """"{0}"""" <{1}>", dalberex.ToAddr(0).DisplayName, dalberex.ToAddr(0).Address) & vbCrLf
        body &= "Subject:" & dalberex.Subject & vbCrLf
        body &= "MIME-Version: 1.0" & vbCrLf
        body &= "X-Mailer: Team Texter 0.0.6.0" & vbCrLf
        ' Any other priority value adds no Priority header.
        Select Case dalberex.Priority
            Case System.Net.Mail.MailPriority.Normal
                body &= "Priority: normal" & vbCrLf
            Case System.Net.Mail.MailPriority.High
                body &= "Priority: high" & vbCrLf
            Case System.Net.Mail.MailPriority.Low
                body &= "Priority: low" & vbCrLf
        End Select
        body &= "Content-Type: text/plain;" & vbCrLf
        ' The empty line ends the headers, and dalbeRex.Body follows as the message text.
        body &= "Content-Transfer-Encoding: 8bit" & vbCrLf & vbCrLf
        body &= dalberex.Body
        Return body.Replace(vbCrLf & ".", vbCrLf & "..") & vbCrLf & "." & vbCrLf
    End Function
    Function MD5Encrypt(ByVal sInput As String) As String
        Dim bHash As Byte()
        Dim i As Integer
        Dim oMD5 As New MD5CryptoServiceProvider()
        Dim byByte As Byte()
        Dim oAscii As New ASCIIEncoding()

        '  create byte array
        byByte = oAscii.GetBytes(sInput)

        '  Cipher return byte array for byte array
        bHash = oMD5.ComputeHash(byByte)

        '  Build string with cipher
        Dim sResult As New StringBuilder()
        For i = 0 To bHash.Length() - 1
            ' "X2" gives two uppercase hex digits per byte, so the 16-byte hash becomes 32
            ' characters.
            sResult.Append(bHash(i).ToString("X2"))
        Next

        '  Return string

        MD5Encrypt = sResult.ToString

    End Function

    Sub WriteSSL(ByVal message As String)
        Try
            Dim ASCII As New System.Text.ASCIIEncoding '11/21/07 need to write out message as Ascii characters
            Dim arrWriteBuffer() As Byte = ASCII.GetBytes(message) 'encode the message into a byte array
            myssl.Write(arrWriteBuffer, 0, arrWriteBuffer.Length) 'write the message to the server
            tracemsg("SSLWRITE:" & message)
        Catch ex As Exception
        End Try
    End Sub
    
    Sub Write(ByVal message As String)
        Dim ASCII As New System.Text.ASCIIEncoding '11/21/07 need to write out message as Ascii characters
        Dim arrWriteBuffer() As Byte = ASCII.GetBytes(message) 'encode the message into a byte array
        Dim ntk As NetworkStream = GetStream()
        ' Each plain write refreshes the stream that SMTPCLose later closes.
        myNetworkStream = ntk                  'save to close and destroy
        ntk.Write(arrWriteBuffer, 0, arrWriteBuffer.Length) 'write the message to the server
        tracemsg("WRITE:" & message)
    End Sub
    
    Function GetResponse() As String
        'Recieve from master feedback from remote server
        Dim intBytesRead As Integer
        Dim intCount As Integer
        Dim ASCII As New System.Text.ASCIIEncoding
        Dim response As String
        ' Indexes 0 to 1024 exist, so one reply line must fit in 1025 bytes.
        Dim arrReadBuffer(1024) As [Byte] 'Create a byte array to hold the message read from the server
        Dim ntk As NetworkStream = GetStream()
        intCount = 0
        Do
            Dim readbit(2) As Byte
            ' Reading one byte at a time up to LF stops exactly at the end of a line. No bytes of
            ' the next reply are consumed.
            intBytesRead = ntk.Read(readbit, 0, 1)  ' read buffer from master
            If intBytesRead = 1 Then
                arrReadBuffer(intCount) = readbit(0)
                intCount += 1
                If readbit(0) = 10 Then Exit Do 'found end of line
            Else
                ' A read of zero bytes means the server closed the connection. The partial line
                ' gathered so far is returned.
                Exit Do
            End If
        Loop
        response = ASCII.GetString(arrReadBuffer, 0, intCount)  'get meaningful string from buffer
        tracemsg("READ:" & response)
        Return response
    End Function
    Function GetSSLResponse() As String
        'Recieve from master feedback from remote server
        Dim intBytesRead As Integer
        Dim intCount As Integer
        Dim ASCII As New System.Text.ASCIIEncoding
        Dim response As String
        Dim arrReadBuffer(1024) As [Byte] 'Create a byte array to hold the message read from the server
        intCount = 0
        Do
            Dim readbit(2) As Byte
            intBytesRead = myssl.Read(readbit, 0, 1)
            If intBytesRead = 1 Then
                arrReadBuffer(intCount) = readbit(0)
                intCount += 1
                If readbit(0) = 10 Then Exit Do 'found end of line
            Else
                Exit Do
            End If
        Loop
        response = ASCII.GetString(arrReadBuffer, 0, intCount)  'get meaningful string from buffer
        tracemsg("SSLREAD:" & response)
        Return response
    End Function
    Public Function GetResponses(ByVal timeout As Integer) As String
        Dim data As New System.Text.StringBuilder()
        If myNetworkStream.CanRead Then
            Dim bytes(1024) As Byte
            Dim numberOfBytesRead As Integer = 0
            ' Incoming message may be received in one or more sections, until its last line.
            Do
                numberOfBytesRead = myNetworkStream.Read(bytes, 0, bytes.Length)

                data.Append(System.Text.Encoding.ASCII.GetString(bytes, 0, numberOfBytesRead))
            Loop While numberOfBytesRead > 0 AndAlso Not ReplyEnded(data.ToString)
            tracemsg("You received the following message : " & data.ToString)
        Else
            tracemsg("Sorry.  You cannot read from this NetworkStream.")
        End If
        Return data.ToString
    End Function
    Public Function GetSSLResponses(ByVal timeout As Integer) As String
        Dim data As New System.Text.StringBuilder()
        If myssl.CanRead Then
            Dim bytes(1024) As Byte
            Dim numberOfBytesRead As Integer = 0
            ' Incoming message may be received in one or more sections, until its last line.
            Do
                numberOfBytesRead = myssl.Read(bytes, 0, bytes.Length)  ' read buffer from master
                data.Append(System.Text.Encoding.ASCII.GetString(bytes, 0, numberOfBytesRead))
            Loop While numberOfBytesRead > 0 AndAlso Not ReplyEnded(data.ToString)
            tracemsg("You received the following message : " & data.ToString)
        Else
            tracemsg("Sorry.  You cannot read from this NetworkStream.")
        End If
        Return data.ToString
    End Function
    ''' <summary>
    ''' True once the reply ends with its last line: a whole line whose code is not followed by "-".
    ''' </summary>
    Private Shared Function ReplyEnded(ByVal reply As String) As Boolean
        Dim lines() As String = reply.Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Return reply.EndsWith(vbLf) AndAlso lines.Length > 0 AndAlso (lines(lines.Length - 1).Length < 4 OrElse lines(lines.Length - 1)(3) <> "-"c)
    End Function
    Public Function ValidateServerCertificate(ByVal sender As Object, _
   ByVal certificate As X509Certificate, _
   ByVal chain As X509Chain, _
   ByVal sslErrors As SslPolicyErrors) _
   As Boolean

        ' A certificate with errors (a name mismatch, a broken chain or a missing certificate) is
        ' accepted only when the program's callback says so; with none, it is rejected.
        If sslErrors = SslPolicyErrors.None Then
            Return True
        End If
        Dim decide As RemoteCertificateValidationCallback = System.Net.ServicePointManager.ServerCertificateValidationCallback
        If decide IsNot Nothing AndAlso decide(sender, certificate, chain, sslErrors) Then
            Return True
        End If
        tracemsg(String.Format("Fatal Certificate error: {0}", sslErrors))
        Return False

    End Function
End Class
