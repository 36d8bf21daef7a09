' Shows an about/splash form filled from the assembly's information, then checks the licence key
' for "TTP" and uses the remaining-day count to pick the message, colours, visible buttons and
' whether a timer closes the form by itself. Closing goes through OkBtn_Click, which sets
' DialogResult, and then FormClosing, which reads that result and the OkBtn caption. With the
' Activate caption, FormClosing either starts the activation wizard or explains which key is
' needed, and it always leaves DialogResult as Abort for the caller. ShowSplash is read only
' during Load, so it must be set before the form is shown.
Imports System.ComponentModel

Public Class SplashIt
    Public ShowSplash As Boolean = False
    ''' <summary>
    ''' Kept after Load so FormClosing can word its message: exactly -1 asks for an "Activation
    ''' Key", and any other value asks for a "Trial Key".
    ''' </summary>
    Private LicDays As Integer

    Private Sub SplashIt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set up the dialog text at runtime according to the application's assembly information.

        ' Application title
        If My.Application.Info.Title <> "" Then
            LabelApplicationTitle.Text = My.Application.Info.Title
        Else
            LabelApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If

        ' Format version information using the current culture's appropriate formatting 
        '   (for example, negative numbers have a minus sign in every culture, 
        '   but the location of the sign varies).
        LabelVersion.Text = System.String.Format(LabelVersion.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build, My.Application.Info.Version.Revision)

        LabelProductName.Text = My.Application.Info.ProductName

        LabelCopyright.Text = My.Application.Info.Copyright
        LabelCompanyName.Text = My.Application.Info.CompanyName
        LabelInstallPath.Text = My.Application.Info.DirectoryPath

        MSettings.Licence.ServiceMode = True
        ' For example, 5 gives the yellow warning with a 5-second auto-close when ShowSplash is
        ' set, 2 gives the red warning that stays open, and 0 or less shows the Activate button.
        LicDays = MSettings.Licence.ValidateKey("TTP")
        If LicDays <= 0 Then
            Dim mstr As String = ""
            mstr &= "Use the Activation Wizard to Request a Valid Trial Key from the Web. " & vbCrLf & "The Activation Wizard can be found in the Team Texter's Program Group"
            LicText.Text = mstr
            OkBtn.Visible = True
            OkBtn.Text = "Activate"
        ElseIf LicDays > 0 And LicDays < 499 Then
            If ShowSplash Then Timer1.Enabled = True
            If LicDays < 3 Then
                LicText.BackColor = Color.Red
                LicText.ForeColor = Color.White
                LicText.Text = MSettings.Licence.ErrorMsg.Trim.Replace(vbCrLf, " ")
                ' This turns off the timer that ShowSplash may have just enabled, so the red
                ' warning stays until the user acts.
                Timer1.Enabled = False
                OkBtn.Visible = True
                OkBtn.Text = "License"
                Button1.Visible = True
            ElseIf LicDays < 7 Then
                LicText.BackColor = Color.Yellow
                LicText.Text = MSettings.Licence.ErrorMsg.Trim.Replace(vbCrLf, " ")
                ' Only this branch sets the interval, and the other branches keep the designer
                ' value.
                Timer1.Interval = 5000
                OkBtn.Visible = True
                OkBtn.Text = "License"
                Button1.Visible = True
            Else
                LicText.Text = MSettings.Licence.ErrorMsg.Trim.Replace(vbCrLf, " ")
            End If

        Else
            LicText.Text = "Licenced Version"
            Timer1.Enabled = True
        End If

    End Sub

    Private Sub LinkSupport_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkSupport.LinkClicked
        ' Open the Support E-mail address
        Try
            Process.Start("mailto:" & LinkSupport.Text)
        Catch ex As Exception
        End Try
    End Sub


    Private Sub LinkWebAddress_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkWebAddress.LinkClicked
        ' Open the Company's WebSite.
        Try
            Process.Start(LinkWebAddress.Text)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Closing here still runs FormClosing, which acts only if the caption reads Activate.
        Me.Close()
    End Sub


    Private Sub SplashIt_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Timer1.Enabled = False
        ' Abort together with Activate comes from OkBtn_Click. The wizard is started from the
        ' current working directory with the TTP argument, and Shell does not wait for it to
        ' finish.
        If OkBtn.Text = "Activate" And Me.DialogResult = Windows.Forms.DialogResult.Abort Then
            Try
                Dim Rv As Integer = Shell(Environment.CurrentDirectory & "\ActivationWizard.exe TTP", AppWinStyle.NormalFocus, False)
            Catch ex As Exception
                MsgBox("Please activate TeamTexter by running the Activation program in the program group", MsgBoxStyle.OkOnly, "TeamTexter ACTIVATION REQUIRED!")
            End Try
            Me.DialogResult = Windows.Forms.DialogResult.Abort

        ElseIf OkBtn.Text = "Activate" Then
            Dim Msgs As String
            If LicDays = -1 Then
                Msgs = "Activation Key"
            Else
                Msgs = "Trial Key"
            End If
            MsgBox(String.Format("In order to run Team Texter a valid {0} must exist. Please run the Activation Wizard to download your {0}.", Msgs), MsgBoxStyle.OkOnly, "TeamTexter ACTIVATION REQUIRED!")
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End If
    End Sub

    Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click
        ' The License caption is changed to Activate so that this click takes the Activate path,
        ' which FormClosing turns into launching the wizard.
        If OkBtn.Text = "License" Then
            OkBtn.Text = "Activate"
        End If

        If OkBtn.Text = "Activate" Then
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        Else
            ' This is reached only when the caption is neither License nor Activate.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closes without setting DialogResult, so FormClosing does nothing extra unless the
        ' caption is Activate.
        Me.Close()
    End Sub

End Class
