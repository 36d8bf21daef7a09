Imports TTexter.DataBase

Module MSettings

    Public g_ConfigFileName As String
    Public g_Options As MySettings

    Public Licence As New Licensor.Licensor()

    '========= Main Menu Options ===============
    Public Const LARGE_ICON As Integer = 72
    Public Const SMALL_ICON As Integer = 32
    Public Const EMAILSERVER_PROMPT As String = "Status Log"
    Public Const MESSAGES_PROMPT As String = "Messages"

    '=========== Treeview =================
    Public hTreeUser As TreeNode ' Handle to the user TreeView
    Public hTreeGroup As TreeNode ' Handle to the group TreeView
    Public hContactTree As TreeNode 'Handle to the contact TreeView

    ''' <summary>
    ''' The database file: DatabaseName as it is when it is a path, else in the program folder.
    ''' </summary>
    Public Function DatabasePath(ByVal settings As MySettings) As String
        Dim DbName As String = settings.DatabaseName
        If DbName.Contains("\") OrElse IO.Path.IsPathRooted(DbName) Then Return DbName
        Return My.Application.Info.DirectoryPath & "\" & DbName
    End Function

    '========== Popup Message Windows ===========
    Public Sub PopupMessage(ByRef User As String, ByRef Subject As String, ByRef Body As String)

        ' Any exception is swallowed, so a failed notice never reaches the caller.
        Dim notifier As New TTexter.NotifyWindow.NotifyWindow()
        Try

            notifier.KeepOnScreen = False
            notifier.Title = "From: " & User
            ' With no subject, only the bare "Subject: " label is shown.
            If Subject Is Nothing Then
                notifier.Subject = "Subject: "
            Else
                notifier.Subject = "Subject: " & Subject
            End If
            ' With no body, the subject is used as the text, and it may itself be Nothing.
            If Body Is Nothing Then
                notifier.Text = Subject
            Else
                notifier.Text = Body
            End If

            ' Style it with a light blue and white gradient background.
            notifier.BackgroundStyle = TTexter.NotifyWindow.NotifyWindow.BackgroundStyles.Gradient
            notifier.BackColor = Color.AliceBlue
            notifier.GradientColor = Color.White
            notifier.TextColor = Color.Blue
            notifier.TitleColor = Color.Black
            notifier.PressedColor = Color.Red
            notifier.Font = New Font("Tahoma", 8.25!)

            notifier.TitleFont = New Font("Tahoma", 8.25!, FontStyle.Bold)
            ' The height fits ten lines plus 2 px each. A Font.Height of 13 gives (13+2)*10 = 150.
            notifier.SetDimensions(240, (notifier.Font.Height + 2) * 10)


            ' Don't want the window to hide as the mouse is over it.
            notifier.WaitOnMouseOver = True

            ' Setup the window so that the text is aligned at the top for all the lines.
            notifier.StringFormat = New StringFormat
            notifier.StringFormat.Alignment = StringAlignment.Near
            notifier.StringFormat.LineAlignment = StringAlignment.Near
            notifier.StringFormat.Trimming = StringTrimming.EllipsisWord

            ' Only display for 15 seconds
            notifier.WaitTime = 15000

            ' This is called last, so every style above is set before the window shows.
            notifier.Notify()
        Catch ex As Exception
        End Try


    End Sub

    Public WithEvents ViewListOfMembersClone As ListofMembersView

End Module
