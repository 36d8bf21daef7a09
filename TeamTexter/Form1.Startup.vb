' Runs the form's startup as a timer-driven sequence of stages: licence check and splash,
' single-instance lock and first-run setup, tree and view setup, database open, and dispatch
' start. After those stages it keeps ticking once a minute to give backup reminders. It also
' copies and pastes members or groups through the tree, and passes calls from the dispatch thread
' onto the UI thread with Invoke. Member lists are printed by PrintMembers, which seeds the pd_
' fields that pd_PrintPage and PrintBanner then read page by page.
Imports System.Threading
Imports System.Data.OleDb
Imports TTexter
Imports TTexter.DataBase
Imports TTexter.Test


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ticks return at once while this is False, and they do so before the timer is disabled, so
    ''' the timer keeps firing and startup resumes on the first tick after it becomes True.
    ''' </summary>
    Private StartApplication As Boolean
    ''' <summary>
    ''' Kept in a field so the named mutex created in stage 1 stays referenced for as long as the
    ''' form lives.
    ''' </summary>
    Private mutxlock As Mutex
    Private hTreeIn As TreeNode
    Private hTreeLog As TreeNode
    Private SplashDlg As SplashIt

    Private Sub ChangeMemberView(ByRef name As String)
        Dim hNode As TreeNode()
        Dim userinfoView As ViewMemberPanel


        hNode = MSettings.hTreeUser.Nodes.Find(name, True)

        userinfoView = CType(Panel2.Controls(0), ViewMemberPanel)


    End Sub

    Private Sub ViewMemberModView(ByRef Cmd As Integer, ByRef gp As DataBase.GROUP_INFO)
        Select Case Cmd
            Case DataBase.MOD_LEVEL.SCREEN_VIEW             'not used

            Case DataBase.MOD_LEVEL.SCREEN_MODIFY
                ModGroupProfile(gp)
            Case DataBase.MOD_LEVEL.SCREEN_DELETE
                DelGroupProfile(gp)
        End Select
    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        ModifyItemFromMenu()
    End Sub


    Private Sub OpenToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem1.Click
        ' The tray menu's Open restores the window as the icon's double-click does.
        SysIcon_DoubleClick(sender, e)
    End Sub

    Private Sub ExitToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem1.Click
        Me.Close()
    End Sub

    Private Sub SysIcon_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SysIcon.DoubleClick
        If (MSettings.g_Options.IconInTaskBar) Then
            Me.Show()
            WindowState = FormWindowState.Normal
            SysIcon.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Index of the next startup stage, from 0 to 5. Each stage increments it and re-enables the
    ''' timer, and stage 5 never increments it, so stage 5 repeats on every later tick.
    ''' </summary>
    Private State As Integer
    ''' <summary>
    ''' Ticks left before the overdue-backup warning is repeated. At the one-minute interval, a
    ''' warning, then 60 decrements, then the next warning puts the warnings 61 minutes apart.
    ''' </summary>
    Private BackupTimeCnt As Integer
    Private Sub StartupTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartupTimer.Tick
        Dim licstat As Integer
        Dim First As Boolean
        Dim TC As TTexter.FirstInstall.ConfigOptionsDlg
        Dim rettime As Integer

        If (StartApplication = False) Then
            Exit Sub
        End If

        ' Disabled while a stage runs so that modal dialogs and slow work cannot be re-entered by
        ' further ticks; every stage turns the timer back on when it finishes.
        StartupTimer.Enabled = False
        Select Case State
            Case 0
                MSettings.Licence.ServiceMode = True
                licstat = MSettings.Licence.ValidateKey("TTP")
                SplashDlg = New SplashIt()
                SplashDlg.ShowSplash = True
                ' An Abort result from the splash dialog ends the whole process with End rather
                ' than closing the form.
                If (SplashDlg.ShowDialog() = Windows.Forms.DialogResult.Abort) Then
                    End
                End If
                ' Only status codes from 1 to 498 write the licence message to the status label; 0
                ' and anything from 499 up write nothing.
                If (licstat > 0 And licstat < 499) Then
                    If (licstat < 3) Then
                        writeStatusOutput(0, 0, MSettings.Licence.ErrorMsg)
                    ElseIf (licstat < 7) Then
                        writeStatusOutput(0, 0, MSettings.Licence.ErrorMsg)
                    Else
                        writeStatusOutput(0, 0, MSettings.Licence.ErrorMsg)
                    End If
                End If
                State += 1
                StartupTimer.Enabled = True

            Case 1
                First = False
                ' The mutex is requested as initially owned, and First reports whether this call
                ' created it. If another running instance already holds the name, First stays
                ' False and this process ends.
                mutxlock = New Mutex(True, "SPORTSLogMtx", First)
                If (First = False) Then
                    MsgBox("TeamTexter already running.", MsgBoxStyle.Exclamation, "Multi-Run ERROR")
                    End
                End If
                ' On first run the config dialog must return OK for the flag to be cleared and
                ' saved. Any other result closes the form, but the stage still advances.
                If (MSettings.g_Options.FirstTimeInit) Then

                    writeStatusOutput(0, 0, "First Time Initialization")
                    TC = New TTexter.FirstInstall.ConfigOptionsDlg(MSettings.g_Options)

                    If (TC.ShowDialog() = Windows.Forms.DialogResult.OK) Then

                        MSettings.g_Options.FirstTimeInit = False
                        MSettings.g_Options.save(MSettings.g_ConfigFileName)

                    Else
                        Close()
                    End If

                End If
                State += 1

                StartupTimer.Enabled = True
            Case 2
                ' Skipped when the first-run flag is still set, which happens when the config
                ' dialog was not accepted.
                If (Not (MSettings.g_Options.FirstTimeInit)) Then

                    writeStatusOutput(0, 0, "Initializing Forms Setup")

                    StatusStrip1.Visible = (MSettings.g_Options.DispStatusStrip)
                    ToolStrip1.Visible = (MSettings.g_Options.DispToolStrip)

                    If (StatusStrip1.Visible) Then StatusBarToolStripMenuItem.Checked = True
                    If (ToolStrip1.Visible) Then ToolBarToolStripMenuItem.Checked = True

                    DBObj = New AccessDBClass()

                    If (DBObj IsNot Nothing) Then

                        ' Four root nodes are added in order: Messages, members, groups, then
                        ' Status Log, with image indices 0, 2, 3 and 1. The member and group roots
                        ' take their text from the option names that CopyItemFromTree later
                        ' compares against.
                        hTreeIn = TreeView1.Nodes.Add("Messages")
                        hTreeIn.ImageIndex = 0
                        hTreeIn.SelectedImageIndex = 0
                        MSettings.hTreeUser = TreeView1.Nodes.Add(MSettings.g_Options.MemberName)
                        MSettings.hTreeUser.ImageIndex = 2
                        MSettings.hTreeUser.SelectedImageIndex = 2
                        MSettings.hTreeGroup = TreeView1.Nodes.Add(MSettings.g_Options.GroupName)
                        MSettings.hTreeGroup.ImageIndex = 3
                        MSettings.hTreeGroup.SelectedImageIndex = 3

                        hTreeLog = TreeView1.Nodes.Add("Status Log")
                        hTreeLog.ImageIndex = 1
                        hTreeLog.SelectedImageIndex = 1
                        ' The log view is created here; WriteListBoxOutput writes to it, so log
                        ' output needs this stage to have run.
                        View_LogMessages = New StatusMessagesView()
                        View_LogMessages.Dock = DockStyle.Fill
                        TreeView1.ExpandAll()
                        TreeView1.SelectedNode = hTreeLog

                    End If
                End If
                State += 1
                StartupTimer.Enabled = True
            Case 3

                ' OpenDatabase runs on the UI thread, so the wait cursor is shown for its
                ' duration.
                Cursor = Cursors.WaitCursor
                writeStatusOutput(0, 0, "Opening up Database")
                OpenDatabase()
                State += 1
                StartupTimer.Enabled = True
                Cursor = Cursors.Default

            Case 4
                writeStatusOutput(0, 0, "Starting Dispatch")

                ' Must come after stage 3, because the dispatch thread is handed the DBObj that
                ' stage 3 opened.
                DispatchTh = New DispatchThread(DBObj, Me)       'Start Dispatching Thread
                DispatchTh.m_pForm = Me

                State += 1
                ' From stage 5 on, ticks arrive every 60000 ms, which is once a minute.
                StartupTimer.Interval = 60000
                StartupTimer.Enabled = True
            Case 5
                If (MSettings.g_Options.BackupReminder) Then
                    Dim curDate As Date

                    curDate = Now()
                    ' Whole days since the last recorded backup. For example, a backup ten days
                    ' ago with BackupDays set to 7 gives 10 > 7, so the backup counts as overdue.
                    rettime = CInt(DateDiff(DateInterval.Day, MSettings.g_Options.BackupDate, curDate))
                    If (rettime > CDbl(MSettings.g_Options.BackupDays)) Then
                        If (BackupTimeCnt = 0) Then
                            writeStatusOutput(0, 0, "Database needs to be backed up")
                            BackupTimeCnt = 60
                        Else
                            BackupTimeCnt -= 1
                        End If
                    Else
                        ' Resetting to 0 whenever the backup is not overdue makes the next overdue
                        ' tick warn at once.
                        BackupTimeCnt = 0
                    End If
                End If
                StartupTimer.Enabled = True

        End Select
    End Sub

    Private Sub BackupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackupToolStripMenuItem.Click
        Dim backups As BackupDlg

        backups = New BackupDlg(MSettings.g_Options)
        backups.ShowDialog()

    End Sub

    Private Sub RestoreToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreToolStripMenuItem.Click
        Dim restore As RestoreDlg

        restore = New RestoreDlg()
        restore.ShowDialog()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub CopyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        CopyItemFromTree()

    End Sub

    Private Sub PasteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        PasteItemToTree()

    End Sub

    ''' <summary>
    ''' Copy state: set by CopyItemFromTree and consumed and cleared by PasteItemToTree. m_PasteType
    ''' holds the root node text (member or group option name) and m_PasteName the copied node's
    ''' text, which is used to look the record up in the database.
    ''' </summary>
    Private m_PasteReady As Boolean
    Private m_PasteType As String
    Private m_PasteName As String

    ''' <summary>
    ''' One menu item toggles between the two actions: a click with nothing pending copies, and the
    ''' next click pastes and hides the item.
    ''' </summary>
    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        If (m_PasteReady) Then
            PasteItemToTree()
            CopyToolStripMenuItem.Visible = False
        Else
            CopyItemFromTree()
        End If
    End Sub

    ''' <summary>
    ''' Only direct children of the member or group roots can be copied. Any other selection leaves
    ''' paste not ready, so the next menu click tries to copy again.
    ''' </summary>
    Private Sub CopyItemFromTree()
        Dim treeopt As String
        m_PasteReady = False
        ' Root nodes have no parent, so selecting a root copies nothing.
        If (TreeView1.SelectedNode.Parent Is Nothing) Then Exit Sub
        treeopt = TreeView1.SelectedNode.Parent.Text

        ' VB tests these cases in order, so if both option names held the same text the member
        ' case would win.
        Select Case treeopt
            Case (MSettings.g_Options.MemberName)
                m_PasteType = MSettings.g_Options.MemberName
                m_PasteReady = True
                m_PasteName = TreeView1.SelectedNode.Text
            Case (MSettings.g_Options.GroupName)
                m_PasteType = MSettings.g_Options.GroupName
                m_PasteReady = True
                m_PasteName = TreeView1.SelectedNode.Text
        End Select


    End Sub
    ''' <summary>
    ''' Looks up the copied record by name and uses it to seed a property dialog in SCREEN_VIEW
    ''' mode. Only when that dialog returns OK is the result added both to the tree and to the
    ''' matching list view.
    ''' </summary>
    Private Sub PasteItemToTree()
        If (m_PasteReady) Then
            Dim source As DataBase.USER_INFO
            Dim memberDlg As UserPropDlg
            Dim member As DataBase.USER_INFO
            Dim contactDlg As ContactPropertyDlg
            Dim contact As DataBase.USER_INFO
            Dim sourceGroup, newGroup As DataBase.GROUP_INFO
            Dim groupDlg As GroupAddUsers
            Dim groupNode As TreeNode

            Select Case m_PasteType
                Case (MSettings.g_Options.MemberName)
                    writeStatusOutput(0, 0, "Paste Member")

                    source = DBObj.GetUser(m_PasteName)
                    If (source IsNot Nothing) Then
                        ' The first name is blanked on the fetched record before it seeds the
                        ' dialog, so the copy starts without it.
                        source.Name.FirstName = ""
                        ' A uType of "1" opens the member dialog; any other value opens the
                        ' contact dialog.
                        If (source.uType = "1") Then
                            memberDlg = New UserPropDlg(DBObj, source, DataBase.MOD_LEVEL.SCREEN_VIEW)

                            memberDlg.TextBox1.BackColor = Color.LightPink
                            If (memberDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then

                                member = memberDlg.GetUser()
                                MSettings.hTreeUser.Nodes.Add(MakeUserTreeNode(member))
                                ViewListOfMembers.AddUserToList(member)
                                ' Redisplays the group currently shown so that the view picks up
                                ' the newly added member.
                                ViewGroup.Display(ViewGroup.GName.Text)
                            End If
                        Else
                            contactDlg = New ContactPropertyDlg(DBObj, source, DataBase.MOD_LEVEL.SCREEN_VIEW)
                            If (contactDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                                contact = contactDlg.GetUser()
                                MSettings.hTreeUser.Nodes.Add(MakeUserTreeNode(contact))
                                ViewListOfMembers.AddUserToList(contact)
                                ViewGroup.Display(ViewGroup.GName.Text)
                            End If
                        End If
                    End If
                Case (MSettings.g_Options.GroupName)
                    writeStatusOutput(0, 0, "Paste Group")

                    sourceGroup = DBObj.GetGroup(m_PasteName)
                    If (sourceGroup IsNot Nothing) Then
                        groupDlg = New GroupAddUsers(DBObj, sourceGroup, DataBase.MOD_LEVEL.SCREEN_VIEW)

                        groupDlg.TextBox1.BackColor = Color.LightPink

                        If (groupDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                            newGroup = groupDlg.GetGroup()

                            ' Group nodes are built here with image index 5, and the node's Tag
                            ' holds the group record.
                            groupNode = New TreeNode(newGroup.Name)
                            groupNode.Tag = newGroup

                            groupNode.ImageIndex = 5
                            groupNode.SelectedImageIndex = 5
                            MSettings.hTreeGroup.Nodes.Add(groupNode)
                            ViewListOfGroups.AddGroupToList(newGroup)
                        End If
                    End If

            End Select
            ' Cleared after every paste attempt, even a cancelled one, so the following click
            ' copies again.
            m_PasteReady = False
        End If
    End Sub
    Private Sub ThreadMsg() Handles DispatchTh.MsgEvent
        Dim msg As DATA_MSG
        If (DispatchTh Is Nothing) Then Exit Sub
        If (DispatchTh.OutMsgQue Is Nothing) Then Exit Sub
        ' Drains every queued message on each event, so one event can handle several messages.
        While (DispatchTh.OutMsgQue.Count > 0)
            msg = CType(DispatchTh.OutMsgQue.Dequeue(), DATA_MSG)

            Select Case (msg.Msg_Type)
                Case HDR_TYPE.STATUS_EVENT
                    Dim msgVar As HDR_VAR
                    msgVar = msg.Msg_Var
            End Select
        End While
    End Sub
    Private Sub WriteListBoxOutput(ByVal errorlevel As DataBase.ALERT_LEVEL, ByVal who As DataBase.HDR_ID, ByVal output As String)

        View_LogMessages.DispMsg(errorlevel, who, output)
    End Sub
    ''' <summary>
    ''' Invoke runs the write on the form's UI thread and waits for it to finish, which lets the
    ''' dispatch thread call this safely across threads.
    ''' </summary>
    Public Sub WriteToListBox(ByVal errorlevel As DataBase.ALERT_LEVEL, ByVal who As DataBase.HDR_ID, ByVal output As String)
        Dim myDelegate As New WriteToListBoxDelegate(AddressOf WriteListBoxOutput)
        Me.Invoke(myDelegate, errorlevel, who, output)
    End Sub

    ''' <summary>
    ''' With Parm1 0, only the label text is set. With 1, the label changes only for non-empty text,
    ''' and Parm2 sets the progress bar value or hides the bar when it is 0; for example, (1, 40,
    ''' "") keeps the label and shows the bar at 40. Other Parm1 values do nothing. A non-zero Parm2
    ''' must lie within the bar's Minimum to Maximum range, or setting Value throws.
    ''' </summary>
    Private Sub writeStatusOutput(ByVal Parm1 As Integer, ByVal Parm2 As Integer, ByVal output As String)
        Select Case (Parm1)
            Case 0
                ToolStripStatusLabel1.Text = output
            Case 1
                If (output <> "") Then ToolStripStatusLabel1.Text = output

                If (Parm2 = 0) Then
                    ToolStripProgressBar1.Visible = False
                Else
                    ToolStripProgressBar1.Visible = True
                    ToolStripProgressBar1.Value = Parm2
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Same Invoke marshalling as WriteToListBox, for status bar updates.
    ''' </summary>
    Public Sub WriteToStatus(ByVal Parm1 As Integer, ByVal Parm2 As Integer, ByVal output As String)
        Dim myDelegate As New WriteToStatusDelegate(AddressOf writeStatusOutput)
        Me.Invoke(myDelegate, Parm1, Parm2, output)
    End Sub

    Private Sub AddTreeItem(ByVal us As DataBase.USER_INFO)

        MSettings.hTreeUser.Nodes.Add(MakeUserTreeNode(us))

    End Sub
    ''' <summary>
    ''' Marshals the tree addition onto the UI thread and blocks until it completes.
    ''' </summary>
    Public Sub AddTreeMember(ByVal member As DataBase.USER_INFO)
        Dim myDelegate As New AddTreeDelegate(AddressOf AddTreeItem)
        Me.Invoke(myDelegate, member)
    End Sub

    Public Sub ModTreeMember(ByVal member As DataBase.USER_INFO)
        Dim myDelegate As New ModTreeDelegate(AddressOf ModTreeItem)
        Me.Invoke(myDelegate, member)
    End Sub

    Private Sub AddMessageListItem(ByVal us As DataBase.MAILMESSAGE_DB)


        ViewInMessages.AddMailMessageToList(us)

    End Sub
    ''' <summary>
    ''' Marshals the message-list addition onto the UI thread and blocks until it completes.
    ''' </summary>
    Public Sub AddMessageListMember(ByVal mail As DataBase.MAILMESSAGE_DB)
        Dim myDelegate As New AddMessageListDelegate(AddressOf AddMessageListItem)
        Me.Invoke(myDelegate, mail)
    End Sub

    ''' <summary>
    ''' Printing state. PPInit and PSet remember the last successful printer settings, and PX and PY
    ''' remember the preview window size. The pd_ fields carry the member array, the index of the
    ''' next member and the current vertical offset from one PrintPage event to the next.
    ''' </summary>
    Private PPInit As Boolean
    Private PSet As System.Drawing.Printing.PrinterSettings
    Private PX As Integer
    Private PY As Integer
    Private pd_members() As DataBase.USER_INFO
    Private pd_CurrentCnt As Integer
    Private pd_Yoffset As Integer

    ''' <summary>
    ''' type 1 previews, and any other value prints. After the first successful print or preview
    ''' (PPInit), later previews skip the printer dialog and reopen at the last preview window size
    ''' PX by PY, once a preview has set it.
    ''' </summary>
    Private Sub PrintMembers(ByRef type As Integer, ByRef us() As DataBase.USER_INFO)
        Dim pd As System.Drawing.Printing.PrintDocument
        Dim pdi As PrintDialog
        Dim pv As PrintPreviewDialog
        pd = New System.Drawing.Printing.PrintDocument()

        ' Reset before every job so the first page starts with the first member.
        pd_members = us
        pd_CurrentCnt = 0
        pd_Yoffset = 0

        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage

        ' Margins are zeroed; the page handlers lay out from PageArea and the page's hard margins
        ' instead.
        pd.DefaultPageSettings.Landscape = False    'Portrait
        pd.DefaultPageSettings.Margins.Top = 0
        pd.DefaultPageSettings.Margins.Bottom = 0
        pd.DefaultPageSettings.Margins.Left = 0
        pd.DefaultPageSettings.Margins.Right = 0

        If (PPInit And type = 1 And PX > 0) Then
            pd.PrinterSettings = PSet
            pv = New PrintPreviewDialog()
            pv.Document = pd
            pv.Enabled = True
            pv.Top = 0
            pv.Left = 0
            pv.Width = PX
            pv.Height = PY
            pv.StartPosition = FormStartPosition.Manual
            pv.ShowDialog()
            ' The size is read back after the user closes the preview, so the next preview reopens
            ' at whatever size the user left it.
            PX = pv.Width
            PY = pv.Height
            pv.Dispose()
        Else
            pdi = New PrintDialog()
            If pdi.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Try
                    pd.PrinterSettings = pdi.PrinterSettings
                    If (type = 1) Then
                        pv = New PrintPreviewDialog()
                        pv.Document = pd
                        pv.Enabled = True
                        pv.Top = 0
                        pv.Left = 0
                        pv.StartPosition = FormStartPosition.Manual

                        pv.ShowDialog()
                        PX = pv.Width
                        PY = pv.Height
                        pv.Dispose()
                    Else
                        pd.Print()
                    End If
                    ' Set only when the print or preview finished without an exception. A failure
                    ' shows its message and leaves the earlier settings in place.
                    PPInit = True
                    PSet = pd.PrinterSettings
                Catch ex As System.Exception
                    MsgBox(ex.Message)
                End Try
            End If
        End If
    End Sub
    Private Const MEMBERBOX_SZ As Integer = 50
    ''' <summary>
    ''' Each page starts at the y offset returned by the banner (100) and places members in 50-unit
    ''' rows. With a printable height of 1100, drawing continues while the next offset stays at or
    ''' below 1050, so rows at 100, 150 and so on up to 1050 put 20 members on a page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As System.Object, ByVal pXC As System.Drawing.Printing.PrintPageEventArgs)
        Dim newX As Double = 0
        pd_Yoffset = PrintBanner(pXC)

        While (True)
            ' The bounds check lets an empty array still produce one page with the banner only:
            ' the count becomes 1, the loop exits, and no further page is requested.
            If (pd_CurrentCnt < pd_members.Length) Then PrintMember(pXC, pd_members(pd_CurrentCnt), pd_Yoffset)
            pd_CurrentCnt += 1
            pd_Yoffset += MEMBERBOX_SZ
            If (pd_Yoffset <= PageArea(pXC.PageSettings).Height - 50) Then
                If (pd_CurrentCnt <= pd_members.Length - 1) Then Continue While
            End If
            Exit While
        End While

        ' The counters are reset when the last page is done, so a preview that prints again from
        ' the same document starts over from the first member.
        If (pd_CurrentCnt < pd_members.Length) Then
            pXC.HasMorePages = True
            pd_Yoffset = 0
        Else
            pXC.HasMorePages = False
            pd_CurrentCnt = 0
            pd_Yoffset = 0
        End If
    End Sub

    ''' <summary>
    ''' Draws a 100-unit banner box across the top of the printable area. Club logos go on the left
    ''' and right, the club name and address are centred between them, and the division and date run
    ''' along the bottom. The function returns the banner height so member rows start below it.
    ''' </summary>
    Private Function PrintBanner(ByRef evv As System.Drawing.Printing.PrintPageEventArgs) As Integer
        Dim ph As Integer
        Dim pw As Integer
        Dim PrintableRectangle As RectangleF = PageArea(evv.PageSettings)

        Dim regPen As New Pen(Color.Black, 1.0F)
        Dim redPen As New Pen(Color.Red, 1.0F)
        Dim PRtext As String
        Dim NormalFont As System.Drawing.Font
        Dim BoldFont As System.Drawing.Font
        Dim HBoldFont As System.Drawing.Font
        Dim PageRect As RectangleF
        Dim STRFMT As New StringFormat
        NormalFont = New System.Drawing.Font("arial", 8, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        BoldFont = New System.Drawing.Font("arial", 10, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        HBoldFont = New System.Drawing.Font("arial", 32, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))

        ' Width is reduced by the hard horizontal margin so the right edge of the box stays
        ' printable.
        PageRect = New RectangleF(PrintableRectangle.X, PrintableRectangle.Top, PrintableRectangle.Width - evv.PageSettings.HardMarginX, 100)

        ' Any error while loading or drawing the logo is swallowed, so the banner still prints
        ' without it.
        If (MSettings.g_Options.ClubLogoFile <> "") Then
            Try
                Dim LogoBitmap As Bitmap = New Bitmap(MSettings.g_Options.ClubLogoFile)
                Dim rect As RectangleF = New RectangleF(0, 0, LogoBitmap.Width, LogoBitmap.Height)
                Dim rect2 As RectangleF = New RectangleF(PageRect.X + 3, PageRect.Y + 3, PageRect.Height - 3, PageRect.Height - 3)
                Dim ratio As Double
                Dim ratio2 As Double
                ' Adjust dimensions.
                If (LogoBitmap.Height > LogoBitmap.Width) Then
                    ratio = LogoBitmap.Height / LogoBitmap.Width
                    rect2.Width = (PageRect.Height - 10) / ratio
                    rect2.Height = PageRect.Height - 10
                ElseIf (LogoBitmap.Width > LogoBitmap.Height) Then
                    ratio2 = LogoBitmap.Width / LogoBitmap.Height
                    rect2.Width = PageRect.Height - 10
                    rect2.Height = (PageRect.Height - 10) / ratio2
                End If

                If (rect2.Width > PageRect.Height) Then rect2.Width = PageRect.Height - 3
                If (rect2.Height > PageRect.Height) Then rect2.Height = PageRect.Height - 3
                evv.Graphics.DrawImage(LogoBitmap, rect2, rect, GraphicsUnit.Pixel)
                LogoBitmap.Dispose()
            Catch ex As Exception

            End Try
        End If
        If (MSettings.g_Options.ClubLogoFile <> "") Then
            Try
                Dim LogoBitmap2 As Bitmap = New Bitmap(MSettings.g_Options.ClubLogoFile)
                Dim rect3 As RectangleF = New RectangleF(0, 0, LogoBitmap2.Width, LogoBitmap2.Height)
                Dim X As Integer
                Dim rect4 As RectangleF
                Dim ratio As Double
                Dim ratio2 As Double
                ' Adjust dimensions.
                X = CInt(PageRect.Width - PageRect.Height + PageRect.X)
                rect4 = New RectangleF(X + 3, PageRect.Y + 3, PageRect.Height - 3, PageRect.Height - 3)

                If (LogoBitmap2.Height > LogoBitmap2.Width) Then
                    ratio = LogoBitmap2.Height / LogoBitmap2.Width
                    rect4.Width = (PageRect.Height - 10) / ratio
                    rect4.Height = PageRect.Height - 10
                ElseIf (LogoBitmap2.Width > LogoBitmap2.Height) Then
                    ratio2 = LogoBitmap2.Width / LogoBitmap2.Height
                    rect4.Width = PageRect.Height - 10
                    rect4.Height = (PageRect.Height - 10) / ratio2
                End If

                If (rect4.Width > PageRect.Height) Then rect4.Width = PageRect.Height - 3
                If (rect4.Height > PageRect.Height) Then rect4.Height = PageRect.Height - 3
                evv.Graphics.DrawImage(LogoBitmap2, rect4, rect3, GraphicsUnit.Pixel)
                LogoBitmap2.Dispose()
            Catch ex As Exception

            End Try
        End If

        PRtext = MSettings.g_Options.ClubName
        ' The text column starts 100 units right of the box's left edge. ph is used as its width,
        ' leaving 100 units clear on each side when X is 0.
        pw = CInt(PageRect.X + 100)
        ph = CInt(PageRect.Width - pw - 100)

        STRFMT.Alignment = StringAlignment.Center
        evv.Graphics.DrawString(PRtext, HBoldFont, System.Drawing.Brushes.Black, New RectangleF(pw, PageRect.Y, ph, HBoldFont.Height), STRFMT)

        PRtext = MSettings.g_Options.ClubAddress1 & vbCrLf
        If (MSettings.g_Options.ClubAddress2 <> "") Then PRtext = PRtext & MSettings.g_Options.ClubAddress2 & vbCrLf
        PRtext = PRtext & MSettings.g_Options.ClubCity & " " & MSettings.g_Options.ClubState & " " & MSettings.g_Options.ClubZip
        evv.Graphics.DrawString(PRtext, BoldFont, System.Drawing.Brushes.Black, New RectangleF(pw, PageRect.Y + HBoldFont.Height, ph, PageRect.Height - HBoldFont.Height), STRFMT)

        PRtext = MSettings.g_Options.ClubDivision
        STRFMT.Alignment = StringAlignment.Near
        ' Division and date sit at a y equal to the banner height. Their box widths are estimated
        ' at 8 units per character, and the date box is placed so it ends at the right edge of the
        ' text column.
        evv.Graphics.DrawString(PRtext, NormalFont, System.Drawing.Brushes.Black, New RectangleF(pw, PageRect.Height, PRtext.Length * 8, NormalFont.Height), STRFMT)

        PRtext = CStr(Now().Date)

        STRFMT.Alignment = StringAlignment.Far
        evv.Graphics.DrawString(PRtext, NormalFont, System.Drawing.Brushes.Black, New RectangleF(pw + (ph - (PRtext.Length * 8)), PageRect.Height, PRtext.Length * 8, NormalFont.Height), STRFMT)

        evv.Graphics.DrawRectangle(redPen, PageRect.X, PageRect.Y, PageRect.Width, PageRect.Height)
        regPen.Dispose() : redPen.Dispose() : STRFMT.Dispose()
        NormalFont.Dispose() : BoldFont.Dispose() : HBoldFont.Dispose()

        ' Fixed to match the 100-unit PageRect height that pd_PrintPage uses as the first member
        ' offset.
        Return 100
    End Function

End Class
