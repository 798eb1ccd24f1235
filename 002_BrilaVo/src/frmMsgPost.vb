' Shows one shared dialog prefilled with a recipient. Clicking OK passes the recipient and content
' to ZenvidexMsg.PostMsg and shows its result in a message box.
Imports System.Windows.Forms
Public Class frmMsgPost

    Private Sub frmMsgPost_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


    Private Shared _f As frmMsgPost
    Public Shared Function ShowFrm(ByVal strTo As String) As DialogResult
        ' The cached form is replaced only when none exists or it reports Disposing, so text left
        ' in the content box can reappear on the next call.
        If _f Is Nothing OrElse _f.Disposing Then
            _f = New frmMsgPost
        End If
        _f.tb_To.Text = strTo
        Return _f.ShowDialog()
    End Function
    Private Sub b_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_OK.Click
        Dim cm As New ZenvidexMsg
        MsgBox(cm.PostMsg(Me.tb_To.Text, Me.tb_Coutent.Text))
    End Sub
End Class
