<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        If serverThread.IsAlive Then serverThread.Abort()


        MyBase.Dispose(disposing)

    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Me.tvMain = New System.Windows.Forms.TreeView
        Me.RES_IMGS_TREENODES = New System.Windows.Forms.ImageList(Me.components)
        Me.scMain = New System.Windows.Forms.SplitContainer
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel
        Me.lLoginText = New System.Windows.Forms.Label
        Me.llLoginOperation = New System.Windows.Forms.LinkLabel
        Me.spSec = New System.Windows.Forms.SplitContainer
        Me.tc = New System.Windows.Forms.TabControl
        Me.tc2 = New System.Windows.Forms.TabControl
        Me.ToolBar = New System.Windows.Forms.ToolStrip
        Me.tbShowAndHideMainTv = New System.Windows.Forms.ToolStripButton
        Me.tbUsersLogin = New System.Windows.Forms.ToolStripDropDownButton
        Me.tbMsg = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tbUiLayOut = New System.Windows.Forms.ToolStripButton
        Me.tbUiLayOut111 = New System.Windows.Forms.ToolStripButton
        Me.tbUiLayOut11 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.tbKw = New System.Windows.Forms.ToolStripTextBox
        Me.tb搜索 = New System.Windows.Forms.ToolStripButton
        Me.tbAbout = New System.Windows.Forms.ToolStripButton
        Me.MainMenu = New System.Windows.Forms.MenuStrip
        Me.DdddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NF = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.nfcm = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.nfcmClose = New System.Windows.Forms.ToolStripMenuItem
        Me.nfcmAbout = New System.Windows.Forms.ToolStripMenuItem
        Me.显示ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TimerMsg = New System.Windows.Forms.Timer(Me.components)
        Me.scMain.Panel1.SuspendLayout()
        Me.scMain.Panel2.SuspendLayout()
        Me.scMain.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.spSec.Panel1.SuspendLayout()
        Me.spSec.Panel2.SuspendLayout()
        Me.spSec.SuspendLayout()
        Me.ToolBar.SuspendLayout()
        Me.MainMenu.SuspendLayout()
        Me.nfcm.SuspendLayout()
        Me.SuspendLayout()
        '
        'tvMain
        '
        Me.tvMain.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvMain.ImageIndex = 0
        Me.tvMain.ImageList = Me.RES_IMGS_TREENODES
        Me.tvMain.Location = New System.Drawing.Point(0, 25)
        Me.tvMain.Name = "tvMain"
        Me.tvMain.SelectedImageIndex = 0
        Me.tvMain.Size = New System.Drawing.Size(146, 424)
        Me.tvMain.TabIndex = 2
        '
        'RES_IMGS_TREENODES
        '
        Me.RES_IMGS_TREENODES.ImageStream = CType(resources.GetObject("RES_IMGS_TREENODES.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.RES_IMGS_TREENODES.TransparentColor = System.Drawing.Color.Transparent
        Me.RES_IMGS_TREENODES.Images.SetKeyName(0, "2.gif")
        Me.RES_IMGS_TREENODES.Images.SetKeyName(1, "0.gif")
        Me.RES_IMGS_TREENODES.Images.SetKeyName(2, "1.gif")
        '
        'scMain
        '
        Me.scMain.BackColor = System.Drawing.SystemColors.Desktop
        Me.scMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.scMain.Location = New System.Drawing.Point(0, 39)
        Me.scMain.Name = "scMain"
        '
        'scMain.Panel1
        '
        Me.scMain.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.scMain.Panel1.Controls.Add(Me.tvMain)
        Me.scMain.Panel1.Controls.Add(Me.FlowLayoutPanel1)
        Me.scMain.Panel1MinSize = 150
        '
        'scMain.Panel2
        '
        Me.scMain.Panel2.Controls.Add(Me.spSec)
        Me.scMain.Size = New System.Drawing.Size(641, 449)
        Me.scMain.SplitterDistance = 150
        Me.scMain.TabIndex = 3
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.lLoginText)
        Me.FlowLayoutPanel1.Controls.Add(Me.llLoginOperation)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(150, 29)
        Me.FlowLayoutPanel1.TabIndex = 4
        '
        'lLoginText
        '
        Me.lLoginText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lLoginText.AutoSize = True
        Me.lLoginText.Location = New System.Drawing.Point(3, 0)
        Me.lLoginText.Name = "lLoginText"
        Me.lLoginText.Size = New System.Drawing.Size(107, 12)
        Me.lLoginText.TabIndex = 3
        Me.lLoginText.Text = "欢迎来到CSDN社区!"
        '
        'llLoginOperation
        '
        Me.llLoginOperation.AutoSize = True
        Me.llLoginOperation.Location = New System.Drawing.Point(3, 12)
        Me.llLoginOperation.Name = "llLoginOperation"
        Me.llLoginOperation.Size = New System.Drawing.Size(32, 12)
        Me.llLoginOperation.TabIndex = 0
        Me.llLoginOperation.TabStop = True
        Me.llLoginOperation.Text = "登陆"
        '
        'spSec
        '
        Me.spSec.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spSec.Location = New System.Drawing.Point(0, 0)
        Me.spSec.Name = "spSec"
        Me.spSec.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'spSec.Panel1
        '
        Me.spSec.Panel1.Controls.Add(Me.tc)
        '
        'spSec.Panel2
        '
        Me.spSec.Panel2.Controls.Add(Me.tc2)
        Me.spSec.Size = New System.Drawing.Size(487, 449)
        Me.spSec.SplitterDistance = 132
        Me.spSec.TabIndex = 1
        '
        'tc
        '
        Me.tc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tc.Location = New System.Drawing.Point(0, 0)
        Me.tc.Multiline = True
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.ShowToolTips = True
        Me.tc.Size = New System.Drawing.Size(487, 132)
        Me.tc.TabIndex = 0
        '
        'tc2
        '
        Me.tc2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tc2.Location = New System.Drawing.Point(0, 0)
        Me.tc2.Multiline = True
        Me.tc2.Name = "tc2"
        Me.tc2.SelectedIndex = 0
        Me.tc2.ShowToolTips = True
        Me.tc2.Size = New System.Drawing.Size(487, 313)
        Me.tc2.TabIndex = 1
        '
        'ToolBar
        '
        Me.ToolBar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbShowAndHideMainTv, Me.tbUsersLogin, Me.tbMsg, Me.ToolStripSeparator1, Me.tbUiLayOut, Me.tbUiLayOut111, Me.tbUiLayOut11, Me.ToolStripSeparator2, Me.ToolStripLabel1, Me.tbKw, Me.tb搜索, Me.tbAbout})
        Me.ToolBar.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar.Name = "ToolBar"
        Me.ToolBar.Size = New System.Drawing.Size(641, 39)
        Me.ToolBar.TabIndex = 4
        '
        'tbShowAndHideMainTv
        '
        Me.tbShowAndHideMainTv.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbShowAndHideMainTv.Image = My.Resources.导航展开
        Me.tbShowAndHideMainTv.ImageTransparentColor = System.Drawing.Color.Black
        Me.tbShowAndHideMainTv.Name = "tbShowAndHideMainTv"
        Me.tbShowAndHideMainTv.Size = New System.Drawing.Size(36, 36)
        Me.tbShowAndHideMainTv.ToolTipText = "显示/隐藏主导航"
        '
        'tbUsersLogin
        '
        Me.tbUsersLogin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbUsersLogin.Image = My.Resources.用户管理
        Me.tbUsersLogin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbUsersLogin.Name = "tbUsersLogin"
        Me.tbUsersLogin.Size = New System.Drawing.Size(45, 36)
        Me.tbUsersLogin.ToolTipText = "管理登陆用户"
        '
        'tbMsg
        '
        Me.tbMsg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbMsg.Image = My.Resources.Xianhua
        Me.tbMsg.ImageTransparentColor = System.Drawing.Color.Black
        Me.tbMsg.Name = "tbMsg"
        Me.tbMsg.Size = New System.Drawing.Size(36, 36)
        Me.tbMsg.Text = "查看新消息"
        Me.tbMsg.Visible = False
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'tbUiLayOut
        '
        Me.tbUiLayOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbUiLayOut.Image = My.Resources.布局211
        Me.tbUiLayOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbUiLayOut.Name = "tbUiLayOut"
        Me.tbUiLayOut.Size = New System.Drawing.Size(36, 36)
        Me.tbUiLayOut.Text = "更改布局"
        '
        'tbUiLayOut111
        '
        Me.tbUiLayOut111.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbUiLayOut111.Image = My.Resources.布局111
        Me.tbUiLayOut111.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbUiLayOut111.Name = "tbUiLayOut111"
        Me.tbUiLayOut111.Size = New System.Drawing.Size(36, 36)
        Me.tbUiLayOut111.Text = "更改布局"
        '
        'tbUiLayOut11
        '
        Me.tbUiLayOut11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbUiLayOut11.Image = My.Resources.布局11
        Me.tbUiLayOut11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbUiLayOut11.Name = "tbUiLayOut11"
        Me.tbUiLayOut11.Size = New System.Drawing.Size(36, 36)
        Me.tbUiLayOut11.Text = "切换布局"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(41, 36)
        Me.ToolStripLabel1.Text = "搜索："
        '
        'tbKw
        '
        Me.tbKw.Name = "tbKw"
        Me.tbKw.Size = New System.Drawing.Size(100, 39)
        Me.tbKw.Text = "csdn小助手"
        '
        'tb搜索
        '
        Me.tb搜索.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.tb搜索.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tb搜索.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tb搜索.Name = "tb搜索"
        Me.tb搜索.Size = New System.Drawing.Size(33, 36)
        Me.tb搜索.Text = "搜索"
        '
        'tbAbout
        '
        Me.tbAbout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAbout.Image = CType(resources.GetObject("tbAbout.Image"), System.Drawing.Image)
        Me.tbAbout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAbout.Name = "tbAbout"
        Me.tbAbout.Size = New System.Drawing.Size(36, 36)
        Me.tbAbout.ToolTipText = "去软件发布页"
        '
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DdddToolStripMenuItem})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(641, 24)
        Me.MainMenu.TabIndex = 0
        Me.MainMenu.Visible = False
        '
        'DdddToolStripMenuItem
        '
        Me.DdddToolStripMenuItem.Name = "DdddToolStripMenuItem"
        Me.DdddToolStripMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.DdddToolStripMenuItem.Text = "dddd"
        Me.DdddToolStripMenuItem.Visible = False
        '
        'NF
        '
        Me.NF.ContextMenuStrip = Me.nfcm
        Me.NF.Icon = CType(resources.GetObject("NF.Icon"), System.Drawing.Icon)
        Me.NF.Text = "CSDN论坛助手 V3.0"
        Me.NF.Visible = True
        '
        'nfcm
        '
        Me.nfcm.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.nfcmClose, Me.nfcmAbout})
        Me.nfcm.Name = "ContextMenuStrip1"
        Me.nfcm.Size = New System.Drawing.Size(95, 48)
        '
        'nfcmClose
        '
        Me.nfcmClose.Name = "nfcmClose"
        Me.nfcmClose.Size = New System.Drawing.Size(94, 22)
        Me.nfcmClose.Text = "关闭"
        '
        'nfcmAbout
        '
        Me.nfcmAbout.Name = "nfcmAbout"
        Me.nfcmAbout.Size = New System.Drawing.Size(94, 22)
        Me.nfcmAbout.Text = "关于"
        '
        '显示ToolStripMenuItem
        '
        Me.显示ToolStripMenuItem.Name = "显示ToolStripMenuItem"
        Me.显示ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.显示ToolStripMenuItem.Text = "显示"
        '
        'TimerMsg
        '
        Me.TimerMsg.Interval = 1000
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(641, 488)
        Me.Controls.Add(Me.scMain)
        Me.Controls.Add(Me.ToolBar)
        Me.Controls.Add(Me.MainMenu)
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "FrmMain"
        Me.Text = "CSDN论坛小助手 V3.0"
        Me.scMain.Panel1.ResumeLayout(False)
        Me.scMain.Panel2.ResumeLayout(False)
        Me.scMain.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.spSec.Panel1.ResumeLayout(False)
        Me.spSec.Panel2.ResumeLayout(False)
        Me.spSec.ResumeLayout(False)
        Me.ToolBar.ResumeLayout(False)
        Me.ToolBar.PerformLayout()
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.nfcm.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tvMain As System.Windows.Forms.TreeView
    Friend WithEvents scMain As System.Windows.Forms.SplitContainer
    Friend WithEvents RES_IMGS_TREENODES As System.Windows.Forms.ImageList
    Friend WithEvents lLoginText As System.Windows.Forms.Label
    Friend WithEvents llLoginOperation As System.Windows.Forms.LinkLabel
    Friend WithEvents ToolBar As System.Windows.Forms.ToolStrip
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents tbShowAndHideMainTv As System.Windows.Forms.ToolStripButton
    Friend WithEvents DdddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbUsersLogin As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tc As System.Windows.Forms.TabControl
    Friend WithEvents NF As System.Windows.Forms.NotifyIcon
    Friend WithEvents nfcmClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents nfcm As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents nfcmAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents spSec As System.Windows.Forms.SplitContainer
    Friend WithEvents tc2 As System.Windows.Forms.TabControl
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbUiLayOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbUiLayOut111 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbUiLayOut11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tbMsg As System.Windows.Forms.ToolStripButton
    Friend WithEvents TimerMsg As System.Windows.Forms.Timer
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbKw As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tb搜索 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbAbout As System.Windows.Forms.ToolStripButton

End Class
