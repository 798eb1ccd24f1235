' Runs the main window of a tree-based forum browser, which also starts a WebServer on its own
' thread. Load builds the tree from a root node file, logs in the default user, applies the saved
' layout and starts a one-second timer that polls for new messages. Tree nodes are fetched lazily
' from a cached or downloaded script, parsed by regex and linked to parents by index. Selecting a
' node opens its page in a tab, with the URL rewritten to the loopback host. The ticks counter is
' shared by the timer, CheckDefaultuser and tbMsg_Click.
Imports BrilaVo.comm
Imports System.Text
Imports System.Text.RegularExpressions
Public Class FrmMain

    Private server As New WebServer
    ''' <summary>
    ''' The thread delegate is bound to the server instance created just above.
    ''' </summary>
    Dim serverThread As New System.Threading.Thread(AddressOf server.Main)
    Private Sub FrmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        serverThread.Start()
        ' The relative path resolves against the current directory; if the file is missing, the
        ' form is disposed and loading stops.
        If System.IO.File.Exists("ZENVIDEX.mdb") = False Then MsgBox("数据库文件［ZENVIDEX.mdb］丢失！") : Dispose() : Exit Sub

        ' Root nodes must exist before CheckDefaultuser, which reloads children of the first root
        ' node.
        LoadTreeNodes("begin.js", tvMain.Nodes, True)


        CheckDefaultuser()
        InitUsersMenu()
        initTipLayOut()
        ' CheckDefaultuser has just set ticks to 0, so the first tick checks for messages.
        TimerMsg.Start()
        Me.WindowState = FormWindowState.Maximized
        ' The form shows when Load returns. Showing it again here never returns under Mono, whose
        ' X11 driver waits for a second map of the window, and the timer never ticks.
    End Sub

    Sub initTipLayOut()
        ' Only "11", "111" and "211" change spSec; any other value leaves it as it is.
        If My.Settings.LayOut = "11" Then
            spSec.Panel2Collapsed = True
        End If
        If My.Settings.LayOut = "111" Then
            spSec.Panel2Collapsed = False
            spSec.Orientation = Orientation.Vertical
        End If
        If My.Settings.LayOut = "211" Then
            spSec.Panel2Collapsed = False
            spSec.Orientation = Orientation.Horizontal
        End If
        If spSec.Panel2Collapsed Then
            ' With the second panel collapsed, its tab pages are moved into tc so they stay
            ' reachable.
            For Each childform As TabPage In Me.tc2.TabPages
                childform.Parent = tc
            Next
        End If
    End Sub
    Private Sub InitUsersMenu()
        Me.tbUsersLogin.DropDown.Items.Clear()
        ' The menu is rebuilt from scratch as login item, separator, then one item per history
        ' user; ChangeUser_Click relies on this order.
        Dim newitem = tbUsersLogin.DropDown.Items.Add("管理登陆..")
        newitem.ToolTipText = "管理登陆用户"
        AddHandler newitem.Click, AddressOf Login_Click
        tbUsersLogin.DropDown.Items.Add("-")
        For Each olduser As entity_TB_LoginUser In frmLogin.HistoryUsers.Values
            newitem = tbUsersLogin.DropDown.Items.Add(olduser.UserName)
            newitem.ToolTipText = "将" & olduser.UserName & "设置为当前用户！"
            newitem.ImageScaling = ToolStripItemImageScaling.None
            ' Only the default user gets the check mark image at build time.
            If olduser.Default Then newitem.Image = My.Resources.彩单选中2

            AddHandler newitem.Click, AddressOf ChangeUser_Click
        Next
    End Sub
    Private Sub CheckDefaultuser(Optional ByVal UserName As String = "")
        ' An empty name asks frmLogin for its default user; nothing happens unless CheckLogin then
        ' reports a login.
        Dim defuser = frmLogin.DefaultUser(UserName)
        If Not defuser Is Nothing Then
            Dim cl As New CheckLogin(defuser)
            cl.Check()
            If cl.hasLogined Then

                comm.Comm.SetDefuser(defuser)
                lLoginText.Text = "欢迎：" & defuser.UserName
                llLoginOperation.Text = "切换"
                For Each tn As jsTreeNode In tvMain.Nodes
                    ' Only the first root node is considered, and only when its text matches this
                    ' title; the loop always exits after it.
                    If tn.Text <> "我感兴趣的社区" Then Exit For

                    tn.Nodes.Clear()
                    tn.HasProced = False
                    ' HasProced is reset just above, so this always reloads the node's children
                    ' for the newly logged-in user.
                    If tn.childNodesFileName.Length > 0 And tn.HasProced = False Then
                        LoadTreeNodes(tn.childNodesFileName, tn.Nodes)
                        tn.HasProced = True
                        tn.Expand()
                    End If
                    Exit For

                Next
            End If
        End If
        ' Runs even when login fails, so the next timer tick checks for messages.
        ticks = 0
    End Sub
    ''' <summary>
    ''' Ticks of TimerMsg (1000 ms). It runs from 0 to 300, and a check happens when
    ''' ticks Mod 300 = 0.
    ''' </summary>
    Dim ticks As Integer
    ''' <summary>
    ''' 加载树节点
    ''' </summary>
    Private Sub LoadTreeNodes(ByVal strUrl As String, ByVal Nodes As TreeNodeCollection, Optional ByVal SaveFile As Boolean = True)
        strUrl = comm.Comm.ZENVIDEX_COMINITY_TREENODEDATA_URL & strUrl

        Dim cont As String = ""
        Dim pageUri As New Uri(strUrl)

        Dim Filename As String = ""
        ' For example, "begin.js" gives LocalPath "/tree/TreeNodeData/begin.js", so the cache file
        ' is tree/TreeNodeData/begin.js under StartupPath, with the system's separator.
        Filename = Application.StartupPath & pageUri.LocalPath.Replace("/", IO.Path.DirectorySeparatorChar)


        Dim enc = Encoding.GetEncoding("GB2312")
        ' A cached .js file wins over the network, so a downloaded tree file is reused until it is
        ' deleted.
        If System.IO.File.Exists(Filename) And Filename.EndsWith(".js") Then
            cont = My.Computer.FileSystem.ReadAllText(Filename)
        Else
            Dim h As New HttpProc()
            h.strUrl = strUrl
            h.cookiePost = comm.Comm.CL
            h.encoding = enc
            h.Proc()
            cont = h.ResHtml
            ' Only the download path saves; the cached copy is later read back without naming
            ' GB2312.
            If SaveFile Then FileStream.SaveFile(Filename, cont)
        End If
        ' Each matched line is a whole tree.nodes['…'] = '…'; statement ending in a carriage
        ' return, and jsTreeNode parses it from the full match text.
        For Each m As Match In RegMatch.Matches("tree.nodes\['(?<D>[^\r]+?)'\]\040\=\040'(?<D>[^\r]+?)';\r", cont)
            Dim node = New jsTreeNode(m.Value)

            ' Image index 0 marks a leaf, 1 a node with a child file (collapsed), and 2 an
            ' expanded node, set in tvMain_AfterExpand.
            If node.childNodesFileName.Length > 0 Then
                node.SelectedImageIndex = 1
                node.ImageIndex = 1
            Else
                node.SelectedImageIndex = 0
                node.ImageIndex = 0
            End If
            ' A node indexed "0_1" is skipped and never added.
            If node.StrIndex <> "0_1" Then
                Dim existed As Boolean = False

                If Not node.StrIndex Is Nothing Then
                    For Each n As jsTreeNode In Nodes
                        ' StrIndex reads as "parent_self": for example "5_9" is put under an
                        ' existing node "0_5", because "5" equals that node's second part. Only
                        ' the top level of Nodes is searched, and only nodes added earlier, so a
                        ' parent must come before its children in the file.
                        If n.StrIndex.Split("_".ToCharArray())(1) = node.StrIndex.Split("_".ToCharArray())(0) Then
                            n.Nodes.Add(node)
                            existed = True
                            n.SelectedImageIndex = 1
                            n.ImageIndex = 1
                            Exit For
                        End If
                    Next
                End If
                ' Without a matching parent, the node joins Nodes at this level.
                If Not existed Then Nodes.Add(node)

            End If


        Next

    End Sub

    Private Sub tvMain_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvMain.AfterExpand
        If e.Node.Nodes.Count > 0 Then
            e.Node.SelectedImageIndex = 2
            e.Node.ImageIndex = 2
        End If
    End Sub

    Private Sub tvMain_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvMain.AfterCollapse
        If e.Node.Nodes.Count > 0 Then
            e.Node.SelectedImageIndex = 1
            e.Node.ImageIndex = 1
        End If
    End Sub

    Private Sub tbShowAndHideMainTv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbShowAndHideMainTv.Click
        Me.scMain.Panel1Collapsed = Not Me.scMain.Panel1Collapsed
        If scMain.Panel1Collapsed Then
            Me.tbShowAndHideMainTv.Image = My.Resources.导航展开
        Else
            Me.tbShowAndHideMainTv.Image = My.Resources.导航关闭
        End If
    End Sub

    Private Sub llLoginOperation_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llLoginOperation.LinkClicked


        ' The link reads "切换" after a successful login, so it either opens the login form or shows
        ' the user menu.
        If llLoginOperation.Text = "登陆" Then
            frmLogin.ShowForm()
            CheckDefaultuser()
            InitUsersMenu()
        End If
        If llLoginOperation.Text = "切换" Then
            tbUsersLogin.ShowDropDown()
        End If
    End Sub

    Private Sub ChangeUser_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim newitem = DirectCast(sender, ToolStripItem)
        CheckDefaultuser(newitem.Text)
        ' More than two items means at least one user follows the login item and separator. The
        ' check mark moves to the chosen name; every other item, the login item included, loses
        ' its image.
        If tbUsersLogin.DropDownItems.Count > 2 Then
            For n As Integer = 0 To tbUsersLogin.DropDownItems.Count - 1
                tbUsersLogin.DropDownItems(n).Image = Nothing
                If tbUsersLogin.DropDownItems(n).Text = newitem.Text Then
                    tbUsersLogin.DropDownItems(n).Image = My.Resources.彩单选中2
                End If
            Next
        End If
    End Sub
    Private Sub Login_Click(ByVal sender As Object, ByVal e As EventArgs)
        frmLogin.ShowForm()
        CheckDefaultuser()
        InitUsersMenu()
    End Sub

    Private Sub tvMain_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvMain.AfterSelect


        Dim node As jsTreeNode = DirectCast(e.Node, jsTreeNode)

        ' Children load on the first selection only; HasProced stops a second load into the same
        ' node.
        If node.childNodesFileName.Length > 0 And node.HasProced = False Then
            LoadTreeNodes(node.childNodesFileName, node.Nodes)
            node.HasProced = True
            node.Expand()
        End If
        ' With DoubleOpen set, single selection only loads children and tvMain_DoubleClick opens
        ' the page.
        If My.Settings.DoubleOpen = False Then OpenBBS()

    End Sub

    Private Sub tvMain_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvMain.DoubleClick
        If My.Settings.DoubleOpen Then OpenBBS()
    End Sub

    Private Sub OpenBBS()
        Dim node As jsTreeNode = DirectCast(Me.tvMain.SelectedNode, jsTreeNode)
        If node Is Nothing Then Exit Sub

        If node.Text = "配置我感兴趣的社区" Then MsgBox("该项目还没有实现！") : Exit Sub


        If node.Text = "短消息" Then tpTip.ShowTP("http://127.0.0.1:" & My.Settings.ServerPort & "/listmessage.aspx", Me.tc) : Exit Sub



        ' A node's data takes precedence over its url, and each is appended to a different base
        ' before being rewritten by U2u.
        If Len(node.data) > 0 Then tpTipsList.ShowTP(U2u(comm.Comm.ZENVIDEX_COMINITY_Forum_URL & node.data), Me.tc) : Exit Sub
        If Len(node.url) > 0 Then tpTipsList.ShowTP(U2u(comm.Comm.ZENVIDEX_COMINITY_URL & node.url), Me.tc) : Exit Sub
    End Sub

    Public Function U2u(ByVal url As String) As String
        Dim localUrl As New Uri(url)
        ' Only path and query are kept, and scheme, host and port are replaced by the loopback
        ' host and the ServerPort setting.
        localUrl = New Uri("http://127.0.0.1:" & My.Settings.ServerPort & localUrl.PathAndQuery)
        ' The whole URL is lowercased, query included: a path "/Forum/List.asp?ID=7" becomes
        ' "/forum/list.asp?id=7".
        Return localUrl.ToString.ToLower
    End Function

    Private Sub tc_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tc.DoubleClick, tc2.DoubleClick
        Dim tc As TabControl = DirectCast(sender, TabControl)
        If tc.SelectedTab Is Nothing Then Exit Sub
        ' Pages of type tpBase close through their own Close; any other tab is disposed directly.
        If TypeOf tc.SelectedTab Is tpBase Then
            Dim tp As tpBase = DirectCast(tc.SelectedTab, tpBase)
            tp.Close()
            Return
        End If
        tc.SelectedTab.Dispose()
    End Sub

    Private Sub FrmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Every close except a Windows shutdown only hides the window, so the tray menu's close
        ' item is the way to exit.
        If e.CloseReason <> CloseReason.WindowsShutDown Then e.Cancel = True : Me.Hide()
    End Sub

    Private Sub NF_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NF.DoubleClick
        Me.Show()
        Me.WindowState = FormWindowState.Maximized
        Me.Activate()
    End Sub

    Private Sub nfcmClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nfcmClose.Click
        ' The icon leaves the tray first: under Mono, one still shown at exit can hang the process.
        If MsgBox("确定关闭？", MsgBoxStyle.OkCancel, "确认") = MsgBoxResult.Ok Then NF.Visible = False : Dispose()
    End Sub

    Private Sub tbUiLayOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUiLayOut.Click
        ' Each layout button saves its value before applying it, so the layout survives a restart.
        My.Settings.LayOut = "211"
        My.Settings.Save()
        initTipLayOut()
    End Sub

    Private Sub tbUiLayOut111_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUiLayOut111.Click
        My.Settings.LayOut = "111"
        My.Settings.Save()
        initTipLayOut()
    End Sub

    Private Sub tbUiLayOut11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbUiLayOut11.Click
        My.Settings.LayOut = "11"
        My.Settings.Save()
        initTipLayOut()

    End Sub

    Private Sub TimerMsg_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMsg.Tick

        ' ticks climbs from 0 to 300 and then returns to 0; the message check runs whenever it is
        ' 0 or 300.
        If ticks Mod 300 = 0 Then

            Dim cm As New ZenvidexMsg
            ' The message button is shown or hidden on each check, and the sound plays from the
            ' relative "wav" folder only when a message exists.
            Me.tbMsg.Visible = cm.CheckHasNewMsg()
            If Me.tbMsg.Visible Then
                My.Computer.Audio.Play(IO.Path.Combine("wav", "新消息.wav"))

            End If
        End If
        If ticks = 300 Then
            ticks = 0
        Else
            ticks += 1
        End If


    End Sub

    Private Sub tbMsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbMsg.Click
        tpTip.ShowTP("http://127.0.0.1:" & My.Settings.ServerPort & "/listmessage.aspx", Me.tc)
        tbMsg.Visible = False
        ' Resetting the counter makes the next tick check for messages again.
        ticks = 0
    End Sub

    Private Sub tb搜索_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tb搜索.Click
        ' The keyword is URL-encoded as GB2312 before the search page opens in the default
        ' browser.
        Process.Start("http://search.zenvidex.net/lt/search.asp?key=" & System.Web.HttpUtility.UrlEncode(tbKw.Text, System.Text.Encoding.GetEncoding("gb2312")))
    End Sub

    Private Sub tbAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbAbout.Click, nfcmAbout.Click
        ' Both the toolbar button and the tray menu item open the same page.
        Process.Start("http://blog.example/software/release.aspx")
    End Sub
End Class
