' Shows the mail messages stored in the database as a sortable list, with the selected message
' rendered in a side panel. Load fills the list from the database, and AddMailMessageToList later
' updates an existing row or appends a new one, both through DisplayMailMessageToList, which
' parses each raw email into the row's columns. Column widths, splitter position and sort settings
' are read back when the handle is created and written out when it is destroyed. A named mutex is
' held by the first view to create it, and the same Mutex object is the SyncLock target that keeps
' row updates and deletions from interleaving.
Imports System.Threading
Imports TTexter
Imports TTexter.DataBase

Public Class InMessageView
    Private DBObj As AccessDBClass
    Public colSortMode As SortOrder = SortOrder.Ascending
    Dim m_MsgIndexID As String
    Dim m_pForm As Form1
    ''' <summary>
    ''' Options loaded when the handle is created; column clicks keep colSort current, so it must
    ''' exist before the first ColumnClick.
    ''' </summary>
    Dim cp As CPanelOptions
    ''' <summary>
    ''' Serves both as the process-wide named mutex and as the SyncLock target for list changes.
    ''' </summary>
    Dim mutxlock As Mutex
    Dim mutxOwned As Boolean

    Public Sub New(ByRef db As AccessDBClass, ByRef frm As Form1)

        ' This call is required by the designer.
        InitializeComponent()
        Me.DBObj = db

        ' Add any initialization after the InitializeComponent() call.
        m_pForm = frm
        Dim mtxCreatedNew As Boolean = False
        ' Initial ownership is only granted when this call creates the mutex, so a second view
        ' sees mtxCreatedNew False and does not own it.
        mutxlock = New Mutex(True, "InMsgLogMtx", mtxCreatedNew)
        mutxOwned = mtxCreatedNew

    End Sub

    Private Sub InMessageView_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Only the view that gained ownership releases it; every view closes its handle.
        If mutxOwned Then mutxlock.ReleaseMutex()
        mutxlock.Close()
    End Sub

    Public Sub Clear()
        ListView1.Items.Clear()
    End Sub

    Private Sub InMessageView_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        cp = CPanelOptions.Load(Me.Name)
        If Not cp Is Nothing Then
            ' A stored splitter position under 50 is treated as collapsed and replaced with 200.
            If cp.sp1Pos < 50 Then cp.sp1Pos = 200
            Splitter1.SplitPosition = cp.sp1Pos

            ListView1.View = cp.View
            ' The saved widths map to the five columns: the blank image column, From, To, Subject
            ' and date.
            ListView1.Columns(0).Width = cp.col1w
            ListView1.Columns(1).Width = cp.col2w
            ListView1.Columns(2).Width = cp.col3w
            ListView1.Columns(3).Width = cp.col4w
            ListView1.Columns(4).Width = cp.col5w
            ListView1.Sorting = cp.colSortMode
        Else
            ListView1.Sorting = SortOrder.Descending
            If cp Is Nothing Then cp = New CPanelOptions()
            cp.colSort = 4
            cp.colSortMode = SortOrder.Descending
        End If

        ' With SortOrder.None no case matches and no item sorter is assigned.
        Select Case cp.colSortMode
            Case SortOrder.Ascending
                Dim tmp1 As New InViewItemAscComparer
                tmp1.col = cp.colSort
                ListView1.ListViewItemSorter = tmp1
            Case SortOrder.Descending
                Dim tmp As New InViewItemDesComparer
                tmp.col = cp.colSort
                ListView1.ListViewItemSorter = tmp
        End Select
    End Sub

#Region "Sorting"
    Private Class InViewItemAscComparer
        Implements System.Collections.IComparer

        Public col As Integer
        Public Sub New()
            col = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub
        ''' <summary>
        ''' Column 4 is ordered by IndexID rather than by its displayed date text. Any exception
        ''' inside the Try, such as a row built from an unparsable email that has no sub-items past
        ''' the first, makes the pair compare as equal.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim item1 As ListViewItem = CType(x, ListViewItem)
            Dim item2 As ListViewItem = CType(y, ListViewItem)
            Dim mail1 As MAILMESSAGE_DB = CType(item1.Tag, MAILMESSAGE_DB)
            Dim mail2 As MAILMESSAGE_DB = CType(item2.Tag, MAILMESSAGE_DB)
            Try
                Select Case col
                    Case 4
                        Return String.Compare(mail1.IndexID, mail2.IndexID)
                    Case Else
                        Return String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
                End Select

            Catch ex As Exception
                Return 0
            End Try
        End Function
    End Class
    Private Class InViewItemDesComparer
        Implements System.Collections.IComparer

        Public col As Integer
        Public Sub New()
            col = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub
        ''' <summary>
        ''' Same rules as the ascending comparer, with the arguments swapped so the result is
        ''' reversed; here the casts are also inside the Try, so a bad Tag yields 0 instead of an
        ''' exception.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim mail1 As MAILMESSAGE_DB
            Dim mail2 As MAILMESSAGE_DB
            Try
                Dim item1 As ListViewItem = CType(x, ListViewItem)
                Dim item2 As ListViewItem = CType(y, ListViewItem)

                mail1 = CType(item1.Tag, MAILMESSAGE_DB)
                mail2 = CType(item2.Tag, MAILMESSAGE_DB)
                Select Case col
                    Case 4
                        Return String.Compare(mail2.IndexID, mail1.IndexID)
                    Case Else
                        Return String.Compare(CType(y, ListViewItem).SubItems(col).Text, CType(x, ListViewItem).SubItems(col).Text)
                End Select
            Catch ex As Exception
                Return 0
            End Try
        End Function
    End Class
#End Region
    Private Sub InMessageView_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleDestroyed
        ' A fresh options object is saved, so sort fields left unset when Sorting is None keep
        ' their defaults.
        Dim cp As New CPanelOptions
        cp.sp1Pos = Splitter1.SplitPosition
        cp.View = ListView1.View

        cp.col1w = ListView1.Columns(0).Width
        cp.col2w = ListView1.Columns(1).Width
        cp.col3w = ListView1.Columns(2).Width
        cp.col4w = ListView1.Columns(3).Width
        cp.col5w = ListView1.Columns(4).Width
        If ListView1.Sorting <> SortOrder.None Then
            If Not ListView1.ListViewItemSorter Is Nothing Then
                Dim cmp As InViewItemAscComparer
                ' The sorter is cast to the comparer type that matches the current direction,
                ' which holds because ColumnClick and HandleCreated always pair Ascending with the
                ' ascending comparer and Descending with the descending one.
                Select Case ListView1.Sorting
                    Case SortOrder.Ascending
                        cmp = CType(ListView1.ListViewItemSorter, InViewItemAscComparer)
                        cp.colSort = cmp.col
                    Case SortOrder.Descending
                        Dim cmpdes As InViewItemDesComparer = CType(ListView1.ListViewItemSorter, InViewItemDesComparer)
                        cp.colSort = cmpdes.col
                End Select
            End If
            cp.colSortMode = ListView1.Sorting
        End If
        cp.save(Me.Name)
    End Sub

    Private Sub WriteToStatus(ByVal p1 As Integer, ByVal p2 As Integer, ByVal str As String)
        ' A view built without a parent form still works; status text is simply dropped.
        If Not m_pForm Is Nothing Then
            m_pForm.WriteToStatus(p1, p2, str)
        End If
    End Sub

    Private Sub InMessageView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not DBObj Is Nothing Then
            ' A database that failed to open leaves the list empty instead of raising.
            If DBObj.DB_OK = False Then Exit Sub
            Dim mls() As MAILMESSAGE_DB
            mls = DBObj.GetAllMailMessages()
            If Not mls Is Nothing Then
                WriteToStatus(0, 0, "Loading Messages")
                ' Layout is suspended so adding many rows does not relayout after each one.
                ListView1.SuspendLayout()
                If mls.Length > 0 Then
                    For Each mail As MAILMESSAGE_DB In mls
                        DisplayMailMessageToList(mail)
                    Next
                End If
                ListView1.ResumeLayout()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks the row icon from direction and status, defaulting to 4. For example, a SMTP_RECV
    ''' message with TO_OUTORG gives 3, while the same status on POP3_SENT gives 1; PROCESSED gives
    ''' 7 in either direction, which DisplayMailMessageToList checks for its tooltip.
    ''' </summary>
    Private Function GetImageNumber(ByRef mail As MAILMESSAGE_DB) As Integer
        Dim ImageIndex As Integer = 4
        Select Case mail.Dir
            Case MAILMESSAGE_DIR.POP3_SENT
                Select Case mail.Stat
                    Case EMAIL_STATUS.SMTP_QUEUE
                        ImageIndex = 0
                    Case EMAIL_STATUS.TO_SINGLEORG
                        ImageIndex = 0
                    Case EMAIL_STATUS.TO_OUTORG
                        ImageIndex = 1
                    Case EMAIL_STATUS.PROCESSING
                        ImageIndex = 4
                    Case EMAIL_STATUS.PROCESSED
                        ImageIndex = 7
                End Select
            Case MAILMESSAGE_DIR.SMTP_RECV
                Select Case mail.Stat
                    Case EMAIL_STATUS.SMTP_QUEUE
                        ImageIndex = 2
                    Case EMAIL_STATUS.TO_SINGLEORG
                        ImageIndex = 2
                    Case EMAIL_STATUS.TO_OUTORG
                        ImageIndex = 3
                    Case EMAIL_STATUS.PROCESSING
                        ImageIndex = 4
                    Case EMAIL_STATUS.PROCESSED
                        ImageIndex = 7
                End Select
        End Select
        Return ImageIndex
    End Function

    ''' <summary>
    ''' Looks for an existing row with the same IndexID and, if found, copies the new status into
    ''' that row's stored record and refreshes its icon; the font and tooltip are not recomputed.
    ''' Otherwise the message is added as a newly fetched row, which may raise the popup. Exceptions
    ''' are swallowed.
    ''' </summary>
    Public Sub AddMailMessageToList(ByRef mail As MAILMESSAGE_DB)
        Dim item As ListViewItem = Nothing
        Dim found As Boolean = False
        Try
            Dim ImageIndex As Integer
            Dim enuml As IEnumerator
            ' Taken on the Mutex object's monitor, so it serializes with DeleteMessages inside
            ' this process.
            SyncLock mutxlock
                ImageIndex = GetImageNumber(mail)
                enuml = ListView1.Items.GetEnumerator
                ' Linear scan by IndexID; the first match wins and rows whose Tag is Nothing are
                ' skipped.
                While enuml.MoveNext
                    item = CType(enuml.Current, ListViewItem)
                    If Not item.Tag Is Nothing Then
                        Dim m As MAILMESSAGE_DB = CType(item.Tag, MAILMESSAGE_DB)
                        If m.IndexID = mail.IndexID Then
                            m.Stat = mail.Stat
                            found = True
                            Exit While
                        End If
                    End If
                End While
                If found = True Then
                    item.ImageIndex = ImageIndex
                Else
                    DisplayMailMessageToList(mail, True)
                End If
            End SyncLock
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds one row from a database record. The raw email is parsed to fill From, To, Subject and
    ''' date; if parsing returns Nothing the row keeps only its icon column.
    ''' </summary>
    Private Sub DisplayMailMessageToList(ByRef mail As MAILMESSAGE_DB, Optional ByVal fetched As Boolean = False)
        Dim ImageIndex As Integer = GetImageNumber(mail)

        Dim item As New ListViewItem("", ImageIndex)
        ' Status 0 marks an unread message; displayItem moves it to SMTP_QUEUE and removes the
        ' bold.
        If mail.Stat = 0 Then
            item.Font = New Font(ListView1.Font, FontStyle.Bold)
        End If
        If mail.Dir = MAILMESSAGE_DIR.POP3_SENT Then
            item.ToolTipText = "Message Sent"
        Else
            ' Any message not sent through POP3 gets a grey background.
            item.BackColor = Color.LightGray
            If ImageIndex = 7 Then
                item.ToolTipText = "Message was Processed"
            Else
                item.ToolTipText = "Message Received"
            End If
        End If
        Dim parser As New Pop3.Pop3MimeParse
        Dim mel As DalberexMailMessage = parser.ParseEmail(mail.RawEmail)
        If Not mel Is Nothing Then
            If mel.Priority = Net.Mail.MailPriority.High Then
                item.ForeColor = Color.Red
            End If
            If mel.Priority = Net.Mail.MailPriority.Low Then
                item.ForeColor = Color.Green
            End If

            ' From
            If mel.From Is Nothing Then
                item.SubItems.Add("Fm")
            Else
                ' A From value already stored in the database takes precedence over the parsed
                ' header; otherwise the display name is used, falling back to the bare address.
                If mail.FromAddr = "" Then
                    ' Display Name Field
                    If mel.From.DisplayName = "" Then
                        item.SubItems.Add(mel.From.Address)
                    Else
                        item.SubItems.Add(mel.From.DisplayName)
                    End If ' From Display Name
                Else ' Use Saved in DataBase
                    item.SubItems.Add(mail.FromAddr)
                End If
            End If

            If mel.ToAddr Is Nothing Then
                item.SubItems.Add("To")
            Else
                ' With no stored To value, recipients are joined with semicolons, each shown by
                ' display name or address, e.g. "Ann;bob@host".
                If mail.ToAddr = "" Then
                    Dim ts As String = ""
                    For Each adr As EMAIL_ADDRESS In mel.ToAddr
                        If ts <> "" Then ts &= ";"
                        If adr.DisplayName = "" Then
                            ts &= adr.Address
                        Else
                            ts &= adr.DisplayName
                        End If
                    Next
                    item.SubItems.Add(ts)
                Else ' Use From Database
                    item.SubItems.Add(mail.ToAddr)
                End If ' End From Database
            End If ' End To

            Dim body, subject As String
            body = Nothing : subject = Nothing
            ' When GetSubjectBody succeeds, a missing subject falls back to the body, or to "****"
            ' if both are missing. Otherwise the parsed Subject and Body are used directly, with
            ' an HTML message that has no subject getting a fixed caption.
            If mel.GetSubjectBody(body, subject) = True Then
                If subject Is Nothing Then
                    If body Is Nothing Then subject = "****" Else subject = body
                End If
                If subject = "" Then ' Had to Add this for Multipart Messages
                    subject = body ' For Multipart messages the body stands in
                End If
            Else
                If mel.Subject Is Nothing Then
                    If mel.MediaSubType = "html" Then
                        subject = "HTML Message Without a Subject"
                    Else
                        subject = mel.Body
                        body = mel.Body
                    End If
                Else
                    If mel.Subject = "" Then
                        If mel.Body = "" Then
                            subject = body
                        Else
                            subject = mel.Body
                        End If
                        body = mel.Body
                    Else
                        subject = mel.Subject
                        body = mel.Body
                    End If
                End If
            End If

            If subject Is Nothing Then subject = ""
            ' The subject is cut to 128 characters before CRLFs are turned into spaces, so a
            ' 200-character subject shows its first 128.
            If subject.Length > 128 Then
                item.SubItems.Add(subject.Substring(0, 128).Replace(vbCrLf, " "))
            Else
                item.SubItems.Add(subject.Replace(vbCrLf, " "))
            End If
            item.SubItems.Add(CStr(mel.DeliveryDate))
            ' The popup fires only for a newly fetched plain message (the POP3 worker leaves it
            ' NEW_MSG) while the main form is minimized and no wait cursor is showing. m_pForm is
            ' used here without the check WriteToStatus makes.
            If fetched AndAlso Me.Cursor = Cursors.Default AndAlso m_pForm.WindowState = FormWindowState.Minimized AndAlso mail.Stat = EMAIL_STATUS.NEW_MSG AndAlso mel.From IsNot Nothing Then
                Dim fromName As String = mel.From.DisplayName
                PopupMessage(fromName, subject, body)
            End If

        End If
        ' The Tag keeps only the database fields, which is why displayItem re-reads the full
        ' message by IndexID before showing it.
        mail.RawEmail = Nothing ' don't need this anymore because we created message
        item.Tag = mail
        ListView1.Items.Add(item)
    End Sub

    Private Sub ListView1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Click
        displayItem()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        DeleteMessages()
    End Sub

    Private Sub ListView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp
        If e.KeyCode = Keys.Delete Then
            DeleteMessages()
        End If
        ' KeyUp runs after the arrow key has moved the selection, so the newly selected message is
        ' shown.
        If e.KeyCode = Keys.Up Then
            displayItem()
        End If
        If e.KeyCode = Keys.Down Then
            displayItem()
        End If
    End Sub

    Public Sub displayItem()
        Dim doUpdate As Boolean = False
        ' Acts only when exactly one row is selected; multi-selection leaves the panel as it is.
        If ListView1.SelectedItems.Count = 1 Then
            Dim loitem As ListViewItem
            For Each loitem In ListView1.SelectedItems
                Dim dbitem, mail As MAILMESSAGE_DB
                dbitem = CType(loitem.Tag, MAILMESSAGE_DB)
                mail = DBObj.GetMailMessage(dbitem.IndexID)
                ' A row whose message is no longer in the database is ignored.
                If mail Is Nothing Then Exit Sub
                ' Opening an unread message persists the SMTP_QUEUE status before it is displayed.
                If mail.Stat = 0 Then
                    mail.Stat = EMAIL_STATUS.SMTP_QUEUE
                    DBObj.UpdateMailMessage(mail)
                    loitem.Font = New Font(ListView1.Font, FontStyle.Regular)
                End If

                Dim pm As InMsgPanelDisplayMsg = Nothing
                ' The single panel child is reused and told to show the new mail; the first
                ' display creates it and fills the panel.
                If Panel1.Controls.Count = 1 Then pm = CType(Panel1.Controls.Item(0), InMsgPanelDisplayMsg)
                If pm Is Nothing Then
                    pm = New InMsgPanelDisplayMsg(mail)
                    pm.Dock = DockStyle.Fill
                    Panel1.Controls.Add(pm)
                Else
                    pm.DisplayMail(mail)
                End If
            Next
        End If
    End Sub
    Public Sub DeleteMessages()
        Dim doDel As Boolean = False
        ' With no rows selected the plural prompt still appears and the delete loop does nothing.
        If Me.ListView1.SelectedItems.Count = 1 Then
            If MsgBox("Delete Selected Message?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then doDel = True
        Else
            If MsgBox("Delete All Selected Messages?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then doDel = True
        End If

        If doDel = True Then
            SyncLock mutxlock
                Me.Cursor = Cursors.WaitCursor
                For Each loitem As ListViewItem In ListView1.SelectedItems
                    Dim dbitem As MAILMESSAGE_DB = CType(loitem.Tag, MAILMESSAGE_DB)
                    ' Each selected message is removed from the database before its row leaves the
                    ' list.
                    DBObj.DelMailMessage(dbitem.IndexID)
                    ListView1.Items.Remove(loitem)
                Next
                Me.Cursor = Cursors.Default
                ' The panel is emptied because it may be showing a message that was just deleted.
                Panel1.Controls.Clear()
            End SyncLock

        End If
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Clicking the current sort column flips the direction; clicking another column keeps the
        ' direction and only changes the column. For example, Ascending on column 1 becomes
        ' Descending on a second click, and a click on column 3 then sorts column 3 Descending.
        ' When Sorting is None and another column is clicked, no sorter is assigned.
        If e.Column = cp.colSort Then
            If ListView1.Sorting = SortOrder.Ascending Then
                ListView1.Sorting = SortOrder.Descending
            Else
                ListView1.Sorting = SortOrder.Ascending
            End If
        End If
        cp.colSort = e.Column
        Select Case ListView1.Sorting
            Case SortOrder.Ascending
                ListView1.ListViewItemSorter = New InViewItemAscComparer(e.Column)
            Case SortOrder.Descending
                ListView1.ListViewItemSorter = New InViewItemDesComparer(e.Column)
        End Select

    End Sub
End Class
