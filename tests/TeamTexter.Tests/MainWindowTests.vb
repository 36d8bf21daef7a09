Imports System.Windows.Forms
Imports TeamTexter

''' <summary>
''' Runs in the shared MainWindow collection, after the fixture has brought the program through
''' start-up.
''' </summary>
<Collection("MainWindow"), Trait("Part", "MainWindow")>
Public Class MainWindowTests
    Private ReadOnly w As MainWindow

    Public Sub New(window As MainWindow)
        w = window
    End Sub

    <Fact>
    Public Sub StartUpReachesTheMainWindowWithTheDatabaseOpen()
        ' The fixture answered the first-run options dialog exactly once during start-up.
        Assert.Equal(1, w.FirstRunDialogs)
        ' The tree's roots appear in this order.
        Assert.Equal(New String() {"Messages", "Name", "Groups", "Status Log"},
                     w.Run(Function() w.Form.TreeView1.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()))
        Assert.True(w.Db.DB_OK)
        ' Settings are reloaded from the file on disk, so this checks what the first-run dialog
        ' saved, not what is in memory.
        Dim saved As New TTexter.DataBase.MySettings
        saved.load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "xunit.console.Config"))
        Assert.False(saved.FirstTimeInit)
        Assert.Equal("club@example.org", saved.EmailAccount)
    End Sub

    <Fact>
    Public Sub EachRootShowsItsView()
        For Each root As String In New String() {"Messages", "Name", "Groups", "Status Log"}
            w.SelectNode(root)
            ' Each root puts one view into Panel2, checked by its type name.
            Dim shown As String = w.Run(Function() w.Form.Panel2.Controls(0).GetType().Name)
            Select Case root
                Case "Messages" : Assert.Equal("InMessageView", shown)
                Case "Name" : Assert.Equal("ListofMembersView", shown)
                Case "Groups" : Assert.Equal("ListofGroupsView", shown)
                Case Else : Assert.Equal("StatusMessagesView", shown)
            End Select
        Next
    End Sub

    <Fact>
    Public Sub ViewMenuTogglesBarsAndListModes()
        w.Run(Sub()
                  ' Each click toggles a bar, so two rounds hide both and then show both again.
                  w.Form.ToolBarToolStripMenuItem.PerformClick()
                  w.Form.StatusBarToolStripMenuItem.PerformClick()
              End Sub)
        Assert.False(w.Run(Function() w.Form.ToolStrip1.Visible OrElse w.Form.StatusStrip1.Visible))
        w.Run(Sub()
                  w.Form.ToolBarToolStripMenuItem.PerformClick()
                  w.Form.StatusBarToolStripMenuItem.PerformClick()
              End Sub)
        Assert.True(w.Run(Function() w.Form.ToolStrip1.Visible AndAlso w.Form.StatusStrip1.Visible))
        w.SelectNode("Name")
        w.Run(Sub() w.Form.ListToolStripMenuItem.PerformClick())
        ' The list mode applies to the members view selected just before.
        Assert.Equal(View.List, w.Run(Function() w.Form.ViewListOfMembers.ListView1.View))
    End Sub

    <Fact>
    Public Sub TheLicenceIsRefusedAtTheStart()
        ' The splash is built and disposed on the window's thread. The licence is not accepted, so
        ' its button offers activation.
        Dim text As String = w.Run(Function()
                                       Using splash As New SplashIt
                                           splash.Show()
                                           Return splash.OkBtn.Text
                                       End Using
                                   End Function)
        Assert.Equal("Activate", text)
    End Sub
    ''' <summary>
    ''' With "Minimize to the tray icon", a minimized window leaves the screen (its X window is
    ''' unmapped); the tray icon's double-click brings it back in its normal state.
    ''' </summary>
    <Fact>
    Public Sub MinimizedToTheTrayTheWindowLeavesTheScreenUntilTheIconIsDoubleClicked()
        ' The form's handle is its X window id, and xwininfo reports the map state for it.
        Dim window As String = w.Run(Function() w.Form.Handle.ToString())
        Dim mapState = Function()
                           Using xwininfo As Process = Process.Start(New ProcessStartInfo("xwininfo", "-id " & window) With {.UseShellExecute = False, .RedirectStandardOutput = True})
                               ' The line holding "Map State:" is split at the colon, and the
                               ' trimmed value is the state.
                               Return xwininfo.StandardOutput.ReadToEnd().Split(CChar(vbLf)).First(Function(l) l.Contains("Map State:")).Split(":"c)(1).Trim()
                           End Using
                       End Function
        ' Set straight from the test thread. Finally turns it off and shows the window again for
        ' later tests.
        MSettings.g_Options.IconInTaskBar = True
        Try
            w.Run(Sub() w.Form.WindowState = FormWindowState.Minimized)
            Assert.True(w.WaitFor(Function() mapState() = "IsUnMapped", 10))
            ' The tray icon's private double-click handler is called directly with no sender.
            w.Run(Sub() Priv(w.Form, "SysIcon_DoubleClick", Nothing, EventArgs.Empty))
            Assert.True(w.WaitFor(Function() mapState() = "IsViewable", 10))
            Assert.True(w.WaitFor(Function() w.Form.Visible AndAlso w.Form.WindowState = FormWindowState.Normal, 10))
        Finally
            MSettings.g_Options.IconInTaskBar = False
            w.Run(Sub()
                      w.Form.Show()
                      w.Form.WindowState = FormWindowState.Normal
                  End Sub)
        End Try
    End Sub
    ''' <summary>
    ''' The connection test in Options meets the test server's self-signed certificate; its prompt
    ''' is answered "always accept", and OK keeps that choice.
    ''' </summary>
    <Fact>
    Public Sub OptionsFromTheToolsMenuAreSavedWithTheCertificateChoice()
        ' Zero clears any earlier choice, so the connection test has to ask about the certificate
        ' again.
        MSettings.g_Options.SMTPAcceptInvalidCerticicate = 0
        ' BeginInvoke keeps the test thread free to answer the prompt while the window's thread is
        ' busy in the dialogs.
        Dim options As IAsyncResult = w.Form.BeginInvoke(New Action(
            Sub() AnswerDialogs(Sub() w.Form.OptionsToolStripMenuItem.PerformClick(),
                                Sub(f)
                                    If TypeOf f Is TTexter.FirstInstall.PropertiesDlg Then
                                        Find(Of TextBox)(f, "ClubName").Text = "Harbor Lions"
                                        Click(f, "TestButton")
                                        Click(f, "OK_Button")
                                    ElseIf TypeOf f Is TTexter.Test.ConnectionDlg Then
                                        ' The connection dialog's button reads "DONE" when the
                                        ' test ends, which can take up to 60 seconds.
                                        PumpUntil(Function() Find(Of Button)(f, "OK_Button").Text = "DONE", 60)
                                        Click(f, "OK_Button")
                                    End If
                                End Sub)))
        ' The prompt opens on the TLS handshake's thread while the window's thread waits for it.
        Dim prompt As Form = Nothing
        ' OpenForms is copied first because forms open on other threads while it is read.
        Assert.True(Threading.SpinWait.SpinUntil(Function()
                                                     prompt = Application.OpenForms.Cast(Of Form)().ToArray().FirstOrDefault(Function(f) TypeOf f Is TTexter.Test.CertificateDlg AndAlso f.Visible)
                                                     Return prompt IsNot Nothing
                                                 End Function, 60000))
        ' The prompt is answered on its own thread, since the window's thread is still waiting.
        prompt.Invoke(New Action(Sub()
                                     Find(Of CheckBox)(prompt, "AlwaysCheck").Checked = True
                                     Click(prompt, "OK_Button")
                                 End Sub))
        ' Waits until the Options flow, and the answers to its dialogs, have finished.
        w.Form.EndInvoke(options)
        Dim saved As New TTexter.DataBase.MySettings
        saved.load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "xunit.console.Config"))
        Assert.Equal("Harbor Lions", saved.ClubName)
        ' -1 is the "always accept" choice, and it is saved together with the club name.
        Assert.Equal(-1, saved.SMTPAcceptInvalidCerticicate)
    End Sub
End Class
