Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

''' <summary>
''' A small line-protocol server on 127.0.0.1 (port 0, read back in Port), one session at a time
''' on a background thread, optionally over TLS with a self-signed certificate made here.
''' </summary>
Public MustInherit Class TestServer
    Implements IDisposable
    ''' <summary>
    ''' Port 0 lets the system pick a free port, which is read back into Port once the listener has
    ''' started.
    ''' </summary>
    Private ReadOnly listener As New TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly tls As Boolean
    ''' <summary>
    ''' This is the stream of the current session; StartTls replaces it with a TLS stream that wraps
    ''' it, and ReadLine and Reply both use whatever it holds.
    ''' </summary>
    Protected Stream As Stream
    Public ReadOnly Port As Integer
    ''' <summary>
    ''' Certificate makes it once per process, and every server and the certificate dialog test
    ''' share it.
    ''' </summary>
    Private Shared cert As X509Certificate2

    Public Shared Function Certificate() As X509Certificate2
        ' Locking on the type keeps two servers that start at once from running openssl twice.
        SyncLock GetType(TestServer)
            If cert Is Nothing Then
                Dim dir As String = Path.Combine(Path.GetTempPath(), "ttcert" & Guid.NewGuid().ToString("N"))
                Directory.CreateDirectory(dir)
                ' openssl must be found on the path; the key is left unencrypted, and the
                ' certificate is valid for two days with subject CN=localhost.
                Openssl(dir, "req -x509 -newkey rsa:2048 -nodes -keyout k.pem -out c.pem -days 2 -subj /CN=localhost")
                ' The pkcs12 file is protected with the password x, which is the password the line
                ' below opens it with.
                Openssl(dir, "pkcs12 -export -out c.pfx -inkey k.pem -in c.pem -passout pass:x -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1")
                cert = New X509Certificate2(Path.Combine(dir, "c.pfx"), "x")
            End If
            Return cert
        End SyncLock
    End Function

    Private Shared Sub Openssl(dir As String, args As String)
        Dim info As New ProcessStartInfo("openssl", args) With {.WorkingDirectory = dir, .UseShellExecute = False, .RedirectStandardError = True}
        Using p As Process = Process.Start(info)
            ' Standard error is read to the end before waiting, so a full redirected pipe cannot
            ' keep openssl from exiting.
            p.StandardError.ReadToEnd()
            p.WaitForExit()
        End Using
    End Sub

    Protected Sub New(tls As Boolean)
        Me.tls = tls
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        ' A background thread does not keep the test process alive after the tests end.
        Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Serve()
        Do
            Dim client As TcpClient
            Try
                ' Dispose stops the listener, which makes this call throw and ends the loop.
                client = listener.AcceptTcpClient()
            Catch ex As Exception
                Exit Do
            End Try
            Try
                ' Any failure in a session is swallowed, the client is closed, and the loop goes
                ' back to accepting; sessions run one after another on this thread, so two
                ' sessions never share Stream.
                Stream = client.GetStream()
                If tls Then StartTls()
                Session()
            Catch ex As Exception
            Finally
                client.Close()
            End Try
        Loop
    End Sub

    Protected MustOverride Sub Session()

    Protected Sub StartTls()
        Dim ssl As New SslStream(Stream)
        ssl.AuthenticateAsServer(Certificate())
        Stream = ssl
    End Sub

    ''' <summary>
    ''' One line without its CRLF, read byte by byte so nothing of a TLS handshake is taken;
    ''' Nothing when the client has gone.
    ''' </summary>
    Protected Function ReadLine() As String
        Dim bytes As New List(Of Byte)
        Do
            Dim b As Integer = Stream.ReadByte()
            If b < 0 Then Return Nothing
            ' 10 is LF, and a CR before it is trimmed after decoding, e.g. the bytes of "EHLO x"
            ' CR LF give "EHLO x"; decoding once at the end keeps multi-byte UTF-8 characters
            ' whole.
            If b = 10 Then Exit Do
            bytes.Add(CByte(b))
        Loop
        Return Encoding.UTF8.GetString(bytes.ToArray()).TrimEnd(ChrW(13))
    End Function

    Protected Sub Reply(text As String)
        ' CRLF is appended to every reply, and the stream is flushed so the client sees the reply
        ' at once.
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(text & vbCrLf)
        Stream.Write(bytes, 0, bytes.Length)
        Stream.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Stop()
    End Sub
End Class

''' <summary>
''' SMTP: 220, EHLO offering STARTTLS and AUTH PLAIN (a line at a time, as a slow server sends it),
''' STARTTLS, AUTH PLAIN (after an EHLO since the last STARTTLS), MAIL, RCPT, DATA, QUIT.
''' Received holds each message's DATA text as sent, its dot line included, and Recipients its
''' recipient.
''' </summary>
Public Class SmtpTestServer
    Inherits TestServer
    Public User As String = "club"
    Public Password As String = "secret"
    Public RefuseRecipients As Boolean
    Public ReadOnly Recipients As New List(Of String)
    Public ReadOnly Received As New List(Of String)

    Public Sub New()
        MyBase.New(False)
    End Sub

    Protected Overrides Sub Session()
        Dim recipient As String = Nothing
        Dim greeted As Boolean
        Reply("220 test ESMTP")
        Do
            Dim line As String = ReadLine()
            If line Is Nothing Then Exit Do
            ' The verb is the text up to the first space, compared in upper case.
            Dim verb As String = line.Split(" "c)(0).ToUpper
            Select Case verb
                Case "EHLO"
                    For Each l As String In {"250-test", "250-STARTTLS", "250 AUTH PLAIN"}
                        Reply(l)
                        Thread.Sleep(200)
                    Next
                    greeted = True
                Case "STARTTLS"
                    Reply("220 go ahead")
                    StartTls()
                    ' STARTTLS clears greeted, so AUTH is refused with 503 until the client sends
                    ' EHLO again over TLS.
                    greeted = False
                Case "AUTH"
                    If Not greeted Then
                        Reply("503 5.5.1 Error: send HELO/EHLO first")
                        Continue Do
                    End If
                    Reply("334 ")
                    ' The next line is the base64 of NUL, user, NUL, password; with the defaults
                    ' it must decode to NUL club NUL secret.
                    Dim given As String = Encoding.ASCII.GetString(Convert.FromBase64String(ReadLine()))
                    Reply(If(given = ChrW(0) & User & ChrW(0) & Password, "235 2.7.0 Authentication successful", "535 5.7.8 Authentication failed"))
                Case "MAIL"
                    Reply("250 2.1.0 Ok")
                Case "RCPT"
                    If RefuseRecipients Then
                        Reply("550 5.1.1 Recipient address rejected")
                    Else
                        recipient = line.Substring(line.IndexOf("<"c) + 1).TrimEnd(">"c)
                        Reply("250 2.1.5 Ok")
                    End If
                Case "DATA"
                    Reply("354 End data with <CR><LF>.<CR><LF>")
                    Dim text As New StringBuilder
                    Do
                        Dim dataLine As String = ReadLine()
                        ' Each line is kept with its CRLF restored, the final "." line included,
                        ' so Received shows dot-stuffing exactly as the client sent it.
                        text.Append(dataLine).Append(vbCrLf)
                        If dataLine = "." Then Exit Do
                    Loop
                    ' Both lists are written under one lock, so each recipient stays paired by
                    ' position with its message.
                    SyncLock Received
                        Recipients.Add(recipient)
                        Received.Add(text.ToString())
                    End SyncLock
                    Reply("250 2.0.0 Ok: queued as 1")
                Case "QUIT"
                    Reply("221 2.0.0 Bye")
                    Exit Do
                Case Else
                    Reply("502 5.5.2 Error: command not recognized")
            End Select
        Loop
    End Sub
End Class

''' <summary>
''' POP3: greeting, USER/PASS, STAT, RETR (dot-stuffed), DELE (applied at QUIT), QUIT; over TLS
''' from the first byte when made with tls.
''' </summary>
Public Class Pop3TestServer
    Inherits TestServer
    Public ReadOnly Messages As New List(Of String)
    Public Password As String = "secret"
    Public Logins As Integer

    Public Sub New(Optional tls As Boolean = False)
        MyBase.New(tls)
    End Sub

    Protected Overrides Sub Session()
        Dim deleted As New List(Of Integer)
        Reply("+OK POP3 ready")
        Do
            Dim line As String = ReadLine()
            If line Is Nothing Then Exit Do
            Dim words As String() = line.Split(" "c)
            Select Case words(0).ToUpper
                Case "USER"
                    Reply("+OK")
                Case "PASS"
                    ' USER accepts any name; only the password is checked, and each success counts
                    ' one login.
                    If words(1) = Password Then
                        Logins += 1
                        Reply("+OK logged in")
                    Else
                        Reply("-ERR [AUTH] Authentication failed.")
                    End If
                Case "STAT"
                    ' The size is the sum of the message lengths in characters.
                    Reply(String.Format("+OK {0} {1}", Messages.Count, Messages.Sum(Function(m) m.Length)))
                Case "RETR"
                    Dim n As Integer = CInt(words(1))
                    If n < 1 OrElse n > Messages.Count Then
                        Reply("-ERR no such message")
                    Else
                        Dim text As New StringBuilder("+OK" & vbCrLf)
                        ' Trailing CR and LF are stripped, the text is split on CRLF, and every
                        ' line that starts with a dot gets another, e.g. "a" CRLF ".b" becomes
                        ' "+OK", "a", "..b", ".", each ended by CRLF.
                        For Each l As String In Messages(n - 1).TrimEnd(ChrW(13), ChrW(10)).Split(New String() {vbCrLf}, StringSplitOptions.None)
                            text.Append(If(l.StartsWith("."), "." & l, l)).Append(vbCrLf)
                        Next
                        Reply(text.Append(".").ToString())
                    End If
                Case "DELE"
                    ' Deletions are only recorded here; the messages stay in place until QUIT.
                    deleted.Add(CInt(words(1)))
                    Reply("+OK marked")
                Case "QUIT"
                    ' Removing in descending order keeps the positions of messages not yet removed
                    ' valid, e.g. deleting 1 and 3 of three messages removes index 2, then index
                    ' 0.
                    deleted.Sort()
                    deleted.Reverse()
                    For Each n As Integer In deleted
                        Messages.RemoveAt(n - 1)
                    Next
                    Reply("+OK bye")
                    Exit Do
                Case Else
                    Reply("-ERR unknown command")
            End Select
        Loop
    End Sub
End Class
