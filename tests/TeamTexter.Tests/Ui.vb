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
    ''' Runs action; every other window that opens meanwhile is handed once to answer.
    ''' </summary>
    Public Sub AnswerDialogs(action As Action, answer As Action(Of Form))
        Dim seen As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If Not seen.Contains(f) AndAlso f.Visible Then
                        seen.Add(f)
                        ' Answered after the tick, so the timer goes on answering what this opens.
                        f.BeginInvoke(New Action(Sub() answer(f)))
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' The text of a message box, or Nothing for another window.
    ''' </summary>
    Public Function MessageText(f As Form) As String
        Dim text As Reflection.FieldInfo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        If text Is Nothing Then Return Nothing
        Return CStr(text.GetValue(f))
    End Function

    ''' <summary>
    ''' Answers every message box that opens while action runs with its first button (OK or Yes),
    ''' and returns their texts.
    ''' </summary>
    Public Function MessageBoxesDuring(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        AnswerDialogs(action,
            Sub(f)
                If MessageText(f) IsNot Nothing Then
                    texts.Add(MessageText(f))
                    f.Controls.OfType(Of Button)().First().PerformClick()
                End If
            End Sub)
        Return texts
    End Function

    ''' <summary>
    ''' A private member of obj: a field's or property's value, or the result of calling a method
    ''' with args.
    ''' </summary>
    Public Function Priv(obj As Object, name As String, ParamArray args() As Object) As Object
        Const flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.DeclaredOnly
        Dim t As Type = obj.GetType()
        While t IsNot Nothing
            Dim field As Reflection.FieldInfo = t.GetField(name, flags)
            If field IsNot Nothing Then Return field.GetValue(obj)
            Dim prop As Reflection.PropertyInfo = t.GetProperty(name, flags)
            If prop IsNot Nothing Then Return prop.GetValue(obj, Nothing)
            Dim method As Reflection.MethodInfo = t.GetMethod(name, flags)
            If method IsNot Nothing Then Return method.Invoke(obj, args)
            t = t.BaseType
        End While
        Throw New MissingMemberException(obj.GetType().Name, name)
    End Function

    ''' <summary>
    ''' Answers a file dialog with path, as if typed and accepted; False for another window.
    ''' </summary>
    Public Function AnswerFileDialog(f As Form, path As String) As Boolean
        If Not f.GetType().FullName.EndsWith("DialogForm") Then Return False
        Dim owner As Object = Priv(f, "owner")
        If Not TypeOf owner Is FileDialog Then Return False
        CType(Priv(owner, "fileNameComboBox"), ComboBox).Text = path
        Priv(owner, "OnClickOpenSaveButton", Nothing, EventArgs.Empty)
        Return True
    End Function

    Public Sub SetPriv(obj As Object, name As String, value As Object)
        obj.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(obj, value)
    End Sub
End Module
