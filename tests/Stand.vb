Imports System.Threading
Imports System.Web
Imports BrilaVo
Imports BrilaVo.comm

Friend Module Stand
    ''' <summary>The site's stand-in, started once on the port that http_proxy names.</summary>
    Friend ReadOnly Site As ZenvidexServer.Site = StartSite()
    Friend ReadOnly PageUrl As String = "http://127.0.0.1:" & BrilaVo.My.MySettings.Default.ServerPort

    Private Function StartSite() As ZenvidexServer.Site
        Dim s As New ZenvidexServer.Site(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data.xml"))
        s.Start(New Uri(Environment.GetEnvironmentVariable("http_proxy")).Port)
        Return s
    End Function

    ''' <summary>
    ''' Opens a login session as frmLogin does (page, then code image) and prepares the login with
    ''' the session's code, or with the code given.
    ''' </summary>
    Friend Function Attempt(ByVal name As String, ByVal pass As String, Optional ByVal code As String = Nothing) As ZenvidexLogin
        Dim hp As New HttpProc("http://passport.zenvidex.net/UserLogin.aspx")
        Dim html As String = hp.Proc()
        Dim session As New CookieCollection
        session.Add(hp.cookieGet)
        hp = New HttpProc("http://passport.zenvidex.net/ShowExPwd.aspx")
        hp.cookiePost = session
        Using rp As HttpWebResponse = DirectCast(hp.CreateRequest().GetResponse(), HttpWebResponse)
            session.Add(rp.Cookies)
            Drawing.Image.FromStream(rp.GetResponseStream()).Dispose()
        End Using
        Return New ZenvidexLogin(name, pass, If(code, Site.Codes(session("ASP.NET_SessionId").Value)), session,
            HttpUtility.UrlEncode(RegMatch.GetInputValue("__VIEWSTATE", html)), RegMatch.GetInputValue("ClientKey", html),
            HttpUtility.UrlEncode(RegMatch.GetInputValue("__EVENTVALIDATION", html)))
    End Function

    ''' <summary>Logs in and returns the user as frmLogin saves it.</summary>
    Friend Function LoginAs(ByVal name As String, ByVal pass As String) As entity_TB_LoginUser
        Dim l As ZenvidexLogin = Attempt(name, pass)
        Assert.True(l.Login(False))
        Return New entity_TB_LoginUser With {.UserName = name, .Pass = pass, .QWERTOP = l.cookieGet("QWERTOP").Value,
            .ABCDEF = l.cookieGet("ABCDEF").Value, .Userid = l.cookieGet("Userid").Value}
    End Function

    Friend Function Page(ByVal path As String) As String
        Return New HttpProc(PageUrl & path).Proc()
    End Function
End Module

''' <summary>The program's page server, run in the tests' process.</summary>
Public Class PageServer
    Implements IDisposable
    Private ReadOnly m As New WebServer

    Public Sub New()
        Call New Thread(AddressOf m.Main) With {.IsBackground = True}.Start()
        For n As Integer = 1 To 50
            If Page("/none.aspx").Length > 0 Then Exit For
            Thread.Sleep(100)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m.HttpServer.Close()
    End Sub
End Class
