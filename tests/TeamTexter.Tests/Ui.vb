Imports System.Windows.Forms

''' <summary>
''' Driving forms as a user does, under the virtual display.
''' </summary>
Public Module Ui
    Public Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Public Sub Click(parent As Control, name As String)
        Find(Of Button)(parent, name).PerformClick()
    End Sub

    ''' <summary>
    ''' Runs the message loop until done() or the time is up; True when done.
    ''' </summary>
    Public Function PumpUntil(done As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim stopAt As DateTime = Now.AddSeconds(seconds)
        While Not done()
            If Now > stopAt Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>
    ''' Answers every message box that opens while action runs, and returns their texts.
    ''' </summary>
    Public Function MessageBoxesDuring(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    If text IsNot Nothing Then
                        texts.Add(CStr(text.GetValue(f)))
                        f.Close()
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
        End Try
        Return texts
    End Function
End Module
