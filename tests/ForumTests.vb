Imports System.Threading
Imports System.Web
Imports BrilaVo

''' <summary>
''' The PageServer fixture runs the program's page server once for the class; every page below is
''' fetched from it over HTTP.
''' </summary>
Public Class ForumTests
    Implements IClassFixture(Of PageServer)

    <Fact>
    Public Sub TopicListShowsTitleModeratorsAndPageLinks()
        ' SetDefuser installs the logged-in user's cookies for the pages fetched next; setting
        ' comm.Comm.CL to Nothing later acts as logging out.
        comm.Comm.SetDefuser(LoginAs("alice", "alice123"))
        Dim html As String = Page("/expert/forumlist.asp?typenum=1&roomid=11&page=2")
        Assert.Contains("<title>VB</title>", html)
        Assert.Contains("本功能还没有实现", Page("/"))
        ' Each moderator is expected on its own line and followed by the list separator, the last
        ' one included.
        Assert.Contains("斑竹：" & Environment.NewLine & "carol、" & Environment.NewLine & "dave、", html)
        ' On page 2, first and previous both point to page 1 and next and last both to page 3, so
        ' this room's list has three pages.
        Assert.Contains("<a  href=""/Expert/ForumList.asp?typenum=1&roomid=11&page=1"">首页</a>", html)
        Assert.Contains("<a  href=""/Expert/ForumList.asp?typenum=1&roomid=11&page=1"">上一页</a>", html)
        Assert.Contains("<a  href=""/Expert/ForumList.asp?typenum=1&roomid=11&page=3"">下一页</a>", html)
        Assert.Contains("<a  href=""/Expert/ForumList.asp?typenum=1&roomid=11&page=3"">末页</a>", html)
        ' The view being shown (typenum=1) appears as plain text, while the other view is the only
        ' link.
        Assert.Contains("<a href='/Expert/ForumList.asp?typenum=2&Roomid=11'>已解决</a> 未解决 ", html)
        Assert.Contains("<a href=""/Expert/TopicView1.asp?id=4"">HttpWebRequest怎样带Cookie</a>", html)
        ' Topic 5 belongs to another page of the list, so paging must leave it out of page 2.
        Assert.DoesNotContain("id=5""", html)

        html = Page("/expert/forumlist.asp?typenum=1&roomid=11&page=3")
        ' On the last page, next and last are plain text with no link.
        Assert.Contains("下一页 末页]", html)
        Assert.Contains("<title>.NET技术</title>", Page("/expert/forumslist.asp?classid=10"))
        html = Page("/expert/member/myforum.asp?typenum=2")
        Assert.Contains("<title>参与的问题</title>", html)
        Assert.Contains("TreeView怎样动态加载子节点？", html)

        ' With no cookies left, member pages answer with the not-logged-in text instead of the
        ' user's data.
        comm.Comm.CL = Nothing
        Assert.Contains("你还没有登录！！", Page("/expert/member/myforum.asp?typenum=1"))
    End Sub

    <Fact>
    Public Sub TopicShowsQuestionRepliesAndReplyForm()
        comm.Comm.SetDefuser(LoginAs("alice", "alice123"))
        Dim html As String = Page("/expert/topicview1.asp?id=3")
        Assert.Contains("My.Settings保存在哪里？", html)
        Assert.Contains("用户设置保存以后去了哪个文件？", html)
        Assert.Contains("在用户目录下的user.config里。", html)
        Assert.Contains("<a href=""http://message.zenvidex.net/SendMessage.aspx?To=carol"">carol</a>", html)
        Assert.Contains("<input type=""hidden"" name=""TopicID"" value=""3"">", html)
        Assert.Contains("该问题还没有回复。", Page("/expert/topicview1.asp?id=11"))

        comm.Comm.CL = Nothing
        Assert.Contains("你还没有登录！！", Page("/expert/topicview1.asp?id=3"))
        ' The reply page reads the title from the query, encoded with comm.Comm.encode, and must
        ' leave no data-binding marker "<%#" unexpanded.
        html = Page("/replay.aspx?id=3&title=" & comm.Comm.encode("My.Settings保存在哪里？"))
        Assert.Contains("回复：My.Settings保存在哪里？", html)
        Assert.Contains("name=""TopicID"" value=""3""", html)
        Assert.DoesNotContain("<%#", html)
    End Sub

    <Fact>
    Public Sub SignatureIsSavedAndCarriedByTheReplyForm()
        ' Appending the current ticks makes the signature differ on every run, so a value saved by
        ' an earlier run cannot pass the check.
        Dim signing As String = "——爱丽丝" & Date.Now.Ticks
        Dim s As New frmSigning
        s.tb_signing.Text = signing
        s.cb_defalut.Checked = True
        ' The timer closes whatever form is last open 200 ms later, so a window left open while
        ' the click handler runs does not block the test.
        Dim t As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub() Application.OpenForms.Cast(Of Form)().Last().Close()
        t.Start()
        ' The OK handler is private, so it is called through reflection with the OK button as
        ' sender.
        GetType(frmSigning).GetMethod("b_Ok_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s, {s.b_Ok, EventArgs.Empty})
        t.Dispose()
        ' Reload reads the settings back from storage, so the assertion sees what was saved and
        ' not only the value in memory.
        BrilaVo.My.MySettings.Default.Reload()
        Assert.Equal(signing, BrilaVo.My.MySettings.Default.Signing)
        comm.Comm.SetDefuser(LoginAs("alice", "alice123"))
        Dim html As String = Page("/expert/topicview1.asp?id=3")
        ' The saved signature is expected in the reply form, shown with display:block, and the
        ' UseSigning box is expected checked because cb_defalut was ticked.
        Assert.Contains("<div id=""signing"" style=""display:block"">" & signing & "</div>", html)
        Assert.Contains("id=""UseSigning"" checked", html)
    End Sub

    ''' <summary>
    ''' Posts a reply for topic id with the topic page as Referer and returns the response text; the
    ''' content is encoded with comm.Comm.encode before it goes into the form body.
    ''' </summary>
    Private Shared Function Reply(ByVal id As Integer, ByVal content As String) As String
        Dim p As New comm.HttpProc(PageUrl & "/replay.aspx", "TopicID=" & id & "&Content=" & comm.Comm.encode(content))
        p.strRefUrl = PageUrl & "/expert/topicview1.asp?id=" & id
        Return p.Proc()
    End Function

    <Fact>
    Public Sub ReplyIsPostedThenRefusedTooFastAndFourthInARow()
        comm.Comm.CL = Nothing
        Assert.Contains("你还没有登录！！", Reply(1, "未登录的回复"))
        ' The same refusal comes without a Referer, so the login check does not depend on it.
        Assert.Contains("你还没有登录！！", New comm.HttpProc(PageUrl & "/replay.aspx", "TopicID=1&Content=x").Proc())

        comm.Comm.SetDefuser(LoginAs("alice", "alice123"))
        ' A successful post answers with a script that shows an alert and sends the parent window
        ' back to the topic page.
        Assert.Contains("alert('回复成功！');window.parent.location.href='" & PageUrl & "/expert/topicview1.asp?id=1'", Reply(1, "第三次回复"))
        Assert.Contains("第三次回复", Page("/expert/topicview1.asp?id=1"))
        ' Posting again right away is refused by the speed rule.
        Assert.Contains("你回复太快了", Reply(1, "太快"))
        ' Waiting one second longer than the site's ReplyInterval clears the speed rule, so the
        ' next refusal can only come from the limit on consecutive replies.
        Thread.Sleep((ZenvidexServer.Site.ReplyInterval + 1) * 1000)
        Assert.Contains("连续的回复不能超过3次", Reply(1, "第四次回复"))
    End Sub
End Class
