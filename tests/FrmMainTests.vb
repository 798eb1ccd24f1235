Imports System.Threading
Imports BrilaVo

' The main window as the program builds it. Showing it from a test thread hangs in Mono's X11
' driver, so the program itself is started in MainWindowStarts.
Public Class MainWindow
    Implements IDisposable
    ''' <summary>
    ''' The one FrmMain shared by every test of FrmMainTests; each test changes its state, which
    ''' relies on test parallelization being off for the assembly.
    ''' </summary>
    Public ReadOnly Form As New FrmMain

    ' The tree's cache lies under the program's folder, here the test runner's.
    Public Sub New()
        ' Deleting the folder recursively means no node file cached by an earlier run is there
        ' when the tests load the tree.
        If IO.Directory.Exists(IO.Path.Combine(Application.StartupPath, "tree")) Then IO.Directory.Delete(IO.Path.Combine(Application.StartupPath, "tree"), True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes the fixture after the last test of the class, and that disposes the form.
        Form.Dispose()
    End Sub
End Class

''' <summary>
''' The tests run in turn against the same window, so tab counts are read at the start of a test and
''' not assumed.
''' </summary>
Public Class FrmMainTests
    Implements IClassFixture(Of MainWindow)
    Private ReadOnly f As FrmMain

    Public Sub New(ByVal w As MainWindow)
        f = w.Form
    End Sub

    <Fact>
    Public Sub LayoutButtonsSetPanelsAndMoveTabs()
        ' Puts a page in the second tab control so the test can see layout 11 move it into the
        ' first.
        f.tc2.TabPages.Add(New TabPage("moved"))
        ' Layout 11 saves "11", collapses spSec's second panel and moves every tab of tc2 to the
        ' end of tc.
        f.tbUiLayOut11.PerformClick()
        Assert.Equal("11", BrilaVo.My.MySettings.Default.LayOut)
        Assert.True(f.spSec.Panel2Collapsed)
        Assert.Equal(0, f.tc2.TabPages.Count)
        Assert.Equal("moved", f.tc.TabPages(f.tc.TabPages.Count - 1).Text)
        ' Layout 111 opens the second panel again, split vertically.
        f.tbUiLayOut111.PerformClick()
        Assert.False(f.spSec.Panel2Collapsed)
        Assert.Equal(Orientation.Vertical, f.spSec.Orientation)
        ' The plain layout button switches to a horizontal split and saves "211".
        f.tbUiLayOut.PerformClick()
        Assert.Equal(Orientation.Horizontal, f.spSec.Orientation)
        Assert.Equal("211", BrilaVo.My.MySettings.Default.LayOut)
    End Sub

    <Fact>
    Public Sub TabOpensSelectedAndClosesOnDoubleClick()
        Dim n As Integer = f.tc.TabPages.Count
        ' ShowTP is expected to add the page as a new tpTip tab of tc and to select it.
        tpTip.ShowTP("http://127.0.0.1:" & BrilaVo.My.MySettings.Default.ServerPort & "/listmessage.aspx", f.tc)
        Assert.Equal(n + 1, f.tc.TabPages.Count)
        Assert.IsType(Of tpTip)(f.tc.SelectedTab)
        ' The private double-click handler is called through reflection and is expected to close
        ' the selected tab, so the count drops back to n.
        GetType(FrmMain).GetMethod("tc_DoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.tc, EventArgs.Empty})
        Assert.Equal(n, f.tc.TabPages.Count)
    End Sub

    <Fact>
    Public Sub ProgramStartsWithItsPageServerAndCachesTheTree()
        ' Without ZENVIDEX.mdb in the working folder the window closes after its message box.
        Environment.CurrentDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        ' This is a new form, not the fixture's, because the load is expected to close and dispose
        ' it.
        Dim g As New FrmMain
        Dim t As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler t.Tick, Sub() Application.OpenForms.Cast(Of Form)().Last().Close()
        t.Start()
        Try
            ' FrmMain_Load is private and is called directly; it starts the page server held in
            ' the private field server before the window closes.
            GetType(FrmMain).GetMethod("FrmMain_Load", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {g, EventArgs.Empty})
        Finally
            t.Dispose()
            ' Closing that server's listener in the Finally block frees ServerPort, so the program
            ' started below can bind the same port.
            DirectCast(GetType(FrmMain).GetField("server", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(g), WebServer).HttpServer.Close()
        End Try
        Assert.True(g.IsDisposed)
        ' The window closed before loading any of the tree.
        Assert.Equal(0, g.tvMain.Nodes.Count)

        ' A working folder with a copy of the empty database lets the program start normally this
        ' time.
        InFreshDatabase()
        ' begin.js under the build folder is deleted first, so its presence at the end proves the
        ' running program wrote it again.
        Dim cache As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tree", "TreeNodeData", "begin.js")
        IO.File.Delete(cache)
        ' Reading Site runs the Stand module's initializer, which starts the site server before
        ' the program is launched.
        Assert.NotNull(Site)
        ' Runs the built program as a separate process under the mono runtime, with the fresh
        ' database folder as its working folder.
        Dim p As Diagnostics.Process = Diagnostics.Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BrilaVo.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = Environment.CurrentDirectory})
        Try
            Dim h As New BrilaVo.comm.HttpProc("http://127.0.0.1:" & BrilaVo.My.MySettings.Default.ServerPort & "/listmessage.aspx")
            ' Polls once a second for up to 60 seconds until the program's server serves the
            ' message page and the cache file exists, or until the process has exited.
            For n As Integer = 1 To 60
                If (h.Proc().Contains("<title>短消息</title>") And IO.File.Exists(cache)) Or p.HasExited Then Exit For
                Thread.Sleep(1000)
            Next
            ' ResHtml keeps the last response, so after a timeout the assertion shows what was
            ' actually served.
            Assert.Contains("<title>短消息</title>", h.ResHtml)
            Assert.Contains("tree.nodes['1_2']", IO.File.ReadAllText(cache))
        Finally
            ' The program is killed if still running, so it does not keep ServerPort past the
            ' test.
            If Not p.HasExited Then p.Kill()
        End Try
    End Sub
    ''' <summary>
    ''' Calls a private instance method of the shared form by name, passing args as its parameters.
    ''' </summary>
    Private Sub Run(ByVal method As String, ByVal ParamArray args() As Object)
        GetType(FrmMain).GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, args)
    End Sub

    ''' <summary>
    ''' Joins the node texts with commas, so two child nodes VB and C# give "VB,C#".
    ''' </summary>
    Private Shared Function Texts(ByVal nodes As TreeNodeCollection) As String
        Return String.Join(",", nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
    End Function

    <Fact>
    Public Sub TreeNodesLoadTheirChildrenAndOpenTheirPages()
        f.tvMain.Nodes.Clear()
        Run("LoadTreeNodes", "begin.js", f.tvMain.Nodes, False)
        Assert.Equal("我感兴趣的社区,短消息,配置我感兴趣的社区,.NET技术,Web开发,我的问题", Texts(f.tvMain.Nodes))
        ' Index 3 is the fourth top-level node, the .NET category in the list asserted above.
        Dim cls As comm.jsTreeNode = DirectCast(f.tvMain.Nodes(3), comm.jsTreeNode)
        Dim n As Integer = f.tc.TabPages.Count
        f.tvMain.SelectedNode = cls
        ' Running AfterSelect on the category is expected to load its children from their node
        ' file and to open a tpTipsList tab.
        Run("tvMain_AfterSelect", f.tvMain, New TreeViewEventArgs(cls))
        Assert.Equal("VB,C#", Texts(cls.Nodes))
        Assert.IsType(Of tpTipsList)(f.tc.SelectedTab)
        f.tvMain.SelectedNode = cls.Nodes(0)
        Assert.Equal("http://127.0.0.1:" & BrilaVo.My.MySettings.Default.ServerPort & "/expert/forumlist.asp?typenum=1&roomid=11",
                     f.U2u("http://community.zenvidex.net/Expert/ForumList.asp?typenum=1&" & DirectCast(cls.Nodes(0), comm.jsTreeNode).data))
    End Sub

    <Fact>
    Public Sub DefaultUserIsWelcomedWithHisRoomsAndCanBeSwitched()
        ' A fresh database, so only the two users saved here exist.
        InFreshDatabase()
        Dim da As New Da_TB_LoginUser
        Dim alice As entity_TB_LoginUser = LoginAs("alice", "alice123")
        ' &HFF marks the default user, as the saved list in LoginUserTests reads 255 for it and 0
        ' for the others.
        alice.Default = &HFF
        da.addNew(alice)
        da.addNew(LoginAs("bob", "bob123"))
        ' Sets frmLogin's shared _HistoryUsers field to Nothing before the check, so nothing left
        ' in it by an earlier test affects the lookup.
        GetType(frmLogin).GetField("_HistoryUsers", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        f.tvMain.Nodes.Clear()
        Run("LoadTreeNodes", "begin.js", f.tvMain.Nodes, False)
        ' With an empty name, CheckDefaultuser is expected to greet the default user and list that
        ' user's rooms under the first node.
        Run("CheckDefaultuser", "")
        Assert.Equal("欢迎：alice", f.lLoginText.Text)
        Assert.Equal("VB,ASP.NET", Texts(f.tvMain.Nodes(0).Nodes))
        ' Switching takes the user name from the text of the clicked menu item.
        Run("ChangeUser_Click", New ToolStripMenuItem("bob"), EventArgs.Empty)
        Assert.Equal("欢迎：bob", f.lLoginText.Text)
        Assert.Equal("C#", Texts(f.tvMain.Nodes(0).Nodes))
        ' After the switch, CL holds the second user's cookies, with that user's id.
        Assert.Equal("1002", comm.Comm.CL("userid").Value)
        ' A name with no saved user gives Nothing.
        Assert.Null(frmLogin.DefaultUser("nobody"))
        da.Del(alice)
        GetType(frmLogin).GetField("_HistoryUsers", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        ' After the default user is deleted and the field is reset again, no saved user is
        ' default, so DefaultUser gives Nothing.
        Assert.Null(frmLogin.DefaultUser())
    End Sub
    <Fact>
    Public Sub MessageCheckShowsTheButtonAndPlaysTheSound()
        ' The build folder becomes the working folder so the relative wav path resolves for the
        ' sound.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Assert.True(IO.File.Exists(IO.Path.Combine("wav", "新消息.wav")))
        comm.Comm.SetDefuser(LoginAs("bob", "bob123"))
        ' One user sends a message to another, so the recipient logged in next has a new one.
        Call New ZenvidexMsg().PostMsg("dave", "请看一下")
        comm.Comm.SetDefuser(LoginAs("dave", "dave123"))
        ' Sets the form's private ticks counter to 0 before the tick; with it, this single tick is
        ' expected to find the message and show tbMsg.
        GetType(FrmMain).GetField("ticks", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, 0)
        Run("TimerMsg_Tick", f.TimerMsg, EventArgs.Empty)
        Assert.True(f.tbMsg.Available)
        ' Clicking the button hides it and opens the message page as a tpTip tab.
        Run("tbMsg_Click", f.tbMsg, EventArgs.Empty)
        Assert.False(f.tbMsg.Available)
        Assert.IsType(Of tpTip)(f.tc.SelectedTab)
    End Sub
    <Fact>
    Public Sub ClosingTheWindowHidesIt()
        Dim e As New FormClosingEventArgs(CloseReason.UserClosing, False)
        ' A close by the user is cancelled through the event arguments, and the form is hidden
        ' instead.
        GetType(Form).GetMethod("OnFormClosing", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {e})
        Assert.True(e.Cancel)
        Assert.False(f.Visible)
    End Sub
    <Fact>
    Public Sub SearchHandsTheGb2312KeywordToTheBrowser()
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())
        Dim opened As String = IO.Path.Combine(dir, "opened")
        Dim path As String = Environment.GetEnvironmentVariable("PATH")
        IO.Directory.CreateDirectory(dir)
        ' A fake xdg-open that writes its first argument to a .part file and then renames it, so
        ' the polling below never reads a half-written URL.
        IO.File.WriteAllText(IO.Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "printf %s ""$1"" > " & opened & ".part && mv " & opened & ".part " & opened & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & IO.Path.Combine(dir, "xdg-open")).WaitForExit()
        ' The fake's folder goes first on PATH, so the browser launch finds it before any real
        ' xdg-open.
        Environment.SetEnvironmentVariable("PATH", dir & ":" & path)
        Try
            Run("tb搜索_Click", f.tb搜索, EventArgs.Empty)
            ' Waits up to five seconds, checking every 100 ms, for the launched script to write
            ' the file.
            For n As Integer = 1 To 50
                If IO.File.Exists(opened) Then Exit For
                Thread.Sleep(100)
            Next
            ' The keyword is expected percent-encoded from its GB2312 bytes, with lower-case hex
            ' digits.
            Assert.Equal("http://search.zenvidex.net/lt/search.asp?key=csdn%d0%a1%d6%fa%ca%d6", IO.File.ReadAllText(opened))
        Finally
            ' PATH is restored even if the wait or the assertion fails.
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub
End Class
