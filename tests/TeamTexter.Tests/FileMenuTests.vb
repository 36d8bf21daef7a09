Imports System.Windows.Forms
Imports TeamTexter
Imports TTexter.DataBase

''' <summary>
''' Tests in the MainWindow collection run one at a time and all receive the same MainWindow through
''' the constructor, so they share one form, its open database and the MSettings values, which is
''' why tests that switch databases go through Restoring.
''' </summary>
<Collection("MainWindow"), Trait("Part", "MainWindow")>
Public Class FileMenuTests
    Private ReadOnly w As MainWindow

    Public Sub New(window As MainWindow)
        w = window
    End Sub

    Private Shared Function NewPath(extension As String) As String
        ' The GUID (32 hex digits in the "N" format) gives each call a new path, so no run finds a
        ' file left by an earlier one.
        Return Path.Combine(Path.GetTempPath(), "ttfile" & Guid.NewGuid().ToString("N") & extension)
    End Function

    Private Function MemberNodes() As String()
        ' Texts of the top-level nodes of the member tree, read inside w.Run as every form access
        ' in these tests is.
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
                                      ' A form with a message text is taken as a message box: its
                                      ' text is kept, in the order shown, and its first button
                                      ' closes it; every other form goes to answer.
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
        ' Forms that are not a FileDlg are left alone.
        If TypeOf f Is FileDlg Then
            Find(Of TextBox)(f, "PathBox").Text = file
            Click(f, "OK_Button")
            ' A job that fails leaves the dialog open after OK, and it must be cancelled or the
            ' menu action would not return.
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
            ' Restored in Finally, so a failed test still reopens the former database for the next
            ' test that shares the window.
            MSettings.g_Options.DatabaseName = before
            w.Run(Sub() Priv(w.Form, "OpenDatabase"))
        End Try
    End Sub

    <Fact>
    Public Sub NewAndOpenSwitchTheDatabase()
        Dim other As String = TestDb.CopyOfEmptyDatabase()
        Dim db As New AccessDBClass
        db.SetDataBaseName(other)
        ' The other database gets one member outside the window, so opening it later must show
        ' exactly "Open, Olga".
        db.AddUser(TestDb.NewMember("Olga", "Open"))
        Restoring(Sub()
                      Dim fresh As String = NewPath(".mdb")
                      ' A new database at a fresh path becomes the current one with both trees
                      ' empty.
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
        ' The backup date is put 30 days back, so finding it at Today shows the backup moved it.
        MSettings.g_Options.BackupDate = Now.AddDays(-30)
        UseMenu(w.Form.BackupToolStripMenuItem, Sub(f) FileJob(f, file))
        Assert.Equal(Today, MSettings.g_Options.BackupDate.Date)
        Dim copy As New AccessDBClass
        Assert.Equal(0, copy.SetDataBaseName(file))
        Assert.Equal(w.Db.GetAllUsers().Length, copy.GetAllUsers().Length)

        ' The target lies under the backup file made above, which is a file and not a folder, so
        ' the copy cannot be written; the first message box must report the failure and the backup
        ' date must still be Today.
        Dim refused As List(Of String) = UseMenu(w.Form.BackupToolStripMenuItem, Sub(f) FileJob(f, Path.Combine(file, "no", "such.bak")))
        Assert.Contains("The backup failed", refused(0))
        Assert.Equal(Today, MSettings.g_Options.BackupDate.Date)
    End Sub

    <Fact>
    Public Sub ExportThenImportGivesTheSameMembersOnce()
        Dim file As String = NewPath(".csv")
        w.Db.AddUser(TestDb.NewMember("Exa", "Export"))
        ' Names are taken in last-first form before the export and compared after the import as
        ' sorted lists.
        Dim names As String() = w.Db.GetAllUsers().Select(Function(u) u.Name.FullName(False)).ToArray()
        UseMenu(w.Form.ExportToolStripMenuItem, Sub(f) FileJob(f, file))
        Restoring(Sub()
                      MSettings.g_Options.DatabaseName = TestDb.CopyOfEmptyDatabase()
                      w.Run(Sub() Priv(w.Form, "OpenDatabase"))
                      Dim report As List(Of String) = UseMenu(w.Form.ImportToolStripMenuItem, Sub(f) FileJob(f, file))
                      ' Import into the empty copy must show exactly one message box, counting
                      ' every member added and none skipped.
                      Assert.StartsWith(names.Length & " members added, 0 skipped", report.Single())
                      Assert.Equal(names.OrderBy(Function(n) n), w.Db.GetAllUsers().Select(Function(u) u.Name.FullName(False)).OrderBy(Function(n) n))
                      Assert.Equal(names.Length, MemberNodes().Length)
                      ' Importing the same file again must add none and skip all of them, so an
                      ' import never doubles members.
                      report = UseMenu(w.Form.ImportToolStripMenuItem, Sub(f) FileJob(f, file))
                      Assert.StartsWith("0 members added, " & names.Length & " skipped", report.Single())

                      Dim bad As String = NewPath(".csv")
                      ' A file whose header is not that of an export is refused with one message.
                      IO.File.WriteAllText(bad, "Name,Phone" & vbCrLf & "x,y" & vbCrLf)
                      report = UseMenu(w.Form.ImportToolStripMenuItem, Sub(f) FileJob(f, bad))
                      Assert.Contains("is not a file of members", report.Single())
                  End Sub)
    End Sub

    ''' <summary>
    ''' Runs a print menu item with the printer dialog accepted; a preview gives its page count.
    ''' </summary>
    Private Function Print(item As ToolStripMenuItem) As Integer
        Dim pages As Integer = 0
        UseMenu(item, Sub(f)
                          ' The print dialog appears as a form of type DialogForm whose owner
                          ' member is the PrintDialog; its accept_button is clicked to print.
                          If f.GetType().FullName.EndsWith("DialogForm") AndAlso TypeOf Priv(f, "owner") Is PrintDialog Then
                              CType(Priv(Priv(f, "owner"), "accept_button"), Button).PerformClick()
                          ElseIf TypeOf f Is PrintPreviewDialog Then
                              Dim preview As PrintPreviewControl = CType(f, PrintPreviewDialog).PrintPreviewControl
                              ' The preview is generated at once so page_infos is filled before
                              ' its pages are counted; closing it lets the menu action return.
                              Priv(preview, "GeneratePreview")
                              pages = CType(Priv(preview, "page_infos"), Drawing.Printing.PreviewPageInfo()).Length
                              f.Close()
                          End If
                      End Sub)
        Return pages
    End Function

    <Fact>
    Public Sub PrintPutsEveryMemberOnOnePage()
        ' The folder where the PDF printer is expected to write; creating it keeps the listing
        ' below from failing when it does not yet exist.
        Dim printed As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Directory.CreateDirectory(printed)
        ' One second back, so a file stamped in the same second as the start still counts as new.
        Dim started As DateTime = DateTime.UtcNow.AddSeconds(-1)
        Restoring(Sub()
                      MSettings.g_Options.DatabaseName = TestDb.CopyOfEmptyDatabase()
                      w.Run(Sub() Priv(w.Form, "OpenDatabase"))
                      For i As Integer = 1 To 3
                          Dim card As USER_INFO = TestDb.NewMember("Member" & i, "Card")
                          card.PhoneNumber = "(555) 123-456" & i
                          w.Db.AddUser(card)
                      Next
                      w.SelectNode("Name")
                      Print(w.Form.PrintToolStripMenuItem)
                      ' Three member cards must fit on one page of the preview.
                      Assert.Equal(1, Print(w.Form.PrintPreviewToolStripMenuItem))
                  End Sub)
        ' The PDF printer writes its file when the job is done; it is read once it is whole.
        Dim text As String = Nothing
        Assert.True(w.WaitFor(Function()
                                  ' Only files written since the start are tried; pdftotext writes
                                  ' the text to its output ("-"), and a nonzero exit, as for a
                                  ' file not yet whole, leaves WaitFor to try again until it gives
                                  ' up.
                                  For Each file As String In Directory.GetFiles(printed).Where(Function(f) IO.File.GetLastWriteTimeUtc(f) >= started)
                                      Dim info As New ProcessStartInfo("pdftotext", """" & file & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True}
                                      Using p As Process = Process.Start(info)
                                          text = p.StandardOutput.ReadToEnd()
                                          p.WaitForExit()
                                          If p.ExitCode = 0 Then Return True
                                      End Using
                                  Next
                                  Return False
                              End Function, 60))
        ' pdftotext ends each page with a form feed. (Its text is not checked: Mono's printer
        ' graphics place text in points while the layout is in hundredths of an inch.)
        Assert.Equal(1, text.Count(Function(c) c = ChrW(12)))
    End Sub
End Class
