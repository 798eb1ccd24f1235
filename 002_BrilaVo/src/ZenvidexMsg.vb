' Talks to the message site over HTTP through the request state inherited from HttpProc. Each
' method sets strUrl and the cookie from comm.Comm.CL, and PostMsg also sets strPostdata and
' strRefUrl; the method then calls Proc and reads the page from ResHtml. CheckHasNewMsg and
' PostMsg decide their result by searching that page for fixed marker text, while GetNewMsg turns
' a list page into Msg objects with a regex. Each call overwrites the URL and cookie left by the
' last one, but strPostdata and strRefUrl keep whatever PostMsg last set.
Imports System.Text.RegularExpressions
Imports System.Text

Public Class ZenvidexMsg
    Inherits comm.HttpProc

    Sub New()
        encoding = Encoding.UTF8
    End Sub

    Public Function CheckHasNewMsg() As Boolean
        strUrl = "http://message.zenvidex.net/newMessage.aspx"
        cookiePost = comm.Comm.CL
        Me.Proc()
        ' True only when the page contains the script call that shows the new-message picture; any
        ' other page, including an error page, gives False.
        If ResHtml.IndexOf("ShowNewMessagePic();") > -1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Enum msgType
        infobox
        outbox
    End Enum

    Function GetNewMsg(ByVal strType As msgType) As ArrayList
        strUrl = String.Format("http://message.zenvidex.net/ListMessage.aspx?type={0}", strType.ToString)
        cookiePost = comm.Comm.CL

        ' One match spans one message's table rows, with CRLF breaks exactly where the page puts
        ' them. The named groups ID, FROM, TIME, TO and CONTENT become the Msg fields. A page
        ' whose layout or line endings differ yields no matches and an empty list.
        Dim msgReg As String = "<td rowspan=""2"">编号：(?<ID>\d+)</td>\r\n<td>发送者：(?<FROM>.*?)</td>\r\n<td(?:.*?)>发送时间：(?<TIME>.*?)</td>\r\n<td(?:.*?)>(?:.*?)</td>\r\n</tr>\r\n<tr>\r\n<td>接受者：(?<TO>.*?)</td>\r\n<td(?:.*?)>(?:.*?)</td>\r\n</tr>\r\n<tr>\r\n<td(?:.*?)>(?:.*?)</td>\r\n<td(?:.*?)>(?<CONTENT>.*?)</td>\r\n"
        Dim m As Match
        Dim newMsg As Msg
        Dim arr As New ArrayList
        Me.Proc()
        For Each m In comm.RegMatch.Matches(msgReg, ResHtml)
            newMsg = New Msg
            newMsg.编号 = m.Result("${ID}")
            newMsg.发送方 = m.Result("${FROM}")
            newMsg.接受方 = m.Result("${TO}")
            newMsg.发送时间 = m.Result("${TIME}")
            newMsg.内容 = m.Result("${CONTENT}")

            arr.Add(newMsg)
        Next

        Return arr
    End Function

    Function PostMsg(ByVal strTo As String, ByVal strContent As String) As String
        ' Len of Nothing is 0, so an empty or Nothing argument returns a prompt to fill in the
        ' whole form, and nothing is sent.
        If Len(strTo) = 0 Or Len(strContent) = 0 Then Return "请完整填写表单！"

        Dim postdata As String = "__VIEWSTATE=dDwxNjAxNjYyNTAzO3Q8O2w8aTwzPjs%2BO2w8dDw7bDxpPDU%2BOz47bDx0PDtsPGk8MT47PjtsPHQ8cDxwPGw8VGV4dDs%2BO2w8Y2NnaGdoZ2o7Pj47Pjs7Pjs%2BPjs%2BPjs%2BPjs%2BHi7GvblTC%2BuduWezGC4uuDFsVBM%3D&tb_ToUserName={0}&tb_Context={1}&btn_Post=%E5%8F%91%E9%80%81%E7%95%99%E8%A8%80"
        strUrl = "http://message.zenvidex.net/SendMessage.aspx"
        ' The two values fill tb_ToUserName and tb_Context; the rest of the form body is fixed.
        strPostdata = String.Format(postdata, strTo, strContent)
        strRefUrl = strUrl
        cookiePost = comm.Comm.CL
        Proc()

        ' The known success and refusal texts map to short messages. Any other response returns
        ' the whole page HTML, for the caller to show.
        If ResHtml.IndexOf("已经成功发送短消息，请关闭页面！") > -1 Then
            Return "已经成功发送短消息！"
        ElseIf ResHtml.IndexOf("无法给他发送短消息！") > -1 Then
            Return "无法给他发送短消息！"
        Else
            Return ResHtml
        End If
    End Function

End Class
