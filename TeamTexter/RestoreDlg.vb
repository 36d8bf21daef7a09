''' <summary>
''' Declares the RestoreDlg class; this declaration adds no members or behavior.
''' </summary>
Public Class RestoreDlg

End Class
