Imports System.Windows.Forms
Imports TeamTexter
Imports TTexter.DataBase

<Collection("MainWindow"), Trait("Part", "MainWindow")>
Public Class FileMenuTests
    Private ReadOnly w As MainWindow

    Public Sub New(window As MainWindow)
        w = window
    End Sub

    Private Shared Function NewPath(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "ttfile" & Guid.NewGuid().ToString("N") & extension)
    End Function

    Private Function MemberNodes() As String()
        Return w.Run(Function() MSettings.hTreeUser.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
    End Function

    ''' <summary>
    ''' Runs a File menu item; its dialog is answered by answer, message boxes with OK. Returns the
    ''' message boxes' texts.
    ''' </summary>
    Private Function UseMenu(item As ToolStripMenuItem, answer As Action(Of Form)) As List(Of String)
        Dim texts As New List(Of String)
        w.Run(Sub() AnswerDialogs(Sub() item.PerformClick(),
                                  Sub(f)
                                      If MessageText(f) IsNot Nothing Then
                                          texts.Add(MessageText(f))
                                          f.Controls.OfType(Of Button)().First().PerformClick()
                                      Else
                                          answer(f)
                                      End If
                                  End Sub))
        Return texts
    End Function

    ''' <summary>
    ''' Runs a file dialog's job on file; a dialog that stays open (the job failed) is cancelled.
    ''' </summary>
    Private Shared Sub FileJob(f As Form, file As String)
        If TypeOf f Is FileDlg Then
            Find(Of TextBox)(f, "PathBox").Text = file
            Click(f, "OK_Button")
            If f.Visible Then Click(f, "Cancel_Button")
        End If
    End Sub

    ''' <summary>
    ''' Runs test on the open database, then opens the database that was open before.
    ''' </summary>
    Private Sub Restoring(test As Action)
        Dim before As String = MSettings.g_Options.DatabaseName
        Try
            test()
        Finally
            MSettings.g_Options.DatabaseName = before
            w.Run(Sub() Priv(w.Form, "OpenDatabase"))
        End Try
    End Sub

    <Fact>
    Public Sub NewAndOpenSwitchTheDatabase()
        Dim other As String = TestDb.CopyOfEmptyDatabase()
        Dim db As New AccessDBClass
        db.SetDataBaseName(other)
        db.AddUser(TestDb.NewMember("Olga", "Open"))
        Restoring(Sub()
                      Dim fresh As String = NewPath(".mdb")
                      UseMenu(w.Form.NewDatabaseToolStripMenuItem, Sub(f) AnswerFileDialog(f, fresh))
                      Assert.Equal(fresh, MSettings.g_Options.DatabaseName)
                      Assert.Empty(MemberNodes())
                      Assert.Equal(0, w.Run(Function() MSettings.hTreeGroup.Nodes.Count))

                      UseMenu(w.Form.OpenToolStripMenuItem, Sub(f) AnswerFileDialog(f, other))
                      Assert.Equal(New String() {"Open, Olga"}, MemberNodes())
                  End Sub)
    End Sub

    <Fact>
    Public Sub BackupCopiesTheDatabaseAndMovesTheBackupDate()
        Dim file As String = NewPath(".bak")
        w.Db.AddUser(TestDb.NewMember("Bea", "Backup"))
        MSettings.g_Options.BackupDate = Now.AddDays(-30)
        UseMenu(w.Form.BackupToolStripMenuItem, Sub(f) FileJob(f, file))
        Assert.Equal(Today, MSettings.g_Options.BackupDate.Date)
        Dim copy As New AccessDBClass
        Assert.Equal(0, copy.SetDataBaseName(file))
        Assert.Equal(w.Db.GetAllUsers().Length, copy.GetAllUsers().Length)

        Dim refused As List(Of String) = UseMenu(w.Form.BackupToolStripMenuItem, Sub(f) FileJob(f, Path.Combine(file, "no", "such.bak")))
        Assert.Contains("The backup failed", refused(0))
        Assert.Equal(Today, MSettings.g_Options.BackupDate.Date)
    End Sub

    <Fact>
    Public Sub ExportThenImportGivesTheSameMembersOnce()
        Dim file As String = NewPath(".csv")
        w.Db.AddUser(TestDb.NewMember("Exa", "Export"))
        Dim names As String() = w.Db.GetAllUsers().Select(Function(u) u.Name.FullName(False)).ToArray()
        UseMenu(w.Form.ExportToolStripMenuItem, Sub(f) FileJob(f, file))
        Restoring(Sub()
                      MSettings.g_Options.DatabaseName = TestDb.CopyOfEmptyDatabase()
                      w.Run(Sub() Priv(w.Form, "OpenDatabase"))
                      Dim report As List(Of String) = UseMenu(w.Form.ImportToolStripMenuItem, Sub(f) FileJob(f, file))
                      Assert.StartsWith(names.Length & " members added, 0 skipped", report.Single())
                      Assert.Equal(names.OrderBy(Function(n) n), w.Db.GetAllUsers().Select(Function(u) u.Name.FullName(False)).OrderBy(Function(n) n))
                      Assert.Equal(names.Length, MemberNodes().Length)
                      report = UseMenu(w.Form.ImportToolStripMenuItem, Sub(f) FileJob(f, file))
                      Assert.StartsWith("0 members added, " & names.Length & " skipped", report.Single())

                      Dim bad As String = NewPath(".csv")
                      IO.File.WriteAllText(bad, "Name,Phone" & vbCrLf & "x,y" & vbCrLf)
                      report = UseMenu(w.Form.ImportToolStripMenuItem, Sub(f) FileJob(f, bad))
                      Assert.Contains("is not a file of members", report.Single())
                  End Sub)
    End Sub
End Class
