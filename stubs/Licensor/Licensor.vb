' Stand-in for the licensing library, which is not to be had. It always refuses: no key is valid.
Public Class Licensor
    Public ServiceMode As Boolean
    Public ErrorMsg As String = ""

    ''' <summary>
    ''' The days a key has left; -1 when there is no key, which is always the case here.
    ''' </summary>
    Public Function ValidateKey(ByVal product As String) As Integer
        ErrorMsg = "No licence key for " & product & " is installed."
        Return -1
    End Function
End Class
