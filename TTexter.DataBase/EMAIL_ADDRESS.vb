''' <summary>
''' Serializable MailAddress subclass whose isPhone is true only when the user part, the text before
''' the @, is numeric and exactly ten characters long, such as 5551234567.
''' </summary>
<System.Serializable()> _
Public Class EMAIL_ADDRESS
    Inherits System.Net.Mail.MailAddress
    Public ReadOnly Property isPhone() As Boolean
        Get
            If User Is Nothing Then
                Return False
            End If
            If IsNumeric(User) And User.Length = 10 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public Sub New(ByRef Email_Addr As String, ByRef DspName As String)
        MyBase.New(Email_Addr, DspName)
    End Sub
    Public Sub New(ByRef inname As String)
        MyBase.New(inname)
    End Sub
End Class
