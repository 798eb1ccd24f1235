Imports System.Net
Imports System.Web

Public Class frmLogin

    ''' <summary>
    ''' The constructor is private, so the form can only be created through ShowForm.
    ''' </summary>
    Private Sub New()
        MyBase.New()
        ' 该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
    End Sub

    ' 运行登陆所需要的参数
    Dim __VIEWSTATE As String = ""
    ''' <summary>
    ''' These hidden values come from the login page and are later handed to ZenvidexLogin.
    ''' __VIEWSTATE and __EVENTVALIDATION are stored URL-encoded, while ClientKey is kept as
    ''' scraped.
    ''' </summary>
    Dim __EVENTVALIDATION As String = ""
    Dim ClientKey As String = ""

    ' Session上下文共享cookie
    Dim SessionCookie As CookieCollection

    ' 载入验证码流，并获取登陆会话的信息
    Private Sub LoadImg()
        ' Two requests share one cookie collection. The login page comes first, giving the hidden
        ' fields and session cookies. The captcha image is then fetched with those cookies, so the
        ' image shown belongs to the same session that bLogin_Click posts later.
        Dim hp As comm.HttpProc
        Dim re As HttpWebRequest
        Dim rp As HttpWebResponse
        Dim html As String = ""

        ' 初始化验证码
        SessionCookie = New CookieCollection             ' 重置Session
        hp = New comm.HttpProc(comm.Comm.ZENVIDEX_COMINITY_LOGIN_URL)
        hp.strRefUrl = hp.strUrl

        ' 请求获取viewstate , clientkey, EventValidation 及 Session
        html = hp.Proc()
        ' If the page body is empty, the hidden values from the previous load are kept and only
        ' the cookies are collected.
        If Len(html) > 0 Then
            'viewstateh获取
            __VIEWSTATE = comm.RegMatch.GetInputValue("__VIEWSTATE", html)
            ClientKey = comm.RegMatch.GetInputValue("ClientKey", html)
            __EVENTVALIDATION = comm.RegMatch.GetInputValue("__EVENTVALIDATION", html)

            ' 上面获取的串进行Url编码。需要用 System.Web 命令空间
            __VIEWSTATE = HttpUtility.UrlEncode(__VIEWSTATE)
            __EVENTVALIDATION = HttpUtility.UrlEncode(__EVENTVALIDATION)

        End If
        ' 将 SessionCookie  放入集合备用，为用户登陆会话保存
        SessionCookie.Add(hp.cookieGet)

        ' The image request sends the cookies gathered from the page, and any cookies set by the
        ' image response are added too. The collection passed to the login therefore holds both
        ' sets.
        hp = New comm.HttpProc(comm.Comm.ZENVIDEX_COMINITY_IMG_URL)
        hp.cookiePost = SessionCookie
        Try
            re = hp.CreateRequest()
            rp = re.GetResponse()

            ' 将 SessionCookie  放入集合备用，为用户登陆会话保存
            SessionCookie.Add(rp.Cookies)
            ' The response stream is decoded straight into the picture box. A network or
            ' image-format failure is only shown as a message, and the old image stays.
            pic.Image = Image.FromStream(rp.GetResponseStream())
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            hp = Nothing
            rp = Nothing
            re = Nothing
        End Try
    End Sub

    Private Sub llRefImg_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llRefImg.LinkClicked
        LoadImg()
        ' A new captcha makes any code already typed useless, so the box is cleared.
        tbCode.Text = ""
    End Sub

#Region "全家桶 - frmShow"
    ''' <summary>
    ''' A single shared instance is reused by every ShowForm call.
    ''' </summary>
    Private Shared _f As frmLogin
    Public Shared Function ShowForm() As DialogResult
        If _f Is Nothing Then
            _f = New frmLogin()
        End If
        Return _f.ShowDialog()
    End Function
#End Region


    ' 登陆信息窗口初始化
    Private Sub frmLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' 加载历史用户
        LoadHistoryUser()

        ' 载入验证码
        LoadImg()
        tbCode.Text = ""
    End Sub

    ' 在用户登陆界面，返回默认用户
    Public Shared Function DefaultUser(Optional ByVal UserName As String = "") As entity_TB_LoginUser
        ' With no name given, this returns the first user with a nonzero Default, in Hashtable
        ' enumeration order. With a name, it returns the user with that exact name. It returns
        ' Nothing when nothing matches or the history is empty.
        Dim e As entity_TB_LoginUser = Nothing
        For Each e In HistoryUsers.Values
            If UserName = "" Then
                If e.Default <> 0 Then
                    ' 默认用户
                    Return e
                End If
            Else
                If e.UserName = UserName Then
                    Return e
                End If
            End If
        Next
        Return Nothing
    End Function


#Region "历史用户"
    Public Shared ReadOnly Property HistoryUsers() As Hashtable
        Get
            ' This is a lazy cache. Setting _HistoryUsers to Nothing forces a reload from storage
            ' on the next access.
            If _HistoryUsers Is Nothing Then
                loadHistoyUser()
            End If
            Return _HistoryUsers
        End Get
    End Property

    Private Shared _HistoryUsers As Hashtable
    Private Shared Function loadHistoyUser() As Hashtable
        Dim da As New Da_TB_LoginUser

        ' 取出所有登陆用户
        Dim al As ArrayList = da.GetList()
        Dim err As String = da.StrError
        da = Nothing
        ' A data-access error is only displayed. The table is still rebuilt, and it is left empty
        ' when the list is Nothing.
        If Len(err) > 0 Then MsgBox(err)

        _HistoryUsers = Nothing
        _HistoryUsers = New Hashtable
        If Not al Is Nothing Then
            For Each e As entity_TB_LoginUser In al
                ' Hashtable.Add throws on a duplicate key, so two stored rows with the same user
                ' name would stop the load.
                _HistoryUsers.Add(e.UserName, e)
            Next
        End If
        Return _HistoryUsers
    End Function

    ' 载入历史用户信息
    ' 考虑到用户登陆会话的问题，不再保留用户登陆状态；但对于历史登陆用户，根据在该登陆对话框
    Private Sub LoadHistoryUser()
        ' loadHistoyUser always returns a new table, so this test always passes and the cache is
        ' refreshed from storage on every call.
        If Not loadHistoyUser() Is Nothing Then
            lv.Items.Clear()
            Dim it As ListViewItem
            Dim cl As CheckLogin

            For Each e As entity_TB_LoginUser In HistoryUsers.Values
                ' 初始化状态为无效
                it = lv.Items.Add("")
                it.SubItems.Add(e.UserName)
                it.SubItems.Add(e.Pass)
                If e.Default <> 0 Then
                    it.SubItems.Add("√")
                Else
                    it.SubItems.Add("")
                End If
                it.Tag = e

                ' 检查用户是否有有效登陆
                it.SubItems(0).Text = "验证中"
                ' Each user is checked one after another, and hasLogined is read right after Check
                ' returns. The list is therefore complete only when every check has run.
                cl = New CheckLogin(e)
                cl.Check()
                If cl.hasLogined Then
                    it.SubItems(0).Text = "有效"
                Else
                    it.SubItems(0).Text = "无效"
                End If
            Next
        End If
    End Sub

#End Region


    ' 登陆
    Private Sub bLogin_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bLogin.Click
        If tbuserName.Text = "" Or tbPass.Text = "" Or tbCode.Text = "" Then
            MsgBox("请完整输入！")
            Exit Sub
        End If

        ' This relies on LoadImg having run: the cookies and hidden values must come from the
        ' session that produced the captcha on screen.
        Dim cl As New ZenvidexLogin(tbuserName.Text, tbPass.Text, tbCode.Text, SessionCookie, __VIEWSTATE, ClientKey, __EVENTVALIDATION)
        If cl.Login(True) Then
            ' 登陆成功
            Dim en As entity_TB_LoginUser
            ' A missing key yields Nothing from the Hashtable, which is treated as a new user.
            en = HistoryUsers.Item(tbuserName.Text)

            If en Is Nothing Then
                ' 新用户
                en = New entity_TB_LoginUser()
            End If
            With en
                .UserName = tbuserName.Text
                .Pass = tbPass.Text
                ' The three cookies returned by a successful login are stored with the user
                ' record.
                .QWERTOP = cl.cookieGet("QWERTOP").Value
                .ABCDEF = cl.cookieGet("ABCDEF").Value
                .Userid = cl.cookieGet("Userid").Value

                ' The first user saved into an empty history becomes the default (&HFF).
                If HistoryUsers.Count = 0 Then
                    .Default = &HFF
                End If
            End With

            Dim da As New Da_TB_LoginUser
            ' Update returning 0 means no stored row matched. In that case the user is inserted
            ' and added to the cache; otherwise the cache entry is replaced.
            If da.Update(en) = 0 Then
                ' 新用户 登陆
                da.addNew(en)
                HistoryUsers.Add(tbuserName.Text, en)
            Else
                ' 新登陆用户 登陆成功
                HistoryUsers(tbuserName.Text) = en
            End If
            da = Nothing
            ' Reloading rebuilds the list and rechecks the login state of every user.
            LoadHistoryUser()
        End If
    End Sub

    Private Sub lv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lv.SelectedIndexChanged
        If lv.SelectedItems.Count > 0 Then
            Dim it As ListViewItem = lv.SelectedItems(0)
            tbuserName.Text = it.SubItems(1).Text
            tbPass.Text = it.SubItems(2).Text
        End If
    End Sub

    Private Sub llRegNew_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llRegNew.LinkClicked
        Process.Start("http://passport.zenvidex.net/ZENVIDEXUserRegister.aspx?RegTerms=Accept&btnSubmit=%CD%AC+%D2%E2")
    End Sub
    Private Sub llLosePass_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llLosePass.LinkClicked
        Process.Start("http://passport.zenvidex.net/QANewPassword.aspx")
    End Sub

    Private Sub llCheckLogin_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llCheckLogin.LinkClicked
        LoadHistoryUser()
    End Sub

    Private Sub llDelSelected_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llDelSelected.LinkClicked
        If MsgBox("确定删除？", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        If lv.SelectedItems.Count > 0 Then
            Dim it As ListViewItem = lv.SelectedItems(0)
            Dim da As New Da_TB_LoginUser
            ' The row tied to the item's Tag is deleted. The confirmation is asked even with no
            ' selection, and the list is reloaded in either case.
            da.Del(it.Tag)
            da = Nothing
        End If
        LoadHistoryUser()
    End Sub

    Private Sub llSetDefault_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llSetDefault.LinkClicked
        If lv.SelectedItems.Count > 0 Then
            Dim it As ListViewItem = lv.SelectedItems(0)
            Dim en As entity_TB_LoginUser = it.Tag
            Dim b As Byte = en.Default
            ' Not on a Byte is a bitwise complement, tested as a Boolean. Default 0 gives 255,
            ' which is True. &HFF gives 0, which is False. Any other nonzero value, such as 1,
            ' gives 254, which is also True. So a user already marked &HFF is skipped.
            If Not b Then
                Dim da As New Da_TB_LoginUser
                en.Default = &HFF
                ' The cache is then dropped and rebuilt from storage, so the list shows the
                ' default marks as stored after SetDef.
                da.SetDef(en)

                ' 废弃cache
                _HistoryUsers = Nothing
                ' 重新加载
                LoadHistoryUser()
                da = Nothing
            End If

        End If
    End Sub

    Private Sub bExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bExit.Click
        Close()
    End Sub

End Class
