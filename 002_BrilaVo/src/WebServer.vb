Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web.HttpUtility
Imports System.Text.RegularExpressions
Public Class WebServer
    Public HttpServer As New HttpListener

    ''' <summary>
    ''' Blocks for the life of the server. Each pass starts one asynchronous accept and waits until
    ''' a request arrives, not until ListenerCallback has finished, so the next accept can start
    ''' while earlier requests are still being handled. Any exception, including one from Start or
    ''' the prefix, ends the loop, and Main returns without reporting it.
    ''' </summary>
    Public Sub Main()
        Try
            HttpServer.Start()
            ' The prefix is built from the ServerPort setting; the "+" host matches requests sent
            ' to any host name on that port.
            HttpServer.Prefixes.Add("http://+:" & My.Settings.ServerPort & "/")
            ' Write failures, such as the browser closing the connection while a slow page is
            ' still being written, are ignored instead of thrown from the output stream.
            HttpServer.IgnoreWriteExceptions = True
            While True
                ' The listener is passed as the async state so that ListenerCallback can call
                ' EndGetContext on it without touching the field.
                Dim R As IAsyncResult = HttpServer.BeginGetContext(AddressOf ListenerCallback, HttpServer)
                R.AsyncWaitHandle.WaitOne()
            End While
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles one request. It first writes and flushes a loading banner, then routes on the
    ''' lowercased path to one of the Proc* builders, writes the resulting HTML, and finally hides
    ''' the banner with a script. Any path with no handler, and any handler that returns an empty
    ''' string, falls through to a "not implemented" page. There is no Catch here, so an exception
    ''' still runs the Finally cleanup and then leaves the callback.
    ''' </summary>
    Public Sub ListenerCallback(ByVal result As IAsyncResult)
        Dim listener As HttpListener = Nothing
        Dim context As HttpListenerContext = Nothing
        Dim request As HttpListenerRequest = Nothing
        Dim response As HttpListenerResponse = Nothing
        Dim output As System.IO.StreamWriter = Nothing
        Try
            listener = CType(result.AsyncState, HttpListener)
            context = listener.EndGetContext(result)
            response = context.Response
            request = context.Request
            ' The writer encodes in GB2312, the same charset that ProcBbsTip declares in its meta
            ' tag, so the Chinese text in the banner and templates is sent in that encoding.
            output = New System.IO.StreamWriter(response.OutputStream, System.Text.Encoding.GetEncoding("gb2312"))
            ' The loop runs from 0 to 20 inclusive, so 21 identical HTML comment lines go out
            ' before the banner.
            For a As Integer = 0 To 20
                output.WriteLine("<!--***************************************-->")
            Next
            ' The div with id SD holds the loading message. The script written after the content
            ' refers to it by that id to hide it.
            output.WriteLine("<div id=""SD""><br><br>")
            output.WriteLine("<center>数据加载中，请稍候...<br><br>")
            output.WriteLine("<marquee direction=right scrollamount=8 scrolldelay=50 style=""border:1px solid #666666;height:15px;width:300px;font-size:1px;""><span style=""height:15px;width:90px;background-color:#366BD4;filter:alpha(opacity=0,finishopacity=30,style=1)""></span><span style=""height:15px;width:90px;background-color:#366BD4;filter:alpha(opacity=0,finishopacity=30,style=1) fliph();""></span></marquee></center>")
            output.WriteLine("</div>")
            ' Flushing here sends the banner before the remote fetch starts, so the browser can
            ' show the loading message while the handler waits on the network.
            output.Flush()

            Dim html As String
            ' Lowercasing makes route matching case-insensitive. The handlers receive PathAndQuery
            ' instead, so the query string is forwarded as well.
            Dim path As String = request.Url.LocalPath.ToLower
            html = ""
            ' The path is matched exactly against the three list pages, which all go to
            ' ProcBbsList. The routing Ifs are independent, and the paths differ, so at most one
            ' of them sets html.
            If Array.IndexOf("/expert/forumslist.asp|/expert/forumlist.asp|/expert/member/myforum.asp".Split("|"c), path) > -1 Then
                html = ProcBbsList(request.Url.PathAndQuery)
            End If
            If "/expert/topicview1.asp" = path Then
                html = ProcBbsTip(request.Url.PathAndQuery)
            End If

            If "/listmessage.aspx" = path Then
                html = ProcMsg(request.Url.PathAndQuery)
            End If

            ' GET returns the reply form prefilled from the query string. Any other method
            ' forwards the request body to the remote reply endpoint.
            If "/replay.aspx" = path Then
                If request.HttpMethod = "GET" Then
                    ' The title is taken from RawUrl with a regex rather than from QueryString, so
                    ' the text between "title=" and the next "&" is still undecoded and goes
                    ' through comm.Comm.decode before HtmlEncode. For "?id=7&title=abc" the group
                    ' T is "abc".
                    html = My.Resources.replay.Replace("<%#tiptitle%>", HtmlEncode(comm.Comm.decode(comm.RegMatch.Match("[?&]title=(?<T>[^&]*)", request.RawUrl, "T"))))
                    html = html.Replace("<%#tipid%>", HtmlEncode(request.QueryString.Item("id")))
                    html = Signed(html)
                Else
                    Dim reader As StreamReader = Nothing
                    Dim post As String = ""
                    Try
                        ' The body is read using the encoding that the request declares. A read
                        ' error is swallowed, which leaves post empty, and the empty string is
                        ' still forwarded.
                        reader = New StreamReader(request.InputStream, request.ContentEncoding)
                        post = reader.ReadToEnd()
                    Catch ex As Exception
                    Finally
                        If reader IsNot Nothing Then
                            reader.Close()
                        End If
                    End Try
                    ' The referrer becomes the page that a successful reply sends the parent
                    ' window back to. The null-conditional operator passes Nothing when the
                    ' request has no Referer header.
                    html = ProcReplay(post, request.UrlReferrer?.ToString)
                End If
            End If
            ' Len returns 0 for Nothing as well as for "", so both give the fallback page.
            If Len(html) = 0 Then
                html = "<title>本功能还没有实现</title>本功能还没有实现！"
            End If
            output.WriteLine(html)
            output.WriteLine("<script>SD.style.display=""none"";SD.style.visibility=""hidden"";</script>")
        Finally
            ' The writer is closed before the response, so its buffered text is flushed into the
            ' output stream before response.Close ends the connection.
            If output IsNot Nothing Then
                output.Close()
            End If
            If context IsNot Nothing Then
                context = Nothing
            End If
            If request IsNot Nothing Then
                request = Nothing
            End If
            If response IsNot Nothing Then
                response.Close()
                response = Nothing
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Forwards the posted reply form unchanged to the remote reply page, using the shared login
    ''' cookie comm.Comm.CL. It then classifies the returned page by looking for known marker texts.
    ''' The login marker is checked first, then success, then the two rate-limit messages. Anything
    ''' else is reported as a failure, with the raw remote page appended.
    ''' </summary>
    Private Function ProcReplay(ByVal post As String, ByVal strRef As String) As String
        Dim html As String = ""
        Dim p As New comm.HttpProc("http://community.zenvidex.net/Expert/reply.asp", post)
        p.cookiePost = comm.Comm.CL
        html = p.Proc
        p = Nothing
        ' This is the same login-page marker that ProcBbsList checks. It means the cookie was
        ' missing or rejected, so a short notice is returned instead of the remote login page.
        If html.IndexOf("ZENVIDEX 用户登录") > 0 Then
            Return "<title>使用该功能前请登录</title><tr><td colspan=""5""><center><font color=red>你还没有登录！！</font></center></td></tr>"
        End If
        If html.IndexOf("正在生成静态页面") > 0 Then
            ' On success, the script shows an alert and reloads the parent window at the referrer.
            ' JavaScriptStringEncode keeps quotes in the URL from ending the single-quoted literal
            ' early.
            html = "<script>alert('回复成功！');window.parent.location.href='" & JavaScriptStringEncode(strRef) & "';</script>"
        ElseIf html.IndexOf("连续的回复不能超过3次") > 0 Then
            html = "连续的回复不能超过3次"
        ElseIf html.IndexOf("你回复太快了") > 0 Then
            html = "你回复太快了"
        Else
            html = "发表失败，请抓图发送到feedback@mail.example：" & html
        End If
        Return html
    End Function
    ''' <summary>
    ''' Shows one topic with its replies. It prefixes the remote base address to the local path and
    ''' query, fetches the page with the login cookie, and parses the response as XML into a
    ''' ZENVIDEX_XML_TIPS. It then fills the Issue template once and the Replys template once per
    ''' reply. The page ends with either the reply form or a login notice.
    ''' </summary>
    Private Function ProcBbsTip(ByVal url As String) As String
        url = comm.Comm.ZENVIDEX_COMINITY_URL & url
        ' The whole remote URL is lowercased, including the values in its query string.
        url = url.ToLower
        Dim html As String = ""
        Dim p As New comm.HttpProc(url)
        p.cookiePost = comm.Comm.CL
        html = p.Proc()
        p = Nothing
        ' An empty fetch returns "", which makes ListenerCallback show its fallback page.
        If Len(html) = 0 Then
            Return ""
        End If
        Dim doc As New Xml.XmlDocument
        Dim tips As New ZENVIDEX_XML_TIPS
        Dim sb As New Text.StringBuilder
        ' If the XML cannot be parsed or mapped, the exception text is placed at the top of the
        ' output and rendering continues with whatever tips holds.
        Try
            doc.LoadXml(html)
            tips.CreateXmlTips(doc)
        Catch ex As Exception
            sb.Append(ex.ToString)
        End Try
        sb.Append("<html><head><meta http-equiv=""content-type"" content=""text/html; charset=gb2312""><head><body>")
        Dim b As String = ""
        b = My.Resources.Issue
        ' Font name and size are fixed values here rather than taken from configuration, and each
        ' template sets them separately.
        b = b.Replace("<%#comm.config.LbFontName%>", "宋体")
        b = b.Replace("<%#comm.config.LbFontSize%>", "12")
        ' The topic name fills two slots: one through comm.Comm.html for display and one through
        ' comm.Comm.encode for the TopicName2 placeholder.
        b = b.Replace("<%#XML.Issue.TopicName%>", comm.Comm.html(tips.Issue.TopicName))
        b = b.Replace("<%#XML.Issue.TopicName2%>", comm.Comm.encode(tips.Issue.TopicName))

        b = b.Replace("<%#XML.Issue.TopicId%>", tips.Issue.TopicId)

        b = b.Replace("<%#XML.Issue.PostUserName%>", tips.Issue.PostUserName)
        b = b.Replace("<%#XML.Issue.PostUserNickName%>", comm.Comm.html(tips.Issue.PostUserNickName))
        b = b.Replace("<%#XML.Issue.ranknum%>", tips.Issue.ranknum)
        b = b.Replace("<%#XML.Issue.credit%>", tips.Issue.credit)
        b = b.Replace("<%#XML.Issue.RoomName%>", tips.Issue.RoomName)
        b = b.Replace("<%#XML.Issue.Point%>", tips.Issue.Point.ToString())
        b = b.Replace("<%#XML.Issue.ReplyNum%>", tips.Issue.ReplyNum.ToString())
        b = b.Replace("<%#XML.Issue.PostDateTime%>", tips.Issue.PostDateTime.ToString())
        b = b.Replace("<%#XML.Issue.Content%>", comm.Comm.html(tips.Issue.Content))
        sb.Append(b)
        ' Each reply gets a fresh copy of the Replys resource, because the Replace calls work on b
        ' and would otherwise find no placeholders on the second reply.
        If tips.Replys.Count > 0 Then
            For Each item As C_ZENVIDEX In tips.Replys
                b = My.Resources.Replys
                b = b.Replace("<%#PostUserName%>", item.PostUserName)
                b = b.Replace("<%#PostUserNickName%>", comm.Comm.html(item.PostUserNickName))
                b = b.Replace("<%#rank%>", item.rank)
                b = b.Replace("<%#ranknum%>", item.ranknum)
                b = b.Replace("<%#credit%>", item.credit)
                b = b.Replace("<%#PostDateTime%>", item.PostDateTime.ToString())
                b = b.Replace("<%#Point%>", item.Point.ToString())
                b = b.Replace("<%#Content%>", comm.Comm.html(item.Content))
                b = b.Replace("<%#comm.config.LbFontName%>", "宋体")
                b = b.Replace("<%#comm.config.LbFontSize%>", "12")

                sb.Append(b)
            Next
        Else
            sb.Append(My.Resources.noReplays)
        End If
        sb.Append("<a name=""R""></a>")
        ' If no login cookie is held, a notice replaces the reply form. Otherwise the same replay
        ' template used by GET /replay.aspx is filled with this topic's id and title and passed
        ' through Signed.
        If comm.Comm.CL Is Nothing Then
            sb.Append("<table><tr><td colspan=""5""><center><font color=red>你还没有登录！！</font></center></td></tr></table>")
        Else
            b = My.Resources.replay
            b = b.Replace("<%#tipid%>", tips.Issue.TopicId)
            b = b.Replace("<%#tiptitle%>", tips.Issue.TopicName)
            sb.Append(Signed(b))
        End If
        sb.Append("</body></html>")
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' The reply form b with the saved signature, shown and ticked when UseSigning is set.
    ''' </summary>
    Private Function Signed(ByVal b As String) As String
        ' The signature text is filled in regardless of UseSigning. Only the display value and the
        ' checkbox state depend on the setting.
        b = b.Replace("<%#SIGNING%>", My.Settings.Signing)
        If My.Settings.UseSigning Then
            b = b.Replace("<%#checked%>", "block")
            b = b.Replace("<%#checked1%>", "checked")
        Else
            b = b.Replace("<%#checked%>", "none")
            b = b.Replace("<%#checked1%>", "")
        End If
        Return b
    End Function
    ''' <summary>
    ''' Appends one fixed-width, 630-pixel table per message, showing sender, receiver, time and
    ''' content. All fields are inserted as they come from Msg, with no encoding. An empty list
    ''' appends a single "no messages" line instead. Every element is cast to Msg, so any other
    ''' element type throws.
    ''' </summary>
    Private Sub Msg2Html(ByRef sb As StringBuilder, ByVal a As ArrayList)
        If a.Count > 0 Then
            For Each item As Msg In a
                sb.Append("<table border=""1"" cellpadding=""0"" cellspacing=""0"" style=""border-collapse: collapse;table-layout:fixed;word-break:break-all;word-wrap:break-word;"" bordercolor=""#111111"" width=""630"">")
                sb.Append("  <tr>")
                sb.Append("    <td width=""33%"">发送方：" & item.发送方 & "</td>")
                sb.Append("   <td width=""33%"">接收方：" & item.接受方 & "</td>")
                sb.Append("   <td width=""34%"">时间：" & item.发送时间 & "</td>")
                sb.Append("  </tr>")
                sb.Append("  <tr>")
                sb.Append("    <td width=""100%"" colspan=""3"">" & item.内容 & "</td>")
                sb.Append("  </tr>")
                sb.Append("</table>")
                sb.Append("<br>")
            Next
        Else
            sb.Append("没有任何信息。")
        End If
    End Sub
    ''' <summary>
    ''' Builds the message page in a fixed order: new messages, then non-system messages, then
    ''' recently sent messages. Each section has a header table whose anchors let the reader jump
    ''' between sections. After the new messages are rendered, their ids are sent to the remote
    ''' read-finish page, which happens before the other two lists are fetched.
    ''' </summary>
    Private Function ProcMsg(ByVal url As String) As String
        Dim cm As New ZenvidexMsg
        Dim sb As New StringBuilder
        sb.Append("<title>短消息</title>")
        sb.Append("<style type=""text/css"">FONT,TD,TR,TABLE,DIV,FORM,BODY { FONT-SIZE: 12px;  LINE-HEIGHT: 19px; FONT-FAMILY: ""宋体""; TEXT-DECORATION: none }</style>")
        sb.Append("<table border=""1"" cellpadding=""0"" cellspacing=""0"" style=""border-collapse: collapse"" bordercolor=""#808080"" width=""630"" id=""AutoNumber2"" bgcolor=""#008080""><tr><td width=""100%""><font color=""#FFFFFF""><b>新消息：</b></font><a name=""newMessage""><font color=""#FFFFFF""><a href=""#noSystemMessage""><font color=""#FFFFFF"">非系统消息<font></a> <a href=""#MyRecentlyPostMessage""><font color=""#FFFFFF"">我最近的消息<font></a> <a href=""#newMessage""><font color=""#FFFFFF"">新消息<font></a></td></tr></table>")
        Dim newmsg As ArrayList = cm.GetNewMsg(msgType.newMessage)
        Msg2Html(sb, newmsg)
        sb.Append("<br>")
        sb.Append("<br>")
        sb.Append("<br>")
        Dim ReadMsg As String = "http://message.zenvidex.net/ReadMessageFinish.aspx?id="
        ' The ids of the new messages are joined with commas; for ids 12 and 15 the query becomes
        ' "id=12,15". With no new messages, the request still goes out with an empty id.
        For Each item As Msg In newmsg
            ReadMsg &= item.编号 & ","
        Next
        ' This removes the trailing comma left by the loop; the check also avoids trimming the "="
        ' when no ids were added.
        If ReadMsg.EndsWith(",") Then
            ReadMsg = ReadMsg.Substring(0, ReadMsg.Length - 1)
        End If
        ' The read-finish request is sent with the login cookie, and its response is not used.
        Dim p As New comm.HttpProc(ReadMsg, comm.Comm.CL)
        p.Proc()
        sb.Append("<table border=""1"" cellpadding=""0"" cellspacing=""0"" style=""border-collapse: collapse"" bordercolor=""#808080"" width=""630"" id=""AutoNumber2"" bgcolor=""#008080""><tr><td width=""100%""><font color=""#FFFFFF""><b>非系统信息：</b></font><a name=""noSystemMessage""><font color=""#FFFFFF""><a href=""#noSystemMessage""><font color=""#FFFFFF"">非系统消息<font></a> <a href=""#MyRecentlyPostMessage""><font color=""#FFFFFF"">我最近的消息<font></a> <a href=""#newMessage""><font color=""#FFFFFF"">新消息<font></a><font></td></tr></table>")
        newmsg = cm.GetNewMsg(msgType.noSystemMessage)
        Msg2Html(sb, newmsg)
        sb.Append("<br>")
        sb.Append("<br>")
        sb.Append("<br>")
        sb.Append("<table border=""1"" cellpadding=""0"" cellspacing=""0"" style=""border-collapse: collapse"" bordercolor=""#808080"" width=""630"" id=""AutoNumber2"" bgcolor=""#008080""><tr><td width=""100%""><font color=""#FFFFFF""><b>我最近发出：</b></font><a name=""MyRecentlyPostMessage""><a href=""#noSystemMessage""><font color=""#FFFFFF"">非系统消息<font></a> <a href=""#MyRecentlyPostMessage""><font color=""#FFFFFF"">我最近的消息<font></a> <a href=""#newMessage""><font color=""#FFFFFF"">新消息<font></a></td></tr></table>")
        newmsg = cm.GetNewMsg(msgType.MyRecentlyPostMessage)
        Msg2Html(sb, newmsg)
        sb.Append("<br>")
        sb.Append("<br>")
        sb.Append("<br>")
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Rebuilds one of the three forum list pages from the remote HTML. It picks a title pattern by
    ''' page type, then writes the heading, moderators, page navigation, filter links and one table
    ''' row per topic, all using regexes on the fetched text. When no title pattern applies, it
    ''' returns "", which leads to the fallback page.
    ''' </summary>
    Private Function ProcBbsList(ByVal url As String) As String
        url = comm.Comm.ZENVIDEX_COMINITY_URL & url
        url = url.ToLower
        ' pageUri keeps the lowercased remote address so that its path and query can be reused in
        ' the refresh and type-switch links.
        Dim pageUri As New Uri(url)
        Dim html As String = ""
        Dim p As New comm.HttpProc(url)
        p.cookiePost = comm.Comm.CL
        html = p.Proc
        p = Nothing
        If Len(html) = 0 Then Return ""
        ' IndexOf > 0 detects the remote login page, which is returned whenever the cookie is
        ' missing or rejected.
        If html.IndexOf("ZENVIDEX 用户登录") > 0 Then
            Return "<title>使用该功能前请登录</title><tr><td colspan=""5""><center><font color=red>你还没有登录！！</font></center></td></tr>"
        End If
        Dim key As String = ""
        Dim sb As New StringBuilder
        Dim listUrl As String
        ' The three checks test lowercased names that do not contain one another, so at most one
        ' of them sets the title pattern.
        If url.IndexOf("forumslist.asp") > 0 Then
            key = "<tr bgcolor=""#ffffff"" ><td colspan=""2"">&nbsp;&nbsp;<font color=""red"" size=""3"">(?<TITLE>.*?)</font></td></tr>"
        End If
        If url.IndexOf("forumlist.asp") > 0 Then
            key = "<tr bgcolor=""#ffffff""><td colspan=""2"">&nbsp;&nbsp;<font size=3 color=red><b>(?<TITLE>.*?)</b></font>&nbsp;\((?<TYPE>.*?)\)</td></tr>"
        End If
        If url.IndexOf("myforum.asp") > 0 Then
            key = "<tr bgcolor=""#ffffff"" ><td>&nbsp;&nbsp;<b>(?<TITLE>.*?)</b>.*?</td></tr>"
        End If
        Dim iCurPageIndex As Integer
        Dim iPages As Integer
        Dim mc As MatchCollection
        Dim m As Match
        If Len(key) > 0 Then
            ' The title regex is run twice: once for the browser title and once for the red
            ' heading.
            sb.AppendLine("<title>" & comm.RegMatch.Match(key, html, "TITLE") & "</title>")
            sb.AppendLine("<table style=""font-family: 宋体; font-size: 9pt;"" width=""100%"" cellspacing=""0"" cellpadding=""0""")
            sb.AppendLine("    style=""border-collapse: collapse"" bordercolor=""#111111"">")
            sb.AppendLine("    <tr><td colspan=""5""> 当前：<font size=""+2"" color=""red""><b><i>〓")

            sb.AppendLine(comm.RegMatch.Match(key, html, "TITLE"))
            sb.AppendLine("</i></b></font>&nbsp;")
            ' Here \1 refers to BBSADMIN, the only group in the pattern, so a link matches only
            ' when its text equals the name in its address. Each name is followed by a "、"
            ' separator.
            If url.IndexOf("forumlist") > 0 Then
                key = "<a href=""/Message_Board/Send.asp\?sendto=(?<BBSADMIN>.*?)"">\1</a>"

            Else
                key = "<a href=""http://message.zenvidex.net/SendMessage\.aspx\?To=(?<BBSADMIN>.*?)"">\1</a>"

            End If
            mc = comm.RegMatch.Matches(key, html)
            If mc.Count > 0 Then
                sb.AppendLine("斑竹：")
                For Each m In comm.RegMatch.Matches(key, html)
                    sb.AppendLine(m.Result("${BBSADMIN}") & "、")
                Next
            ElseIf url.IndexOf("myforum.asp") < 0 Then
                sb.AppendLine("该版本暂无斑竹！")

            End If
            sb.AppendLine("</td></tr>")
            sb.AppendLine("   <tr><td colspan=""5"">")
            ' The current page number is the first number shown in red font; the regex result is
            ' converted to Integer.
            key = "<font color=red>(?<ID>\d+)</font>"
            iCurPageIndex = comm.RegMatch.Match(key, html, "ID")
            iPages = 0
            key = "<a href='(?<URL>.*?)'>(?<PAGE>\d+)</a>"
            mc = comm.RegMatch.Matches(key, html)
            Dim i As Integer = 0
            If mc.Count > 0 Then
                ' The current page appears as red text rather than a link. Halving the link count
                ' gives iPages, the number of other pages, so the total is iPages + 1. Because "/"
                ' produces a Double and the Integer conversion rounds halves to even, 6 links give
                ' 3, 5 give 2 and 7 give 4.
                iPages = mc.Count / 2
                sb.AppendLine("分页导航：")
                ' i runs from 0 to iPages inclusive. It inserts the red current number at position
                ' iCurPageIndex - 1 and writes link i only while i < iPages. With 4 pages and
                ' current page 2, this writes: link 0 (page 1), red 2, link 1 (page 3), link 2
                ' (page 4).
                While i <= iPages

                    If i + 1 = iCurPageIndex Then
                        sb.AppendLine("<font color=""red"">" & iCurPageIndex & "</font>")
                    End If
                    If i <> iPages Then
                        sb.AppendLine(mc.Item(i).Value)
                    End If
                    i += 1
                End While

                If iCurPageIndex > 1 Then
                    sb.Append("[<a  href=""" & mc.Item(0).Result("${URL}") & """>首页</a> ")

                Else
                    sb.Append("[首页 ")
                End If
                If iCurPageIndex > 1 Then
                    ' Links are listed with the current page left out, so in the example above the
                    ' previous page is item 0 (page 1), the next page is item 1 (page 3), and the
                    ' last page is item iPages - 1 = 2 (page 4).
                    sb.Append("<a  href=""" & mc.Item(iCurPageIndex - 2).Result("${URL}") & """>上一页</a> ")
                Else
                    sb.Append("上一页 ")
                End If
                If iCurPageIndex < iPages + 1 Then
                    sb.Append("<a  href=""" & mc.Item(iCurPageIndex - 1).Result("${URL}") & """>下一页</a> ")
                Else
                    sb.Append("下一页 ")
                End If
                If iCurPageIndex < iPages + 1 Then
                    sb.Append("<a  href=""" & mc.Item(iPages - 1).Result("${URL}") & """>末页</a>]")
                Else
                    sb.Append("末页]")
                End If
            ElseIf iCurPageIndex > 0 Then
                sb.AppendLine("获取分页错误")
            Else
                sb.AppendLine("")
            End If
            sb.Append(" [<a  href=""" & pageUri.PathAndQuery & """>刷新</a>]")
            sb.Append(" [<a  href=""http://exit.aspx/"">关闭</a>]")
            sb.AppendLine("</td><tr>")
            sb.AppendLine("    <tr>")
            sb.AppendLine("        <td>")
            sb.AppendLine("            <font color=""#0099CC""><b>问题</b></font>")
            ' On myforum pages, the active typenum tab is written as plain text. Each other tab
            ' links to the current address with its typenum value replaced; from typenum=2, the
            ' first link swaps in typenum=1. The checks work on the URL lowercased earlier, so
            ' "TypeNum" in the original address still matches.
            If url.IndexOf("myforum.asp") > 0 Then
                listUrl = pageUri.PathAndQuery.ToLower
                sb.Append("<font color=""#0099CC""><b>【</b></font>")
                If url.IndexOf("typenum=1") > 0 Then
                    sb.Append("参于的问题 ")
                Else
                    sb.Append("<a href='" & listUrl.Replace("typenum=2", "typenum=1").Replace("typenum=3", "typenum=1") & "'>参于的问题</a> ")
                End If

                If url.IndexOf("typenum=2") > 0 Then
                    sb.Append("我的问题 ")
                Else
                    sb.Append("<a href='" & listUrl.Replace("typenum=1", "typenum=2").Replace("typenum=3", "typenum=2") & "'>我的问题</a> ")
                End If

                If url.IndexOf("typenum=3") > 0 Then
                    sb.Append("得分的问题")
                Else
                    sb.Append("<a href='" & listUrl.Replace("typenum=1", "typenum=3").Replace("typenum=2", "typenum=3") & "'>得分的问题</a>")
                End If
                sb.Append("<font color=""#0099CC""><b>】</b>&nbsp;</font>")
            ElseIf url.IndexOf("forumslist.asp") > 0 Then
                sb.AppendLine("&nbsp;<font color=""#0099CC""><b>【</b></font>")
                sb.Append("<a href='/Expert/member/MyForum.asp?typenum=1'>我的问题</a> ")
                sb.Append("<a href='/Expert/member/MyForum.asp?typenum=2'>参于的问题</a> ")
                sb.Append("<a href='/Expert/member/MyForum.asp?typenum=3'>得分的问题</a>")
                sb.Append("<font color=""#0099CC""><b>】</b>&nbsp;</font>")
            End If

            ' These links appear only when "smallclassid=" occurs at least three times in the
            ' page; the first id found is used in all three links.
            If url.IndexOf("forumlist.asp") > 0 Then
                mc = comm.RegMatch.Matches("smallclassid=(?<ID>\d+)", html)
                If mc.Count >= 3 Then
                    sb.Append("<font color=""#0099CC""><b>【</b></font>")
                    sb.Append("<a href='/Expert/member/myforum.asp?TypeNum=1&smallclassid=" & mc.Item(0).Result("${ID}") & "'>我的问题</a> ")
                    sb.Append("<a href='/Expert/member/myforum.asp?TypeNum=2&smallclassid=" & mc.Item(0).Result("${ID}") & "'>参于的问题</a> ")
                    sb.Append("<a href='/Expert/member/myforum.asp?TypeNum=3&smallclassid=" & mc.Item(0).Result("${ID}") & "'>得分的问题</a> ")
                    sb.Append("<font color=""#0099CC""><b>】</b></font>")
                End If
            End If
            ' The resolved, unresolved and featured tabs need at least two room links. The first
            ' Roomid found is used in every tab. The pattern is matched against the fetched HTML,
            ' which is not lowercased, so letter case must agree.
            mc = comm.RegMatch.Matches("/Expert/ForumList.asp\?typenum=(?<TYPE>\d+)&Roomid=(?<ID>\d+)", html)
            If mc.Count >= 2 Then
                sb.Append("<font color=""#0099CC""><b>【</b></font>")
                If comm.RegMatch.Match("typenum=2&Roomid=", html) Then
                    sb.Append("<a href='/Expert/ForumList.asp?typenum=2&Roomid=" & mc.Item(0).Result("${ID}") & "'>已解决</a> ")
                Else
                    sb.Append("已解决 ")
                End If
                If comm.RegMatch.Match("typenum=1&Roomid=", html) Then
                    sb.Append("<a href='/Expert/ForumList.asp?typenum=1&Roomid=" & mc.Item(0).Result("${ID}") & "'>未解决</a> ")
                Else
                    sb.Append("未解决 ")
                End If
                If comm.RegMatch.Match("typenum=3&Roomid=", html) Then
                    sb.Append("<a href='/Expert/ForumList.asp?typenum=3&Roomid=" & mc.Item(0).Result("${ID}") & "'>精华</a>")
                Else
                    sb.Append("精华")
                End If
                sb.Append("<font color=""#0099CC""><b>】</b></font>")
            End If
            sb.AppendLine("        </td>")
            sb.AppendLine("        <td align=""right"">")
            sb.AppendLine("           <font color=""#0099CC""><b>作者</b></font></td>")
            sb.AppendLine("        <td align=""right"" width=""30"">")
            sb.AppendLine("            <font color=""#0099CC""><b>分数</b></font></td>")
            sb.AppendLine("        <td align=""right"" width=""30"">")
            sb.AppendLine("            <font color=""#0099CC""><b>回复</b></font></td>")
            sb.AppendLine("        <td align=""right"" width=""80"">")
            sb.AppendLine("            <font color=""#0099CC""><b>时间</b></font></td>")
            sb.AppendLine("    </tr>")
            sb.AppendLine("    <tr>")
            sb.AppendLine("        <td colspan=""5"" height=""2"" bgcolor=""#0099CC"">")
            sb.AppendLine("        </td>")
            sb.AppendLine("    </tr>")
            ' List pages spread each row's cells over CRLF-separated lines. The myforum pattern
            ' below expects single-quoted attributes on one line, with the author in full-width
            ' parentheses after the title. Both define the same groups, and the row loop uses all
            ' of them.
            key = "<td class=""WithBreaks"">\r\n(?<S>.*?)\r\n<a href=[""|']/Expert/TopicView[\d*].asp\?id=(?<ID>\d+)[""|'] target=[""|']_blank[""|']>(?<TITLE>.*?)</a>\r\n</td>\r\n<td align=""right"">(?<AUTHOR>.*?)</td>\r\n<td width=""30"" align=""right"">(?<MARK>\d+)</td>\r\n<td width=""30"" align=""right"">(?<REVIEWCOUNT>\d+)</td>\r\n<td width=""80"" align=""right"">(?<TIME>[\d+\-\d+ \r\n  \d+:\r\n  \d+]+)</td>"

            If url.IndexOf("myforum.asp") > 0 Then
                key = "<td class='WithBreaks'>(?<S>.*?)<a href='/Expert/TopicView.asp\?id=(?<ID>\d+)' target='_blank'>(?<TITLE>.*?)</a>（(?<AUTHOR>.*?)）</td><td width='30' align='right'>(?<MARK>\d+)</td><td width='30' align='right'>(?<REVIEWCOUNT>\d+)</td><td width='80' align='right'>(?<TIME>.*?)</td>"

            End If
            mc = comm.RegMatch.Matches(key, html)
            ' Even rows, starting at 0, get a grey background. Each topic link is rewritten to the
            ' local /Expert/TopicView1.asp address, which routes back through ListenerCallback to
            ' ProcBbsTip. The S group is placed in front of the title.
            If mc.Count > 0 Then
                For i = 0 To mc.Count - 1
                    sb.AppendLine("    <tr height=""22""")
                    If i Mod 2 = 0 Then
                        sb.AppendLine(" bgcolor=""#dddddd"" ")
                    End If
                    sb.AppendLine(">")
                    sb.AppendLine("        <td>")
                    sb.AppendLine("            <a href=""/Expert/TopicView1.asp?id=" & mc.Item(i).Result("${ID}") & """>" & mc.Item(i).Result("${S}") & mc.Item(i).Result("${TITLE}") & "</a>")
                    sb.AppendLine("        </td>")
                    sb.AppendLine("        <td align=""right"">")
                    sb.AppendLine("            " & mc.Item(i).Result("${AUTHOR}") & "")
                    sb.AppendLine("        </td>")
                    sb.AppendLine("        <td align=""right"" width=""30"">")
                    sb.AppendLine("            " & mc.Item(i).Result("${MARK}") & "")
                    sb.AppendLine("        </td>")
                    sb.AppendLine("        <td align=""right"" width=""30"">")
                    sb.AppendLine("            " & mc.Item(i).Result("${REVIEWCOUNT}") & "")
                    sb.AppendLine("        </td>")
                    sb.AppendLine("        <td align=""right"" width=""80"">")
                    sb.AppendLine("            " & mc.Item(i).Result("${TIME}") & "")
                    sb.AppendLine("        </td>")
                    sb.AppendLine("    </tr>")

                Next
                sb.AppendLine("")
            Else
                sb.AppendLine("<tr><td colspan=""5""><center><font color=red>没有满足条件的记录！！</font></center></td></tr>")
            End If

        End If
        html = sb.ToString
        sb = Nothing
        Return html

    End Function

End Class
