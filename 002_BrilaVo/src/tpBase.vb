Imports System.Web

''' <summary>
''' A tab page holding a browser that fills it. Its tab text follows the page's title, and the
''' pages' own links close it, open the message form or the signature form.
''' </summary>
Public Class tpBase
    Inherits TabPage

    Protected WithEvents wb As New WebBrowser

    Public Sub New()
        Text = "数据加载中"
        wb.Dock = DockStyle.Fill
        Controls.Add(wb)
    End Sub

    ''' <summary>
    ''' Adds tp to tc, selects it and shows url in it.
    ''' </summary>
    Protected Shared Sub ShowPage(ByVal tp As tpBase, ByVal url As String, ByVal tc As TabControl)
        tc.TabPages.Add(tp)
        tc.SelectedTab = tp
        tp.wb.Navigate(url)
    End Sub

    Public Sub Close()
        If TypeOf Parent Is TabControl Then DirectCast(Parent, TabControl).TabPages.Remove(Me)
        Dispose()
    End Sub

    Private Sub wb_DocumentTitleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles wb.DocumentTitleChanged
        Text = wb.DocumentTitle
    End Sub

    Protected Overridable Sub wb_Navigating(ByVal sender As Object, ByVal e As WebBrowserNavigatingEventArgs) Handles wb.Navigating
        Dim url As String = e.Url.ToString
        If url = "http://exit.aspx/" Then
            e.Cancel = True
            Close()
        ElseIf url = "http://signing.aspx/" Then
            e.Cancel = True
            Call New frmSigning().ShowDialog()
        ElseIf url.StartsWith("http://message.zenvidex.net/SendMessage.aspx?To=", StringComparison.OrdinalIgnoreCase) Then
            e.Cancel = True
            frmMsgPost.ShowFrm(HttpUtility.ParseQueryString(e.Url.Query)("To"))
        End If
    End Sub
End Class
