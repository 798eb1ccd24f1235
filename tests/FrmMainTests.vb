Imports System.Threading
Imports BrilaVo

' The main window as the program builds it. Showing it from a test thread hangs in Mono's X11
' driver, so the program itself is started in MainWindowStarts.
Public Class MainWindow
    Implements IDisposable
    Public ReadOnly Form As New FrmMain

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub
End Class

Public Class FrmMainTests
    Implements IClassFixture(Of MainWindow)
    Private ReadOnly f As FrmMain

    Public Sub New(ByVal w As MainWindow)
        f = w.Form
    End Sub

    <Fact>
    Public Sub LayoutButtonsSetPanelsAndMoveTabs()
        f.tc2.TabPages.Add(New TabPage("moved"))
        f.tbUiLayOut11.PerformClick()
        Assert.Equal("11", BrilaVo.My.MySettings.Default.LayOut)
        Assert.True(f.spSec.Panel2Collapsed)
        Assert.Equal(0, f.tc2.TabPages.Count)
        Assert.Equal("moved", f.tc.TabPages(f.tc.TabPages.Count - 1).Text)
        f.tbUiLayOut111.PerformClick()
        Assert.False(f.spSec.Panel2Collapsed)
        Assert.Equal(Orientation.Vertical, f.spSec.Orientation)
        f.tbUiLayOut.PerformClick()
        Assert.Equal(Orientation.Horizontal, f.spSec.Orientation)
        Assert.Equal("211", BrilaVo.My.MySettings.Default.LayOut)
    End Sub

    <Fact>
    Public Sub TabOpensSelectedAndClosesOnDoubleClick()
        Dim n As Integer = f.tc.TabPages.Count
        tpTip.ShowTP("http://127.0.0.1:" & BrilaVo.My.MySettings.Default.ServerPort & "/listmessage.aspx", f.tc)
        Assert.Equal(n + 1, f.tc.TabPages.Count)
        Assert.IsType(Of tpTip)(f.tc.SelectedTab)
        GetType(FrmMain).GetMethod("tc_DoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {f.tc, EventArgs.Empty})
        Assert.Equal(n, f.tc.TabPages.Count)
    End Sub

    <Fact>
    Public Sub ProgramStartsWithItsPageServer()
        InFreshDatabase()
        Dim p As Process = Process.Start(New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BrilaVo.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = Environment.CurrentDirectory})
        Try
            Dim h As New BrilaVo.comm.HttpProc("http://127.0.0.1:" & BrilaVo.My.MySettings.Default.ServerPort & "/listmessage.aspx")
            For n As Integer = 1 To 60
                If h.Proc().Contains("<title>短消息</title>") Or p.HasExited Then Exit For
                Thread.Sleep(1000)
            Next
            Assert.Contains("<title>短消息</title>", h.ResHtml)
        Finally
            If Not p.HasExited Then p.Kill()
        End Try
    End Sub
End Class
