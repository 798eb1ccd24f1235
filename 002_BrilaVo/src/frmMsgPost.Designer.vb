Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMsgPost
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.b_OK = New System.Windows.Forms.Button()
        Me.tb_Coutent = New System.Windows.Forms.TextBox()
        Me.l_to = New System.Windows.Forms.Label()
        Me.tb_To = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'b_OK
        '
        Me.b_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.b_OK.Location = New System.Drawing.Point(304, 9)
        Me.b_OK.Name = "b_OK"
        Me.b_OK.Size = New System.Drawing.Size(75, 23)
        Me.b_OK.TabIndex = 0
        Me.b_OK.Text = "发送"
        Me.b_OK.UseVisualStyleBackColor = True
        '
        'tb_Coutent
        '
        Me.tb_Coutent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tb_Coutent.Location = New System.Drawing.Point(3, 36)
        Me.tb_Coutent.Multiline = True
        Me.tb_Coutent.Name = "tb_Coutent"
        Me.tb_Coutent.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tb_Coutent.Size = New System.Drawing.Size(376, 195)
        Me.tb_Coutent.TabIndex = 1
        '
        'l_to
        '
        Me.l_to.AutoSize = True
        Me.l_to.Location = New System.Drawing.Point(1, 9)
        Me.l_to.Name = "l_to"
        Me.l_to.Size = New System.Drawing.Size(53, 12)
        Me.l_to.TabIndex = 2
        Me.l_to.Text = "发送给："
        '
        'tb_To
        '
        Me.tb_To.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tb_To.Location = New System.Drawing.Point(60, 9)
        Me.tb_To.Name = "tb_To"
        Me.tb_To.Size = New System.Drawing.Size(238, 21)
        Me.tb_To.TabIndex = 3
        '
        'frmMsgPost
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 234)
        Me.Controls.Add(Me.tb_To)
        Me.Controls.Add(Me.l_to)
        Me.Controls.Add(Me.tb_Coutent)
        Me.Controls.Add(Me.b_OK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMsgPost"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "发送短消息"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents b_OK As System.Windows.Forms.Button
    Friend WithEvents tb_Coutent As System.Windows.Forms.TextBox
    Friend WithEvents l_to As System.Windows.Forms.Label
    Friend WithEvents tb_To As System.Windows.Forms.TextBox
End Class
