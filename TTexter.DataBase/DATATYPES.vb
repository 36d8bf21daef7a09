Imports System.IO
Imports System.Net.Mail

Public Enum RETURN_CODE
    OK = 0
    Failed = -1
End Enum

''' <summary>
''' Stored in UsersTbl.Status as an Integer.
''' </summary>
Public Enum USER_STATUS
    UT_NEW_USER = 0
    UT_MODIFY = 1
    MODUSER = 2
End Enum

''' <summary>
''' NEW_MSG is 0: the message list shows status 0 as unread and turns it into SMTP_QUEUE once
''' shown.
''' </summary>
Public Enum EMAIL_STATUS
    NEW_MSG = 0
    SENDMSG = 1
    MSGERROR = 2
    COMMAND_OK = 3
    COMMAND_ERROR = 4
    SENT = 5
    FAIL = 6
    SMTP_QUEUE = 7
    TO_SINGLEORG = 8
    TO_OUTORG = 9
    PROCESSING = 10
    PROCESSED = 11
End Enum

''' <summary>
''' The mail direction is read under three names; the numbers are the same under each.
''' </summary>
Public Enum EMAIL_DIRECTION
    Receive = 0
    SENDING = 1
End Enum
Public Enum MAILMESSAGE_DIR
    SMTP_RECV = 0
    POP3_SENT = 1
End Enum
Public Enum MailDir
    [IN] = 0
    OUT = 1
End Enum

''' <summary>
''' The levels line up with GlobalVars' constants, which pick the status log's colours.
''' </summary>
Public Enum ALERT_LEVEL
    OFF = 0
    INFO = 1
    LOG_INFO = 1
    kNormal = 1
    LOG_DATABASE = 2
    LOG_FATAL = 3
    kSevere = 3
End Enum

''' <summary>
''' Who sent a message or a log line; the same numbers as GlobalVars.Who. A send request
''' addressed to SMTP or SMTPRESPONSE is the dispatcher's to compose (EMAIL_PT_ID.kDispatch).
''' </summary>
Public Enum HDR_ID
    TAG = -4
    NONE = -1
    POP3 = 1
    SMTP = 2
    SMTPRESPONSE = 2
End Enum
Public Enum EMAIL_PT_ID
    kPop3Class = HDR_ID.POP3
    kDispatch = HDR_ID.SMTP
    kSmptClass = 3
End Enum

Public Enum HDR_TYPE
    EMAIL_SEND = 1
    STATUS_EVENT = 2
End Enum
Public Enum DATA_MSG_TYPE
    kMailMessage = HDR_TYPE.EMAIL_SEND
    kError = HDR_TYPE.STATUS_EVENT
End Enum

Public Enum HDR_VAR
    PLAIN_TEXT = 0
    FORWARDSENDALL = 1
    FORWARDSENDGROUP = 2
    FORWARDSENDMEMBER = 3
    FORWARDSENDINFO = 4
    FORWARDEMERGENCYCONTACTINFO = 5
End Enum

''' <summary>
''' 0 is "add" (DlgDBOptions) and 1 is "modify" (ViewMemberPanel's group menu).
''' </summary>
Public Enum MOD_LEVEL
    ADD_DATA = 0
    SCREEN_MODIFY = 1
    SCREEN_DELETE = 2
    SCREEN_VIEW = 3
    MOD_DATA = 4
    EDIT_MEMBER = 5
    o_section = 6
End Enum

Public Enum EMAILTH_STATUS
    Stopped = 0
    Running = 1
    [Error] = 2
End Enum

<Serializable()> _
Public Class USER_NAME_INFO
    Public FirstName As String = ""
    Public MiddleName As String = ""
    Public LastName As String = ""
    Public Sufix As String = ""

    Private Shared Function IsSufix(ByVal word As String) As Boolean
        Select Case word.TrimEnd("."c).ToUpper
            Case "JR", "SR", "II", "III", "IV", "V"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Splits "First Middle Last Sufix" or "Last, First Middle Sufix". One word is the last name;
    ''' a trailing Jr, Sr, II .. V is the sufix. SetName(FullName(b)) gives the same parts back.
    ''' </summary>
    Public Sub SetName(ByVal name As String)
        Dim words() As String
        Dim n As Integer
        FirstName = "" : MiddleName = "" : LastName = "" : Sufix = ""
        If name Is Nothing Then Exit Sub
        Dim comma As Integer = name.IndexOf(","c)
        If comma >= 0 Then
            LastName = name.Substring(0, comma).Trim
            words = name.Substring(comma + 1).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            n = words.Length
            If n > 0 Then FirstName = words(0)
            If n >= 3 OrElse (n = 2 AndAlso IsSufix(words(n - 1))) Then
                Sufix = words(n - 1)
                n -= 1
            End If
            If n > 1 Then MiddleName = String.Join(" ", words, 1, n - 1)
        Else
            words = name.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            n = words.Length
            If n = 0 Then Exit Sub
            If n >= 4 OrElse (n = 3 AndAlso IsSufix(words(n - 1))) Then
                Sufix = words(n - 1)
                n -= 1
            End If
            LastName = words(n - 1)
            If n > 1 Then FirstName = words(0)
            If n > 2 Then MiddleName = String.Join(" ", words, 1, n - 2)
        End If
    End Sub

    ''' <summary>
    ''' True: "First Middle Last Sufix"; False: "Last, First Middle Sufix".
    ''' </summary>
    Public Function FullName(ByVal FirstLast As Boolean) As String
        Dim given As String = Join(FirstName, MiddleName)
        If FirstLast Then
            Return Join(Join(given, LastName), Sufix)
        End If
        given = Join(given, Sufix)
        If given = "" Then Return LastName
        Return LastName & ", " & given
    End Function

    Private Shared Function Join(ByVal a As String, ByVal b As String) As String
        If String.IsNullOrEmpty(a) Then Return If(b, "")
        If String.IsNullOrEmpty(b) Then Return a
        Return a & " " & b
    End Function
End Class

''' <summary>
''' A member (uType "1") or a contact. Text fields start as "" and Groups has a slot for every
''' group number 0..MAX_GROUP, since AddUser and ModUser bind them straight into parameters.
''' </summary>
<Serializable()> _
Public Class USER_INFO
    Public Name As New USER_NAME_INFO
    Public Status As USER_STATUS
    Public uType As String = "1"
    Public InxID As String = ""
    Public NickName As String = ""
    Public PlayerNumber As String = ""
    Public Address1 As String = ""
    Public Address2 As String = ""
    Public City As String = ""
    Public State As String = ""
    Public Zip As String = ""
    Public PhoneNumber As String = ""
    Public CellPhoneNumber As String = ""
    Public CellProvider As String = ""
    Public Description As String = ""
    Public Email_Address As String = ""
    Public RegistrationID As String = ""
    Public Birthday As String = ""
    Public Contact1ID As String = ""
    Public Contact2ID As String = ""
    Public Contact3Name As String = ""
    Public Contact3Phone As String = ""
    Public Field1 As String = ""
    Public Field2 As String = ""
    Public Field3 As String = ""
    Public Field4 As String = ""
    Public Field5 As String = ""
    Public Gender As Integer = -1
    Public PhotoImage As Image
    Public Groups As Byte() = New Byte(MAX_GROUP) {}
    Public Text_Send As Boolean
    Public Email_Send_OLD As Boolean
End Class

<Serializable()> _
Public Class OPTION_INFO
    Public Category As String
    Public Type As String
    Public Parm1 As String
    Public Description As String
End Class

''' <summary>
''' A row of the MailMessage table. New() gives a unique IndexID that sorts as text in time order.
''' </summary>
<Serializable()> _
Public Class MAILMESSAGE_DB
    Private Shared LastID As Long
    Public IndexID As String
    Public Stat As EMAIL_STATUS
    Public Dir As EMAIL_DIRECTION
    Public RetryCnt As Integer
    Public FromAddr As String = ""
    Public ToAddr As String = ""
    Public RawEmail As String

    Public Sub New()
        Dim id As Long
        SyncLock GetType(MAILMESSAGE_DB)
            id = Math.Max(Now.Ticks, LastID + 1)
            LastID = id
        End SyncLock
        IndexID = id.ToString("D19")
    End Sub
End Class

<Serializable()> _
Public Class DATA_MSG
    Public Src_ID As Integer
    Public Dest_ID As Integer
    Public Msg_Type As Integer
    Public Msg_Var As Integer
    Public OrigUser As EMAIL_ADDRESS
    Public OrigUserID As String
    Public Str1 As String
    Public Str2 As String
    Public Str3 As String
    Public Parm1 As Integer
    Public DataObj As Object

    Public Shared Sub Copy(ByVal src As DATA_MSG, ByVal dst As DATA_MSG)
        dst.Src_ID = src.Src_ID
        dst.Dest_ID = src.Dest_ID
        dst.Msg_Type = src.Msg_Type
        dst.Msg_Var = src.Msg_Var
        dst.OrigUser = src.OrigUser
        dst.OrigUserID = src.OrigUserID
        dst.Str1 = src.Str1
        dst.Str2 = src.Str2
        dst.Str3 = src.Str3
        dst.Parm1 = src.Parm1
        dst.DataObj = src.DataObj
    End Sub
End Class

''' <summary>
''' A parsed mail message, or one part of a multipart message (Entities).
''' </summary>
Public Class DalberexMailMessage
    Public From As EMAIL_ADDRESS
    Public ToAddr As New List(Of EMAIL_ADDRESS)
    Public Subject As String
    Public Body As String
    Public MediaMainType As String = "text"
    Public MediaSubType As String = "plain"
    Public Priority As MailPriority = MailPriority.Normal
    Public DeliveryDate As DateTime
    Public Entities As New List(Of DalberexMailMessage)
    Public ContentStream As Stream
    Public Attachments As New List(Of Attachment)

    ''' <summary>
    ''' The first text/plain body, of this message or of a part nested in it, and the subject.
    ''' False when there is no plain text.
    ''' </summary>
    Public Function GetSubjectBody(ByRef body As String, ByRef subject As String) As Boolean
        Dim text As DalberexMailMessage = FindPlain()
        If text Is Nothing Then Return False
        subject = Me.Subject
        body = text.Body
        Return True
    End Function

    Private Function FindPlain() As DalberexMailMessage
        If MediaMainType = "text" AndAlso MediaSubType = "plain" AndAlso Entities.Count = 0 Then Return Me
        For Each part As DalberexMailMessage In Entities
            Dim found As DalberexMailMessage = part.FindPlain()
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function
End Class

Namespace Global.TTexter
    ''' <summary>
    ''' The status log's sender names and colours; the numbers line up with HDR_ID and ALERT_LEVEL.
    ''' </summary>
    Public Class GlobalVars
        Public Enum Who
            Tag = DataBase.HDR_ID.TAG
            System = DataBase.HDR_ID.NONE
            POP3 = DataBase.HDR_ID.POP3
            SMTP = DataBase.HDR_ID.SMTP
        End Enum
        Public Const USER_AND_LOG As Integer = DataBase.ALERT_LEVEL.OFF
        Public Const LOG_ONLY As Integer = DataBase.ALERT_LEVEL.INFO
        Public Const USER_ONLY As Integer = DataBase.ALERT_LEVEL.LOG_DATABASE
        Public Const DEAD_PROC_ERROR As Integer = DataBase.ALERT_LEVEL.LOG_FATAL
    End Class
End Namespace
