''' <summary>
''' A page showing a topic list. Its topic links open in FrmMain's second tab control, or in the
''' first while the second panel is hidden.
''' </summary>
Public Class tpTipsList
    Inherits tpBase

    Public Shared Sub ShowTP(ByVal url As String, ByVal tc As TabControl)
        ShowPage(New tpTipsList, url, tc)
    End Sub

    Protected Overrides Sub wb_Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs)
        If e.Url.AbsolutePath.ToLower = "/expert/topicview1.asp" Then
            e.Cancel = True
            tpTip.ShowTP(e.Url.ToString, If(FrmMain.spSec.Panel2Collapsed, FrmMain.tc, FrmMain.tc2))
        Else
            MyBase.wb_Navigating(sender, e)
        End If
    End Sub
End Class
