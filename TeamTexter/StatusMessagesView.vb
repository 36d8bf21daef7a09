' Keeps a running log of status messages in a rich text box and stores it as one RTF file per day
' in the LOG folder beside the program. When the handle is created, today's file is loaded and a
' start marker appended; DispMsg appends each timestamped, coloured entry; Save writes the box to
' the file named by m_CurDate. The timer saves and clears the box once the day changes, so Save
' must run before m_CurDate moves forward.
Imports TTexter.DataBase

Public Class StatusMessagesView
    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Sub Clear()
        RichTextBox1.Clear()
    End Sub

    Private Sub InMessageView_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleCreated
        Try
            ' Month and day are zero-padded, e.g. month 3, day 7 gives "TT0307" followed by the
            ' year.
            Dim file As String = String.Format("TT{0:00}{1:00}{2}.rtf", Now.Month, Now.Day, Now.Year)
            RichTextBox1.Font = New Font("Courier New", 9)
            RichTextBox1.WordWrap = False
            RichTextBox1.SelectionIndent = 0
            ' LoadFile throws when no file exists for today yet, and the catch then skips the
            ' start marker as well.
            RichTextBox1.LoadFile(My.Application.Info.DirectoryPath & "\LOG\" & file)
            RichTextBox1.Font = New Font("Courier New", 9)
            RichTextBox1.SelectionIndent = 0
            RichTextBox1.AppendText(vbCrLf)
            Call DispMsg(CType(-2, TTexter.DataBase.ALERT_LEVEL), CType(-4, TTexter.DataBase.HDR_ID), "---------- Beginning of new Program Execution ----------")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub InMessageView_HandleDestroyed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.HandleDestroyed
        Call Save()
    End Sub

    Private Sub Save()
        ' The name comes from m_CurDate rather than Now, so a save after midnight still goes to
        ' the day the entries belong to.
        Dim file As String = String.Format("TT{0:00}{1:00}{2}.rtf", m_CurDate.Month, m_CurDate.Day, m_CurDate.Year)
        Dim dir As New IO.DirectoryInfo(My.Application.Info.DirectoryPath & "\LOG\")
        If dir.Exists = False Then
            dir.Create()
        End If
        RichTextBox1.SaveFile(My.Application.Info.DirectoryPath & "\LOG\" & file)
    End Sub



    ''' <summary>
    ''' Day the current contents belong to; set at construction and moved forward only by the timer.
    ''' </summary>
    Private m_CurDate As Date = Now

    Public Sub DispMsg(ByVal errorlevel As TTexter.DataBase.ALERT_LEVEL, ByVal who As TTexter.DataBase.HDR_ID, ByVal output As String)
        RichTextBox1.SelectionFont = New Font("Courier New", 12)
        RichTextBox1.SelectionIndent = 0
        RichTextBox1.SelectionColor = Color.Blue
        RichTextBox1.AppendText(CStr(Now) & vbTab)

        ' Entries other than TAG get a header naming the sender through GlobalVars.Who; tagged
        ' entries continue on the timestamp line.
        If who <> HDR_ID.TAG Then
            RichTextBox1.SelectionBackColor = Color.White
            RichTextBox1.SelectionColor = Color.Black
            RichTextBox1.SelectionFont = New Font("Courier New", 12)
            RichTextBox1.AppendText(CType(who, TTexter.GlobalVars.Who).ToString() & vbCrLf)
        Else
            'Tagged Notification
            RichTextBox1.SelectionFont = RichTextBox1.Font
        End If
        ' USER_AND_LOG, and any level not listed, keeps the colour already set: black after a
        ' header, blue for tagged entries.
        Select Case errorlevel
            Case GlobalVars.DEAD_PROC_ERROR
                RichTextBox1.SelectionColor = Color.Red
            Case GlobalVars.LOG_ONLY
                RichTextBox1.SelectionColor = Color.Blue
            Case GlobalVars.USER_ONLY
                RichTextBox1.SelectionColor = Color.Green
            Case GlobalVars.USER_AND_LOG
        End Select
        RichTextBox1.SelectionIndent = 20
        If who = HDR_ID.TAG Then
            'Tagged notification
            RichTextBox1.SelectionFont = New Font("Courier New", 12)

        End If
        RichTextBox1.AppendText(output & vbCrLf)
        RichTextBox1.ScrollToCaret()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Only dates are compared, so the roll-over happens on the first tick after midnight.
        If Now.Date > m_CurDate.Date Then
            Call Save()
            RichTextBox1.Clear()
            'Display the Message that New File is Created
            RichTextBox1.SelectionBackColor = Color.White
            RichTextBox1.SelectionColor = Color.Black
            RichTextBox1.AppendText("New Log File Created and old log file saved" & vbNewLine)
            'Set the new date.
            m_CurDate = Now
        End If
    End Sub
End Class
