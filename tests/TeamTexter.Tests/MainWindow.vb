Imports System.Threading
Imports System.Windows.Forms
Imports TeamTexter
Imports TTexter.FirstInstall

''' <summary>
''' The program's main window for the main-window tests, started once in their own run of the
''' runner (the start's single-instance check allows one start in a process). It runs on a UI
''' thread of its own, starting behind the licence check at start-up state 1, on a fresh settings
''' file and a copy of the empty database, with the mail servers set to test servers.
''' </summary>
Public Class MainWindow
    Implements IDisposable
    Public Form As Form1
    Public ReadOnly Smtp As New SmtpTestServer
    Public ReadOnly Pop As New Pop3TestServer
    Public FirstRunDialogs As Integer
    Private ReadOnly ui As Thread

    Public Sub New()
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        File.Delete(Path.Combine(bin, "xunit.console.Config.XML"))
        File.Copy(Path.Combine(bin, "TeamTexterV.dll"), Path.Combine(bin, "TeamTexter.mdb"), True)
        Dim ready As New ManualResetEvent(False)
        ui = New Thread(
            Sub()
                Form = New Form1
                ' A window manager activates the window, which starts the start-up timer: its first
                ' tick waits until the start below has stepped past the licence check.
                Form.StartupTimer.Interval = 60000
                AddHandler Form.Shown, Sub() ready.Set()
                Application.Run(Form)
            End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        ready.WaitOne()
        Run(Sub()
                AnswerDialogs(
                    Sub()
                        SetPriv(Form, "State", 1)
                        SetPriv(Form, "StartApplication", True)
                        Form.StartupTimer.Interval = 200
                        Form.StartupTimer.Enabled = True
                        PumpUntil(Function() CInt(Priv(Form, "State")) >= 2)
                    End Sub,
                    Sub(f)
                        If TypeOf f Is ConfigOptionsDlg Then
                            FirstRunDialogs += 1
                            Find(Of TextBox)(f, "EmailAccount").Text = "club@example.org"
                            Find(Of TextBox)(f, "EmailName").Text = "Lions"
                            Click(f, "OK_Button")
                        End If
                    End Sub)
                With MSettings.g_Options
                    .SMTPServer = "127.0.0.1" : .SMTPPort = Smtp.Port : .SMTPUser = "club" : .SMTPPass = "secret"
                    .SMTPAcceptInvalidCerticicate = -1
                    .POP3Server = "127.0.0.1" : .POP3Port = Pop.Port : .POP3Username = "club" : .POP3Password = "secret"
                    .MailCheckTimer = 1
                End With
            End Sub)
        WaitFor(Function() CInt(Priv(Form, "State")) = 5)
    End Sub

    ''' <summary>
    ''' Runs action on the window's thread and waits for it.
    ''' </summary>
    Public Sub Run(action As Action)
        Form.Invoke(action)
    End Sub

    Public Function Run(Of T)(value As Func(Of T)) As T
        Return CType(Form.Invoke(value), T)
    End Function

    ''' <summary>
    ''' Waits until done() (asked on the window's thread) or the time is up; True when done.
    ''' </summary>
    Public Function WaitFor(done As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim stopAt As DateTime = Now.AddSeconds(seconds)
        While Not Run(done)
            If Now > stopAt Then Return False
            Thread.Sleep(100)
        End While
        Return True
    End Function

    Public ReadOnly Property Db As TTexter.DataBase.AccessDBClass
        Get
            Return CType(Priv(Form, "DBObj"), TTexter.DataBase.AccessDBClass)
        End Get
    End Property

    ''' <summary>
    ''' Selects the tree node with this text under the root with that text (or the root itself).
    ''' </summary>
    Public Sub SelectNode(root As String, Optional child As String = Nothing)
        Run(Sub()
                Dim node As TreeNode = Form.TreeView1.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = root)
                If child IsNot Nothing Then node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = child)
                Form.TreeView1.SelectedNode = node
            End Sub)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Run(Sub() Form.Close())
        Smtp.Dispose()
        Pop.Dispose()
    End Sub
End Class

<CollectionDefinition("MainWindow")>
Public Class MainWindowCollection
    Implements ICollectionFixture(Of MainWindow)
End Class
