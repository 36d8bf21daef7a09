Namespace Global.TTexter.NotifyWindow

    ''' <summary>
    ''' A small borderless popup near the tray that shows a title, a subject and a text for WaitTime
    ''' milliseconds; a click closes it.
    ''' </summary>
    Public Class NotifyWindow
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Solid leaves the normal BackColor background. Gradient also fills from BackColor at the
        ''' top to GradientColor at the bottom in OnPaint.
        ''' </summary>
        Public Enum BackgroundStyles
            Solid
            Gradient
        End Enum

        Public Title As String = ""
        ''' <summary>
        ''' Subject is drawn in TitleFont but in TextColor.
        ''' </summary>
        Public Subject As String = ""
        Public TitleFont As Font = SystemFonts.CaptionFont
        Public TitleColor As Color = Color.Black
        Public TextColor As Color = Color.Black
        Public PressedColor As Color = Color.Red
        Public GradientColor As Color = Color.White
        Public BackgroundStyle As BackgroundStyles = BackgroundStyles.Solid
        ''' <summary>
        ''' Applies only to the main Text, not to the title or subject.
        ''' </summary>
        Public StringFormat As New StringFormat
        ''' <summary>
        ''' When set, a tick that finds the cursor over the window postpones closing by another
        ''' WaitTime.
        ''' </summary>
        Public WaitOnMouseOver As Boolean
        ''' <summary>
        ''' Stays until clicked instead of closing after WaitTime.
        ''' </summary>
        Public KeepOnScreen As Boolean
        ''' <summary>
        ''' Milliseconds used as the timer interval. The Windows Forms timer rejects values below 1.
        ''' </summary>
        Public WaitTime As Integer = 11000

        ''' <summary>
        ''' Ticks on the UI thread, so CloseTimer_Tick can close the form directly.
        ''' </summary>
        Private WithEvents CloseTimer As New Timer
        ''' <summary>
        ''' Set on mouse down and never cleared, so the title stays in PressedColor until the window
        ''' closes.
        ''' </summary>
        Private Pressed As Boolean

        ''' <summary>
        ''' Manual start position lets Notify place the window itself.
        ''' </summary>
        Public Sub New()
            FormBorderStyle = Windows.Forms.FormBorderStyle.None
            ShowInTaskbar = False
            TopMost = True
            StartPosition = FormStartPosition.Manual
            Size = New Size(240, 150)
        End Sub

        Public Sub SetDimensions(ByVal width As Integer, ByVal height As Integer)
            Size = New Size(width, height)
        End Sub

        ''' <summary>
        ''' Shows the window at the bottom right of the screen's working area.
        ''' </summary>
        Public Sub Notify()
            Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
            ' Leaves an 8 px margin inside the working area, which excludes the taskbar. A
            ' 1920x1040 area and a 240x150 window give (1672, 882).
            Location = New Point(area.Right - Width - 8, area.Bottom - Height - 8)
            Show()
            ' With KeepOnScreen set, no timer starts, so only a click closes the window.
            If Not KeepOnScreen Then
                CloseTimer.Interval = WaitTime
                CloseTimer.Start()
            End If
        End Sub

        Private Sub CloseTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles CloseTimer.Tick
            ' Returning without Stop keeps the timer running, so the check repeats one interval
            ' later.
            If WaitOnMouseOver AndAlso ClientRectangle.Contains(PointToClient(Cursor.Position)) Then Exit Sub
            CloseTimer.Stop()
            Close()
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Pressed = True
            Invalidate()
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            ' The window is closed before the base raises Click, so Click handlers run after it
            ' has closed.
            Close()
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            ' A window closed before its time is up must not be ticked again.
            CloseTimer.Stop()
            MyBase.OnFormClosed(e)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If BackgroundStyle = BackgroundStyles.Gradient Then
                Using brush As New Drawing2D.LinearGradientBrush(ClientRectangle, BackColor, GradientColor, Drawing2D.LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(brush, ClientRectangle)
                End Using
            End If
            ' Width-1 and Height-1 keep the right and bottom edges of the 1 px border inside the
            ' form.
            e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Width - 1, Height - 1)
            ' Title and subject each get a band of TitleFont.Height+4, and the text takes the rest
            ' less 4 px. A TitleFont height of 14 gives bands at y 4 and 22, and the text starts
            ' at y 40.
            Dim lineHeight As Integer = TitleFont.Height + 4
            Using titleBrush As New SolidBrush(If(Pressed, PressedColor, TitleColor)), textBrush As New SolidBrush(TextColor)
                e.Graphics.DrawString(Title, TitleFont, titleBrush, New RectangleF(6, 4, Width - 12, lineHeight))
                e.Graphics.DrawString(Subject, TitleFont, textBrush, New RectangleF(6, 4 + lineHeight, Width - 12, lineHeight))
                e.Graphics.DrawString(Text, Font, textBrush, New RectangleF(6, 4 + 2 * lineHeight, Width - 12, Height - 8 - 2 * lineHeight), StringFormat)
            End Using
        End Sub
    End Class

End Namespace
