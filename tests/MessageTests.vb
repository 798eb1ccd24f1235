Imports BrilaVo

''' <summary>
''' The PageServer fixture serves the message page.
''' </summary>
Public Class MessageTests
    Implements IClassFixture(Of PageServer)

    <Fact>
    Public Sub MessagePageShowsItsSectionsAndMarksNewOnesRead()
        comm.Comm.SetDefuser(LoginAs("alice", "alice123"))
        ' The site first reports a new message, and viewing the page marks it read, so the same
        ' check returns False afterwards.
        Assert.True(New ZenvidexMsg().CheckHasNewMsg())
        Dim html As String = Page("/listmessage.aspx")
        ' Splits the page at the two bold headings into system messages, non-system messages, and
        ' messages sent.
        Dim sections() As String = html.Split({"<b>非系统信息：</b>", "<b>我最近发出：</b>"}, StringSplitOptions.None)
        Assert.Contains("发送方：system", sections(0))
        Assert.Contains("你的回复很有用，谢谢。", sections(0))
        Assert.DoesNotContain("请注意发帖的版面。", sections(0))
        Assert.Contains("请注意发帖的版面。", sections(1))
        Assert.DoesNotContain("发送方：system", sections(1))
        Assert.Contains("接收方：bob", sections(2))

        Assert.False(New ZenvidexMsg().CheckHasNewMsg())
        ' Once read, the system section ends its table with the empty-list text.
        Assert.Contains("</table>没有任何信息。", Page("/listmessage.aspx").Split({"<b>非系统信息：</b>"}, StringSplitOptions.None)(0))
    End Sub

    <Fact>
    Public Sub MessagesGoToKnownUsersOnly()
        comm.Comm.SetDefuser(LoginAs("dave", "dave123"))
        ' PostMsg returns the site's answer as text: empty content, an unknown recipient and
        ' success each give their own message.
        Assert.Equal("请完整填写表单！", New ZenvidexMsg().PostMsg("carol", ""))
        Assert.Equal("无法给他发送短消息！", New ZenvidexMsg().PostMsg("nobody", "x"))
        Assert.Equal("已经成功发送短消息！", New ZenvidexMsg().PostMsg("carol", "你好，carol"))
        comm.Comm.SetDefuser(LoginAs("carol", "carol123"))
        ' The recipient, logged in next, finds the message in the inbox type with sender,
        ' recipient and content intact.
        Dim got As ArrayList = New ZenvidexMsg().GetNewMsg(ZenvidexMsg.msgType.infobox)
        Assert.Contains(got.Cast(Of Msg)(), Function(m) m.发送方 = "dave" AndAlso m.接受方 = "carol" AndAlso m.内容 = "你好，carol")
    End Sub
End Class
