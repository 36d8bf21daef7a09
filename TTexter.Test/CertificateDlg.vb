Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' Asks whether to accept a server certificate that has errors. OK accepts, Cancel refuses;
''' m_AlwaysAccept says the user wants such certificates always accepted.
''' </summary>
Public Class CertificateDlg
    Public m_AlwaysAccept As Boolean

    Public Sub New(ByVal certificate As X509Certificate, ByVal errors As SslPolicyErrors)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DetailsBox.Text = "Subject:" & vbTab & certificate.Subject & vbCrLf & _
                             "Issuer:" & vbTab & certificate.Issuer & vbCrLf & _
                             "Valid from:" & vbTab & certificate.GetEffectiveDateString() & vbCrLf & _
                             "Valid to:" & vbTab & certificate.GetExpirationDateString() & vbCrLf & _
                             "Errors:" & vbTab & errors.ToString()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        m_AlwaysAccept = Me.AlwaysCheck.Checked
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
