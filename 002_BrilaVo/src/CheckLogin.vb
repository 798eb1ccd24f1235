Imports System.Net
Imports System.Text
Imports BrilaVo.comm

Public Class CheckLogin
    Inherits comm.HttpProc
    Private _hasLogined As Boolean

    Public ReadOnly Property hasLogined() As Boolean
        Get
            Return _hasLogined
        End Get
    End Property

    Private _lvi As ListViewItem
    Private _ett As entity_TB_LoginUser

    Public Sub New(ett As entity_TB_LoginUser)
        Me.New(Nothing, ett)
    End Sub
    Public Sub New(lvi As ListViewItem, ett As entity_TB_LoginUser)
        MyBase.New(comm.Comm.ZENVIDEX_COMINITY_CHECK_LOGIN_URL)
        Dim Cl As New CookieCollection()
        Cl.Add(New Cookie("ABCDEF", ett.ABCDEF, "/", "zenvidex"))
        Cl.Add(New Cookie("QWERTOP", ett.QWERTOP, "/", "zenvidex"))
        Cl.Add(New Cookie("userid", ett.Userid, "/", "zenvidex"))
        cookiePost = Cl
        encoding = System.Text.Encoding.UTF8
        _lvi = lvi
        _ett = ett
    End Sub
    Public Sub Check()
        Proc()
        If Len(Me.ResHtml) > 0 Then
            If Me.ResHtml.IndexOf(_ett.UserName) > 0 Then
                _hasLogined = True
            End If
        End If

    End Sub

End Class
