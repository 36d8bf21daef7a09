Imports TTexter.DataBase

''' <summary>
''' Types a message for the recipients in TextBox1 ("&lt;ALL&gt;", a group, or member names joined
''' with ";"). Send raises MsgToSend with the request for the dispatcher and closes.
''' </summary>
Public Class SendMessageDlg
    ''' <summary>
    ''' -8 all members, -9 a group, -10 members.
    ''' </summary>
    Public m_Type As Integer

    Public Event MsgToSend(ByRef msg As DATA_MSG)

    Private Sub Send_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Send_Button.Click
        Dim msg As New DATA_MSG
        msg.Src_ID = HDR_ID.NONE
        msg.Dest_ID = EMAIL_PT_ID.kDispatch
        msg.Msg_Type = DATA_MSG_TYPE.kMailMessage
        msg.Msg_Var = m_Type
        msg.Str3 = TextBox1.Text
        msg.Str2 = MessageText.Text
        RaiseEvent MsgToSend(msg)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
