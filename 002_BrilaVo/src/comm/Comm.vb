Imports System.Net
Imports System.Web.HttpUtility
Imports System.Text

Namespace comm
Public Class Comm
    Public Shared CL As CookieCollection
    Public Const newVerUrl As String = "http://blog.zenvidex.net/TeldeRen/archive/2005/11/05/523395.aspx"
    Public Const ZENVIDEX_COMINITY_TREENODEDATA_URL As String = "http://community.zenvidex.net/tree/TreeNodeData/"
    Public Const ZENVIDEX_COMINITY_URL As String = "http://community.zenvidex.net"
    Public Const ZENVIDEX_COMINITY_LOGIN_URL As String = "http://passport.zenvidex.net/UserLogin.aspx"
    Public Const ZENVIDEX_COMINITY_CHECK_LOGIN_URL As String = "http://community.zenvidex.net/logo/logo.aspx"
    Public Const ZENVIDEX_COMINITY_Forum_URL As String = "http://community.zenvidex.net/Expert/ForumList.asp?typenum=1&"
    Public Const NEW_URL_DOWN_URL As String = "http://www.mimetor.com/CSDNV2/"
    Public Const ZENVIDEX_COMINITY_IMG_URL As String = "http://passport.zenvidex.net/ShowExPwd.aspx"

    Public Shared Sub SetDefuser(ett As entity_TB_LoginUser)
        Dim cookieList As New CookieCollection()
        cookieList.Add(New Cookie("ABCDEF", ett.ABCDEF, "/", "zenvidex"))
        cookieList.Add(New Cookie("QWERTOP", ett.QWERTOP, "/", "zenvidex"))
        cookieList.Add(New Cookie("userid", ett.Userid, "/", "zenvidex"))
        CL = cookieList
    End Sub
    Public Shared Function encode(str As String) As String
        Return System.Web.HttpUtility.UrlEncode(str, System.Text.Encoding.GetEncoding("gb2312"))
    End Function
    Public Shared Function decode(str As String) As String
        Return System.Web.HttpUtility.UrlDecode(str, System.Text.Encoding.GetEncoding("gb2312"))
    End Function
    Public Shared Function html(str As String) As String
        Return System.Web.HttpUtility.HtmlEncode(str)
    End Function
End Class
End Namespace
