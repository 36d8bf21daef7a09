' Holds shared limits, a string-splitting helper and several serializable data holders that have
' only public fields and no behavior. StrTok splits a delimited string and returns an array of
' only its non-empty pieces, or Nothing when there are none. SYSTEM_OPTIONS is the field set that
' MySettings inherits, fills with defaults in its constructor, and writes to and reads from an XML
' file.
Imports System
Imports System.Collections.Generic
Imports System.Drawing

Public Module DEFINES

    Public Const MAX_GROUP As Integer = 50
    Public Const MAX_USERS As Integer = 100

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Convert a delimited string list into a String Array
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Function StrTok(ByRef instr As String, ByVal SplitStr As String) As String()
        ' Stays Nothing until the first non-empty token is found, so callers get Nothing rather
        ' than an empty array when instr has no text between separators.
        Dim list() As String = Nothing
        Dim i As Integer = 0

        ' CChar keeps only the first character of SplitStr as the separator, so passing ",;"
        ' splits on commas alone. For example, "a,,b" splits into "a", "" and "b"; the empty
        ' middle piece is skipped, and the result is {"a","b"}.
        For Each k As String In instr.Split(CChar(SplitStr))
            i = 0
            If k <> "" Then
                ' The first kept token creates a one-element array, and each later one grows it by
                ' one slot with ReDim Preserve. The old length i is the new last index, so tokens
                ' keep their original order.
                If list Is Nothing Then
                    ReDim Preserve list(0)
                Else
                    i = list.Length
                    ReDim Preserve list(i)
                End If
                list(i) = k
            End If
        Next
        Return list
    End Function
End Module

<Serializable()> _
Public Class EM_SERVER_INFO
    Public Name As String
    Public POP3Addr As String
    Public POP3Port As Integer
    Public POP3Secure As Boolean
    Public SMTPAddr As String
    Public SMTPPort As Integer
    Public SMTPSecure As Boolean
    Public Authenticate As Boolean
    Public Type As Integer
End Class

''' <summary>
''' Serializable only in binary form if the runtime type held in Obj is itself serializable; the
''' same holds for TREE_GROUP.
''' </summary>
<Serializable()> _
Public Class TREE_USER
    Public Name As String
    Public Obj As Object
End Class

<Serializable()> _
Public Class TREE_GROUP
    Public Name As String
    Public Obj As Object
End Class

''' <summary>
''' The fields that MySettings persists. Several XML attribute names differ from these field names,
''' so any added or renamed field must be handled in both save and load.
''' </summary>
<Serializable()> _
Public Class SYSTEM_OPTIONS
    Public FirstTimeInit As Boolean
    Public UseZenraNixWebService As Integer
    Public EmailAccount As String
    Public EmailName As String
    Public Authenticate As Boolean
    Public POP3Server As String
    Public POP3Port As Integer
    Public POP3Secure As Boolean
    Public POP3Username As String
    Public POP3Password As String

    Public SMTPServer As String
    Public SMTPPort As Integer
    Public SMTPSecure As Boolean
    Public SMTPUser As String
    Public SMTPPass As String
    Public SMTPTimeout As Integer
    Public SMTPAcceptInvalidCerticicate As Integer

    Public RemoveMailMsg As Integer

    Public DatabaseName As String
    Public DatabaseUsername As String
    Public DatabasePassword As String
    Public DatabaseLog As Boolean
    Public DatabaseInCleanupDays As Integer
    Public DatabaseOutCleanupDays As Integer
    Public MemberName As String
    Public GroupName As String

    Public RunAtStartup As Boolean
    Public IconInTaskBar As Boolean
    Public MimAtStartup As Boolean
    Public Sound As Boolean
    Public DisplayFirstLast As Boolean
    Public DispStatusStrip As Boolean
    Public DispToolStrip As Boolean
    Public MailCheckTimer As Integer
    Public DatabaseDir As String
    Public ImageDir As String

    Public TeamName As String
    Public ClubName As String
    Public ClubAddress1 As String
    Public ClubAddress2 As String
    Public ClubCity As String
    Public ClubState As String
    Public ClubZip As String
    Public ClubPhone As String
    Public ClubDivision As String
    Public ClubWeb As String
    Public ClubLogoFile As String


    Public BackupReminder As Boolean
    Public BackupDays As String
    Public BackupDate As DateTime

End Class

<Serializable()> _
Public Class GROUP_INFO
    Public Index As Integer
    Public Name As String
    Public Description As String
    Public PhotoImage As Image
End Class
