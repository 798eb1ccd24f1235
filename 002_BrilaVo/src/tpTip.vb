''' <summary>
''' A page showing one topic, or the short messages.
''' </summary>
Public Class tpTip
    Inherits tpBase

    Public Shared Sub ShowTP(ByVal url As String, ByVal tc As TabControl)
        ShowPage(New tpTip, url, tc)
    End Sub
End Class
