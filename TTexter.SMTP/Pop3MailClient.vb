Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text

Namespace Global.Pop3

    ''' <summary>
    ''' One POP3 session: Connect (greeting, USER, PASS; over TLS when useSsl), then STAT, RETR and
    ''' DELE, then Disconnect (QUIT). A refused command throws with the server's reply.
    ''' </summary>
    Public Class Pop3MailClient
        ''' <summary>
        ''' Progress for the status bar: (0, 0, text) a status text; (2, n, text) message n is read.
        ''' </summary>
        Public Event DispMsg(ByVal inx As Integer, ByVal percent As Integer, ByVal text As String)
        ''' <summary>
        ''' When the connection breaks during a command, log in again and repeat the command once.
        ''' </summary>
        Public IsAutoReconnect As Boolean
        ''' <summary>
        ''' Milliseconds to wait for the server's reply.
        ''' </summary>
        Public ReadTimeout As Integer = 60000

        Private pServer As String
        Private pPort As Integer
        Private pUseSsl As Boolean
        Private pUser As String
        Private pPassword As String
        Private client As TcpClient
        Private stream As Stream
        Private reader As StreamReader
        Private loggedIn As Boolean

        Public Sub New(ByVal server As String, ByVal port As Integer, ByVal useSsl As Boolean, ByVal user As String, ByVal password As String)
            pServer = server
            pPort = port
            pUseSsl = useSsl
            pUser = user
            pPassword = password
        End Sub

        Public Sub Connect()
            loggedIn = False
            client = New TcpClient(pServer, pPort)
            client.ReceiveTimeout = ReadTimeout
            client.SendTimeout = ReadTimeout
            stream = client.GetStream()
            If pUseSsl Then
                Dim ssl As New SslStream(stream, False, AddressOf ValidateServerCertificate)
                ssl.AuthenticateAsClient(pServer)
                stream = ssl
            End If
            reader = New StreamReader(stream, Encoding.UTF8)
            CheckReply(ReadLine())
            Command("USER " & pUser)
            Command("PASS " & pPassword)
            loggedIn = True
            RaiseEvent DispMsg(0, 0, "Connected to " & pServer)
        End Sub

        Public Sub GetMailboxStats(ByRef count As Integer, ByRef size As Integer)
            Dim parts() As String = Command("STAT").Split(" "c)
            count = CInt(parts(1))
            size = CInt(parts(2))
        End Sub

        ''' <summary>
        ''' The whole message, dot-unstuffed, without the final dot line. False when the server
        ''' has no such message.
        ''' </summary>
        Public Function GetRawEmail(ByVal number As Integer, ByRef text As String) As Boolean
            RaiseEvent DispMsg(2, number, "Reading Message")
            Dim reply As String = Send("RETR " & number)
            If Not reply.StartsWith("+OK") Then Return False
            Dim mail As New StringBuilder
            Dim line As String = ReadLine()
            While line <> "."
                If line.StartsWith(".") Then line = line.Substring(1)
                mail.Append(line).Append(vbCrLf)
                line = ReadLine()
            End While
            text = mail.ToString()
            Return True
        End Function

        ''' <summary>
        ''' Marks the message for deletion (DELE), so it is not fetched again after QUIT.
        ''' </summary>
        Public Sub MarkReadEmail(ByVal number As Integer)
            Command("DELE " & number)
        End Sub

        Public Sub Disconnect()
            If client Is Nothing Then Exit Sub
            Try
                Send("QUIT")
            Finally
                client.Close()
                client = Nothing
            End Try
        End Sub

        Private Function ReadLine() As String
            Dim line As String = reader.ReadLine()
            If line Is Nothing Then Throw New IOException("The POP3 server closed the connection.")
            Return line
        End Function

        Private Shared Function CheckReply(ByVal reply As String) As String
            If Not reply.StartsWith("+OK") Then Throw New ApplicationException(reply)
            Return reply
        End Function

        Private Function Command(ByVal cmd As String) As String
            Return CheckReply(Send(cmd))
        End Function

        Private Function Send(ByVal cmd As String) As String
            Try
                Return Exchange(cmd)
            Catch ex As IOException When IsAutoReconnect AndAlso loggedIn AndAlso cmd <> "QUIT"
                client.Close()
                Connect()
                Return Exchange(cmd)
            End Try
        End Function

        Private Function Exchange(ByVal cmd As String) As String
            Dim bytes() As Byte = Encoding.ASCII.GetBytes(cmd & vbCrLf)
            stream.Write(bytes, 0, bytes.Length)
            Return ReadLine()
        End Function

        ''' <summary>
        ''' A certificate with errors is accepted only when the program's callback says so.
        ''' </summary>
        Private Function ValidateServerCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, _
                                                   ByVal chain As X509Chain, ByVal sslErrors As SslPolicyErrors) As Boolean
            If sslErrors = SslPolicyErrors.None Then Return True
            Dim decide As RemoteCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
            Return decide IsNot Nothing AndAlso decide(sender, certificate, chain, sslErrors)
        End Function
    End Class

End Namespace
