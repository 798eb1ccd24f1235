' Stand-in for the site's three hosts (passport., community. and message.zenvidex.net), which no
' machine here reaches: one HttpListener on the port it is given, reached by the program through
' http_proxy (Request.Url.Host names the host asked for). Its data comes from data.xml beside it;
' logins, replies, sent and read messages are kept while it runs. Passport and community answer in
' GB2312, message and /logo/logo.aspx in UTF-8. The sign-in part (passport) is a plain stand-in: a
' code per session, and login cookies it then knows as that user's.
'   mono ZenvidexServer.exe [PORT]
Imports System.Drawing
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Web

Public Class Site
    Private Shared ReadOnly GB As Encoding = Encoding.GetEncoding("GB2312")
    Private Const PageSize As Integer = 3
    ''' <summary>Seconds that must pass between two replies of one user.</summary>
    Public Const ReplyInterval As Integer = 3
    Private Const LoginPage As String = "<html><head><title>ZENVIDEX 用户登录</title></head><body>请先登录。</body></html>"

    Public ReadOnly Data As XElement
    Public ReadOnly Listener As New HttpListener
    ''' <summary>The code of the last image given to each session.</summary>
    Public ReadOnly Codes As New Dictionary(Of String, String)
    Private ReadOnly Logins As New Dictionary(Of String, XElement)
    Private ReadOnly Failures As New Dictionary(Of String, Integer)
    Private ReadOnly LastReply As New Dictionary(Of String, DateTime)
    Private ReadOnly Rnd As New Random

    Public Shared Sub Main(ByVal args() As String)
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 18090)
        Call New Site(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml")).Start(port)
        Console.WriteLine("ZenvidexServer: port " & port)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub New(ByVal dataFile As String)
        Data = XElement.Load(dataFile)
    End Sub

    Public Sub Start(ByVal port As Integer)
        Listener.Start()
        Listener.Prefixes.Add("http://+:" & port & "/")
        Call New Thread(AddressOf Serve) With {.IsBackground = True}.Start()
    End Sub

    Private Sub Serve()
        While Listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = Listener.GetContext()
            Catch ex As Exception
                Return
            End Try
            Try
                Answer(ctx)
            Catch ex As Exception
                Console.WriteLine(ex)
                ctx.Response.StatusCode = 500
            End Try
            ctx.Response.Close()
        End While
    End Sub

    Private Sub Answer(ByVal ctx As HttpListenerContext)
        Dim req As HttpListenerRequest = ctx.Request, res As HttpListenerResponse = ctx.Response
        Dim url As String = req.Url.Host.ToLower & req.Url.AbsolutePath.ToLower
        Dim enc As Encoding = If(url.StartsWith("message.") OrElse url.EndsWith("/logo/logo.aspx"), Encoding.UTF8, GB)
        Dim q = HttpUtility.ParseQueryString(req.Url.Query)
        Dim form = HttpUtility.ParseQueryString(New StreamReader(req.InputStream, enc).ReadToEnd(), enc)
        Dim cookies As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each part As String In If(req.Headers("Cookie"), "").Split(";"c)
            Dim kv() As String = part.Split({"="c}, 2)
            If kv.Length = 2 Then cookies(kv(0).Trim()) = kv(1).Trim()
        Next
        Dim session As String = If(cookies.ContainsKey("ASP.NET_SessionId"), cookies("ASP.NET_SessionId"), "")
        Dim user As XElement = LoggedIn(cookies)
        Dim post As Boolean = req.HttpMethod = "POST"
        Dim body As String = Nothing

        Select Case True
            Case url = "passport.zenvidex.net/userlogin.aspx" AndAlso post
                body = Login(form, session, res)
            Case url = "passport.zenvidex.net/userlogin.aspx"
                res.AppendCookie(New Cookie("ASP.NET_SessionId", Guid.NewGuid().ToString("N"), "/"))
                body = "<html><head><title>ZENVIDEX 用户登录</title></head><body><form method=""post"" action=""UserLogin.aspx"">" &
                    "<input type=""hidden"" name=""__VIEWSTATE"" value=""" & Convert.ToBase64String(Guid.NewGuid().ToByteArray()) & """ />" &
                    "<input type=""hidden"" name=""ClientKey"" value=""" & Rnd.Next() & """ />" &
                    "<input type=""hidden"" name=""__EVENTVALIDATION"" value=""" & Convert.ToBase64String(Guid.NewGuid().ToByteArray()) & """ />" &
                    "</form></body></html>"
            Case url = "passport.zenvidex.net/showexpwd.aspx"
                CodeImage(session, res)
                Return
            Case url = "community.zenvidex.net/logo/logo.aspx"
                body = If(user Is Nothing, "<html><body><a href=""http://passport.zenvidex.net/UserLogin.aspx"">登录</a></body></html>",
                          "<html><body>欢迎您，" & user.@Name & "（" & user.@Nick & "）</body></html>")
            Case url = "community.zenvidex.net/tree/treenodedata/begin.js"
                body = Node("0_1", "text", "ZENVIDEX社区") & Node("1_2", "text", "我感兴趣的社区", "childNodesFileName", "MyCommunity.aspx") &
                    Node("1_3", "text", "短消息") & Node("1_4", "text", "配置我感兴趣的社区")
                For Each c As XElement In Data.<Class>
                    body &= Node("1_" & c.@Id, "text", c.@Name, "hint", c.@Name, "childNodesFileName", "class" & c.@Id & ".js", "url", "/Expert/ForumsList.asp?classid=" & c.@Id)
                Next
                body &= Node("1_9", "text", "我的问题", "url", "/Expert/member/MyForum.asp?typenum=1")
            Case url = "community.zenvidex.net/tree/treenodedata/mycommunity.aspx"
                body = ""
                If user IsNot Nothing Then
                    For Each r As XElement In Data...<Room>.Where(Function(x) user.@Rooms.Split(","c).Contains(x.@Id))
                        body &= Node("2_" & r.@Id, "text", r.@Name, "data", "roomid=" & r.@Id)
                    Next
                End If
            Case url Like "community.zenvidex.net/tree/treenodedata/class*.js"
                body = ""
                For Each r As XElement In Data.<Class>.Where(Function(x) url.EndsWith("/class" & x.@Id & ".js")).Elements("Room")
                    body &= Node(r.Parent.@Id & "_" & r.@Id, "text", r.@Name, "data", "roomid=" & r.@Id)
                Next
            Case url = "community.zenvidex.net/expert/forumlist.asp"
                body = ForumList(q)
            Case url = "community.zenvidex.net/expert/forumslist.asp"
                Dim c As XElement = Data.<Class>.FirstOrDefault(Function(x) x.@Id = q("classid"))
                If c IsNot Nothing Then
                    Dim rooms = c.<Room>.Select(Function(r) r.@Id).ToList()
                    body = ListPage("<tr bgcolor=""#ffffff"" ><td colspan=""2"">&nbsp;&nbsp;<font color=""red"" size=""3"">" & c.@Name & "</font></td></tr>",
                        "/Expert/ForumsList.asp?classid=" & c.@Id, q, Data.<Topic>.Where(Function(t) rooms.Contains(t.@Room) AndAlso t.@State = "1"), AddressOf Row)
                End If
            Case url = "community.zenvidex.net/expert/member/myforum.asp"
                body = If(user Is Nothing, LoginPage, MyForum(q, user))
            Case url = "community.zenvidex.net/expert/topicview1.asp"
                body = Topic(q("id"))
            Case url = "community.zenvidex.net/expert/reply.asp" AndAlso post
                body = If(user Is Nothing, LoginPage, Reply(form, user))
            Case url = "message.zenvidex.net/newmessage.aspx"
                body = If(Messages(user, "infobox").Any(), "<script>ShowNewMessagePic();</script>", "<html></html>")
            Case url = "message.zenvidex.net/listmessage.aspx"
                body = "<html><body><table>"
                For Each m As XElement In Messages(user, q("type"))
                    body &= "<tr>" & vbCrLf & "<td rowspan=""2"">编号：" & m.@Id & "</td>" & vbCrLf & "<td>发送者：" & m.@From & "</td>" & vbCrLf &
                        "<td width=""200"">发送时间：" & m.@Time & "</td>" & vbCrLf & "<td rowspan=""2"">" & If(m.@Read = "1", "已读", "未读") & "</td>" & vbCrLf &
                        "</tr>" & vbCrLf & "<tr>" & vbCrLf & "<td>接受者：" & m.@To & "</td>" & vbCrLf & "<td width=""200""></td>" & vbCrLf & "</tr>" & vbCrLf &
                        "<tr>" & vbCrLf & "<td>内容：</td>" & vbCrLf & "<td colspan=""3"">" & HttpUtility.HtmlEncode(m.Value).Replace(vbLf, "<br>") & "</td>" & vbCrLf & "</tr>" & vbCrLf
                Next
                body &= "</table></body></html>"
            Case url = "message.zenvidex.net/readmessagefinish.aspx"
                For Each m As XElement In Messages(user, "infobox").Where(Function(x) If(q("id"), "").Split(","c).Contains(x.@Id)).ToList()
                    m.@Read = "1"
                Next
                body = "<html></html>"
            Case url = "message.zenvidex.net/sendmessage.aspx" AndAlso post
                body = SendMessage(form, user)
        End Select

        If body Is Nothing Then
            res.StatusCode = 404
            body = "<html><body>404</body></html>"
        End If
        res.ContentType = "text/html; charset=" & enc.WebName
        Dim bytes() As Byte = enc.GetBytes(body)
        res.OutputStream.Write(bytes, 0, bytes.Length)
    End Sub

    ''' <summary>The user whose login cookies these are, or Nothing.</summary>
    Private Function LoggedIn(ByVal cookies As Dictionary(Of String, String)) As XElement
        Dim user As XElement = Nothing
        If cookies.ContainsKey("ABCDEF") AndAlso Logins.TryGetValue(cookies("ABCDEF"), user) AndAlso
            cookies.ContainsKey("userid") AndAlso cookies("userid") = user.@Id Then Return user
        Return Nothing
    End Function

    Private Function FindUser(ByVal name As String) As XElement
        Return Data.<User>.FirstOrDefault(Function(u) String.Equals(u.@Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Private Function Login(ByVal form As Specialized.NameValueCollection, ByVal session As String, ByVal res As HttpListenerResponse) As String
        Dim name As String = form("ZENVIDEXUserLogin:tb_UserName")
        Dim user As XElement = FindUser(name)
        Dim message As String
        If Not Codes.ContainsKey(session) OrElse Not String.Equals(Codes(session), form("ZENVIDEXUserLogin:tb_ExPwd"), StringComparison.OrdinalIgnoreCase) Then
            message = "附加码不正确"
        ElseIf user Is Nothing Then
            message = "没有这个用户"
        ElseIf Failures.ContainsKey(user.@Name) AndAlso Failures(user.@Name) >= 3 Then
            message = "请不要暴力破解密码"
        ElseIf user.@Password <> form("ZENVIDEXUserLogin:tb_Password") Then
            Failures(user.@Name) = If(Failures.ContainsKey(user.@Name), Failures(user.@Name), 0) + 1
            message = "密码或帐号不正确"
        Else
            Failures.Remove(user.@Name)
            Dim token As String = Guid.NewGuid().ToString("N")
            Logins(token) = user
            ' One header for the three: this Mono's listener keeps only the last of several cookies.
            res.AddHeader("Set-Cookie", "ABCDEF=" & token & "; path=/, QWERTOP=" & Rnd.Next(100000, 999999) & "; path=/, Userid=" & user.@Id & "; path=/")
            message = "您好，您已经成功登录"
        End If
        Return "<html><body><p>" & message & "</p></body></html>"
    End Function

    Private Sub CodeImage(ByVal session As String, ByVal res As HttpListenerResponse)
        Dim code As String = Rnd.Next(1000, 10000).ToString()
        Codes(session) = code
        Using bmp As New Bitmap(60, 20), g As Graphics = Graphics.FromImage(bmp), font As New Font(FontFamily.GenericMonospace, 11), ms As New MemoryStream
            g.Clear(Color.White)
            g.DrawString(code, font, Brushes.Black, 4, 2)
            bmp.Save(ms, Imaging.ImageFormat.Png)
            res.ContentType = "image/png"
            res.OutputStream.Write(ms.ToArray(), 0, CInt(ms.Length))
        End Using
    End Sub

    ''' <summary>One line of the tree script; values UTF-8 URL-encoded, ending in CR LF.</summary>
    Private Shared Function Node(ByVal index As String, ByVal ParamArray props() As String) As String
        Dim parts As New List(Of String)
        For i As Integer = 0 To props.Length - 1 Step 2
            parts.Add(props(i) & ":" & HttpUtility.UrlEncode(props(i + 1), Encoding.UTF8))
        Next
        Return "tree.nodes['" & index & "'] = '" & String.Join(";", parts) & "';" & vbCrLf
    End Function

    Private Function ForumList(ByVal q As Specialized.NameValueCollection) As String
        Dim room As XElement = Data...<Room>.FirstOrDefault(Function(x) x.@Id = q("roomid"))
        If room Is Nothing Then Return Nothing
        Dim type As String = If(q("typenum"), "1")
        Dim kinds() As String = {"", "未解决", "已解决", "精华"}
        Dim head As String = "<tr bgcolor=""#ffffff""><td colspan=""2"">&nbsp;&nbsp;<font size=3 color=red><b>" & room.@Name & "</b></font>&nbsp;(" & kinds(CInt(type)) & ")</td></tr>" & vbCrLf & "<tr><td>版主："
        For Each m As String In room.@Moderators.Split(","c)
            head &= "<a href=""/Message_Board/Send.asp?sendto=" & m & """>" & m & "</a> "
        Next
        head &= "</td></tr>" & vbCrLf & "<tr><td>"
        For t As Integer = 1 To 3
            If CStr(t) <> type Then head &= "<a href=""/Expert/ForumList.asp?typenum=" & t & "&Roomid=" & room.@Id & """>" & kinds(t) & "</a> "
        Next
        For t As Integer = 1 To 3
            head &= "<a href=""/Expert/member/MyForum.asp?typenum=" & t & "&smallclassid=" & room.@Id & """>" & {"我的问题", "参与的问题", "得分的问题"}(t - 1) & "</a> "
        Next
        Return ListPage(head & "</td></tr>", "/Expert/ForumList.asp?typenum=" & type & "&roomid=" & room.@Id, q,
                        Data.<Topic>.Where(Function(x) x.@Room = room.@Id AndAlso x.@State = type), AddressOf Row)
    End Function

    ''' <summary>typenum 1: the topics the user asked, 2: joined, 3: scored in.</summary>
    Private Function MyForum(ByVal q As Specialized.NameValueCollection, ByVal user As XElement) As String
        Dim type As String = If(q("typenum"), "1")
        Dim topics = Data.<Topic>.Where(Function(t) If(type = "1", t.@Author = user.@Name,
            t.<Reply>.Any(Function(r) r.@Author = user.@Name AndAlso (type = "2" OrElse CInt(r.@Point) > 0))))
        If q("smallclassid") IsNot Nothing Then topics = topics.Where(Function(t) t.@Room = q("smallclassid"))
        Dim title As String = {"我的问题", "参与的问题", "得分的问题"}(CInt(type) - 1)
        Return ListPage("<tr bgcolor=""#ffffff"" ><td>&nbsp;&nbsp;<b>" & title & "</b>（" & user.@Name & "）</td></tr>",
                        "/Expert/member/MyForum.asp?typenum=" & type, q, topics,
                        Function(t) "<tr><td class='WithBreaks'>" & If(t.@State = "1", "", "[已结帖]") & "<a href='/Expert/TopicView.asp?id=" & t.@Id & "' target='_blank'>" &
                            HttpUtility.HtmlEncode(t.@Title) & "</a>（" & t.@Author & "）</td><td width='30' align='right'>" & t.@Point & "</td><td width='30' align='right'>" &
                            t.<Reply>.Count() & "</td><td width='80' align='right'>" & Date.Parse(t.@Time).ToString("MM-dd HH:mm") & "</td></tr>" & vbCrLf)
    End Function

    ''' <summary>
    ''' A list page: its head, then the page links above and below the rows of page ?page=.
    ''' </summary>
    Private Shared Function ListPage(ByVal head As String, ByVal url As String, ByVal q As Specialized.NameValueCollection,
                                     ByVal topics As IEnumerable(Of XElement), ByVal row As Func(Of XElement, String)) As String
        Dim list = topics.OrderByDescending(Function(t) CInt(t.@Id)).ToList()
        Dim page As Integer = CInt(If(q("page"), "1"))
        Dim pages As Integer = (list.Count + PageSize - 1) \ PageSize
        Dim pager As String = ""
        If pages > 1 Then
            pager = "<tr><td>"
            For p As Integer = 1 To pages
                pager &= If(p = page, "<font color=red>" & p & "</font> ", "<a href='" & url & "&page=" & p & "'>" & p & "</a> ")
            Next
            pager &= "</td></tr>" & vbCrLf
        End If
        Return "<html><head><meta http-equiv=""content-type"" content=""text/html; charset=gb2312""></head><body><table>" & vbCrLf & head & vbCrLf & pager &
            String.Concat(list.Skip((page - 1) * PageSize).Take(PageSize).Select(row)) & pager & "</table></body></html>"
    End Function

    Private Shared Function Row(ByVal t As XElement) As String
        Return "<tr>" & vbCrLf & "<td class=""WithBreaks"">" & vbCrLf & If(t.@State = "1", "", "[已结帖]") & vbCrLf &
            "<a href=""/Expert/TopicView1.asp?id=" & t.@Id & """ target=""_blank"">" & HttpUtility.HtmlEncode(t.@Title) & "</a>" & vbCrLf & "</td>" & vbCrLf &
            "<td align=""right"">" & t.@Author & "</td>" & vbCrLf & "<td width=""30"" align=""right"">" & t.@Point & "</td>" & vbCrLf &
            "<td width=""30"" align=""right"">" & t.<Reply>.Count() & "</td>" & vbCrLf &
            "<td width=""80"" align=""right"">" & Date.Parse(t.@Time).ToString("MM-dd HH:mm") & "</td>" & vbCrLf & "</tr>" & vbCrLf
    End Function

    ''' <summary>The topic as the XML the program reads: Topic, Issue, Replys with each Reply.</summary>
    Private Function Topic(ByVal id As String) As String
        Dim t As XElement = Data.<Topic>.FirstOrDefault(Function(x) x.@Id = id)
        If t Is Nothing Then Return Nothing
        t.@Views = CStr(CInt(If(t.@Views, "0")) + 1)
        Dim room As XElement = Data...<Room>.First(Function(r) r.@Id = t.@Room)
        Dim issue As XElement = Post("Issue", t.@Author, t.@Point, t.@Time, t.<Content>.Value)
        issue.Add(<TopicId><%= t.@Id %></TopicId>, <TopicName><%= t.@Title %></TopicName>, <RoomId><%= room.@Id %></RoomId>,
                  <RoomName><%= room.@Name %></RoomName>, <ReplyNum><%= t.<Reply>.Count() %></ReplyNum>, <ReadNum><%= t.@Views %></ReadNum>,
                  <EndState><%= If(t.@State = "1", "0", "1") %></EndState>)
        Dim replys = <Replys/>
        For Each r As XElement In t.<Reply>
            Dim reply As XElement = Post("Reply", r.@Author, r.@Point, r.@Time, r.Value)
            reply.Add(<ReplyID><%= r.@Id %></ReplyID>, <TopicID><%= t.@Id %></TopicID>)
            replys.Add(reply)
        Next
        Return <Topic><%= issue %><%= replys %></Topic>.ToString()
    End Function

    Private Function Post(ByVal name As String, ByVal author As String, ByVal point As String, ByVal time As String, ByVal content As String) As XElement
        Dim u As XElement = FindUser(author)
        Return New XElement(name, <PostUserId><%= u.@Id %></PostUserId>, <PostUserName><%= u.@Name %></PostUserName>,
                            <PostUserNickName><%= u.@Nick %></PostUserNickName>, <rank><%= u.@Rank %></rank>, <ranknum><%= u.@RankNum %></ranknum>,
                            <credit><%= u.@Credit %></credit>, <Point><%= point %></Point>, <PostDateTime><%= time %></PostDateTime>, <Content><%= content %></Content>)
    End Function

    Private Function Reply(ByVal form As Specialized.NameValueCollection, ByVal user As XElement) As String
        Dim t As XElement = Data.<Topic>.FirstOrDefault(Function(x) x.@Id = form("TopicID"))
        If t Is Nothing Then Return "<html><body>错误代码:没有这个问题</body></html>"
        Dim last = t.<Reply>.Reverse().Take(3).ToList()
        If LastReply.ContainsKey(user.@Name) AndAlso (Date.Now - LastReply(user.@Name)).TotalSeconds < ReplyInterval Then
            Return "<html><body>你回复太快了，请稍后再回复。</body></html>"
        ElseIf last.Count = 3 AndAlso last.All(Function(r) r.@Author = user.@Name) Then
            Return "<html><body>连续的回复不能超过3次，请等待别人回复。</body></html>"
        End If
        LastReply(user.@Name) = Date.Now
        t.Add(<Reply Id=<%= Data...<Reply>.Count() + 1 %> Author=<%= user.@Name %> Point="0" Time=<%= Date.Now.ToString("yyyy-MM-dd HH:mm:ss") %>><%= form("Content") %></Reply>)
        Return "<html><body>回复成功，正在生成静态页面……</body></html>"
    End Function

    ''' <summary>
    ''' infobox: the user's unread messages; outbox: those the user sent; any other type: all to
    ''' the user that are not from the system.
    ''' </summary>
    Private Function Messages(ByVal user As XElement, ByVal type As String) As IEnumerable(Of XElement)
        If user Is Nothing Then Return New XElement() {}
        Select Case If(type, "").ToLower
            Case "infobox" : Return Data.<Message>.Where(Function(m) m.@To = user.@Name AndAlso m.@Read = "0")
            Case "outbox" : Return Data.<Message>.Where(Function(m) m.@From = user.@Name)
            Case Else : Return Data.<Message>.Where(Function(m) m.@To = user.@Name AndAlso m.@From <> "system")
        End Select
    End Function

    Private Function SendMessage(ByVal form As Specialized.NameValueCollection, ByVal user As XElement) As String
        Dim target As XElement = FindUser(form("tb_ToUserName"))
        If user Is Nothing Then Return LoginPage
        If target Is Nothing Then Return "<html><body>无法给他发送短消息！</body></html>"
        Data.Add(<Message Id=<%= Data.<Message>.Count() + 1 %> From=<%= user.@Name %> To=<%= target.@Name %> Time=<%= Date.Now.ToString("yyyy-MM-dd HH:mm:ss") %> Read="0"><%= form("tb_Context") %></Message>)
        Return "<html><body>已经成功发送短消息，请关闭页面！</body></html>"
    End Function
End Class
