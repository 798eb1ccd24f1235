Imports System.Net
Imports BrilaVo.comm

Public Class ZenvidexLogin
    Inherits comm.HttpProc

    Private _UserName As String
    Private _Pass As String
    Private _ImgCode As String
    
    Public Sub New(UserName As String, Pass As String, ImgCode As String, Cookies As CookieCollection, __VIEWSTATE As String, ClientKey As String, __EVENTVALIDATION As String)
        MyBase.New(comm.Comm.ZENVIDEX_COMINITY_LOGIN_URL, Cookies)
        strPostdata = "__EVENTTARGET=&__EVENTARGUMENT=&__VIEWSTATE=" & __VIEWSTATE & "&ZENVIDEXUserLogin%3Atb_UserName=" & UserName & "&ZENVIDEXUserLogin%3Atb_Password=" & Pass & "&ClientKey=" & ClientKey & "&ZENVIDEXUserLogin%3Atb_ExPwd=" & ImgCode & "&ZENVIDEXUserLogin%3Acb_SaveState=on&from=passport.aspx&__EVENTVALIDATION=" & __EVENTVALIDATION & "&ZENVIDEXUserLogin%3AImage_Login.x=37&ZENVIDEXUserLogin%3AImage_Login.y=9"
    End Sub
    Public Function Login(showMsg As Boolean) As Boolean
        Proc()
        Dim bodyTxt As String = ResHtml
        If bodyTxt.IndexOf("密码或帐号不正确") > 0 Then
            If showMsg Then
                MessageBox.Show("错误：密码或帐号不正确!!")
            End If
            Return False
        ElseIf bodyTxt.IndexOf("没有这个用户") > 0 Then
            If showMsg Then
                MessageBox.Show("错误：没有这个用户!!")
            End If
            Return False
        ElseIf bodyTxt.IndexOf("请不要暴力破解密码") > 0 Then
            If showMsg Then
                MessageBox.Show("错误：登陆太频繁，服务器认为在暴力破解密码!!")
            End If
            Return False
        ElseIf bodyTxt.IndexOf("错误代码:") > 0 Then
            If showMsg Then
                MessageBox.Show("未知错误，请查看响应：" & bodyTxt)
            End If
            Return False
        ElseIf bodyTxt.IndexOf("附加码不正确") > 0 Then
            If showMsg Then
                MessageBox.Show("附加码不正确")
            End If
            Return False
        Else
            If bodyTxt.IndexOf("您好，您已经成功登录") > 0 Or bodyTxt.IndexOf("您这个账号正在频繁登录中") > 0 Then
                If showMsg Then
                    MessageBox.Show("成功登录！")
                End If
                Return True
            End If
            Return False
        End If
    End Function

End Class
