Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports BrilaVo.comm

''' <summary>
''' Each test gets its own listener on a fresh port, and Dispose closes it after the test.
''' </summary>
Public Class HttpProcTests
    Implements IDisposable

    Private ReadOnly listener As New HttpListener
    Private ReadOnly baseUrl As String

    ' A local server answering each request with what it received, in the encoding ?enc= names,
    ' and setting the cookie S=1.
    Public Sub New()
        ' Picks the port before the prefix is built, because HttpListener needs a fixed port in
        ' its prefix.
        Dim port As Integer = FreePort()
        baseUrl = "http://127.0.0.1:" & port & "/"
        listener.Prefixes.Add(baseUrl)
        listener.Start()
        Dim th As New Thread(AddressOf Serve)
        th.IsBackground = True
        th.Start()
    End Sub

    ''' <summary>
    ''' Binding a TcpListener to port 0 lets the system choose an unused loopback port, which is
    ''' read back and released.
    ''' </summary>
    Friend Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = DirectCast(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    Private Sub Serve()
        ' Closing the listener in Dispose makes GetContext throw, and the empty Catch ends the
        ' loop quietly.
        Try
            While listener.IsListening
                Dim ctx As HttpListenerContext = listener.GetContext()
                ' The response encoding comes from the enc query value and falls back to gb2312
                ' when it is absent.
                Dim enc As Encoding = Encoding.GetEncoding(If(ctx.Request.QueryString("enc"), "gb2312"))
                Dim body As String = New StreamReader(ctx.Request.InputStream, Encoding.GetEncoding("gb2312")).ReadToEnd()
                ' Echoes the method, Cookie, Referer and body with a fixed Chinese suffix, so a
                ' test can see what HttpProc sent and whether the reply was decoded correctly.
                Dim text As String = "M=" & ctx.Request.HttpMethod & ";C=" & ctx.Request.Headers("Cookie") & ";R=" & ctx.Request.Headers("Referer") & ";B=" & body & ";中文"
                ctx.Response.AppendHeader("Set-Cookie", "S=1; path=/")
                Dim data() As Byte = enc.GetBytes(text)
                ctx.Response.OutputStream.Write(data, 0, data.Length)
                ctx.Response.Close()
            End While
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
    End Sub

    <Fact>
    Public Sub GetReadsGb2312AndGetsCookies()
        Dim h As New HttpProc(baseUrl & "page")
        Dim html As String = h.Proc()
        Assert.StartsWith("M=GET;", html)
        ' The suffix reads back intact, so by default HttpProc decodes the reply as GB2312.
        Assert.EndsWith(";中文", html)
        Assert.Equal(html, h.ResHtml)
        ' cookieGet holds the cookies the response set.
        Assert.Equal("1", h.cookieGet("S").Value)
    End Sub

    <Fact>
    Public Sub PostSendsFormRefererAndCookiesOfAnyDomain()
        Dim cookies As New CookieCollection
        cookies.Add(New Cookie("ABCDEF", "abc", "/", "zenvidex"))
        ' A second constructor argument makes the request a POST, and the body is sent exactly as
        ' given, already percent-encoded.
        Dim h As New HttpProc(baseUrl & "post?enc=utf-8", "a=1&b=%D6%D0")
        h.cookiePost = cookies
        h.strRefUrl = "http://ref.example/"
        ' Matches enc=utf-8 in the URL; without it, the suffix in the reply would not decode.
        h.encoding = Encoding.UTF8
        Dim html As String = h.Proc()
        Assert.Contains("M=POST;", html)
        Assert.Contains("ABCDEF=abc", html)
        Assert.Contains("R=http://ref.example/;", html)
        Assert.Contains("B=a=1&b=%D6%D0;中文", html)
    End Sub

    <Fact>
    Public Sub CreateRequestCarriesTheCookies()
        Dim h As New HttpProc(baseUrl, New CookieCollection From {New Cookie("k", "v", "/", "zenvidex")})
        ' CreateRequest gives the prepared request without sending it, so the caller reads the
        ' response itself.
        Using res As HttpWebResponse = DirectCast(h.CreateRequest().GetResponse(), HttpWebResponse)
            Assert.Equal("1", res.Cookies("S").Value)
            Assert.Contains("k=v", New StreamReader(res.GetResponseStream(), Encoding.GetEncoding("gb2312")).ReadToEnd())
        End Using
    End Sub

    <Fact>
    Public Sub FailedRequestLeavesEmptyText()
        ' Nothing listens on a port just released, so the request fails: Proc returns an empty
        ' string and cookieGet is still a collection, not Nothing.
        Dim h As New HttpProc("http://127.0.0.1:" & FreePort() & "/")
        Assert.Equal("", h.Proc())
        Assert.NotNull(h.cookieGet)
    End Sub
End Class
