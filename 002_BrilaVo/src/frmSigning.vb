''' <summary>
''' Edits the saved signing text and whether it is used by default. Loading copies both settings
''' into the controls, and OK writes them back and saves them.
''' </summary>
Public Class frmSigning
    Private Sub frmSigning_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.tb_signing.Text = My.Settings.Signing
        Me.cb_defalut.Checked = My.Settings.UseSigning
    End Sub

    Private Sub b_Ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_Ok.Click
        My.Settings.Signing = tb_signing.Text
        My.Settings.UseSigning = cb_defalut.Checked
        My.Settings.Save()
        MsgBox("保存成功！")
        ' Disposing rather than hiding means a new instance is needed to show the form again.
        Me.Dispose()
    End Sub

    Private Sub b_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles b_close.Click
        Me.Dispose()
    End Sub
End Class
