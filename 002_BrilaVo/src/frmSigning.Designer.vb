<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSigning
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
        Me.b_Ok = New System.Windows.Forms.Button()
        Me.tb_signing = New System.Windows.Forms.TextBox()
        Me.cb_defalut = New System.Windows.Forms.CheckBox()
        Me.b_close = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'b_Ok
        '
        Me.b_Ok.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.b_Ok.Location = New System.Drawing.Point(181, 165)
        Me.b_Ok.Name = "b_Ok"
        Me.b_Ok.Size = New System.Drawing.Size(75, 23)
        Me.b_Ok.TabIndex = 0
        Me.b_Ok.Text = "保存"
        Me.b_Ok.UseVisualStyleBackColor = True
        '
        'tb_signing
        '
        Me.tb_signing.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tb_signing.Location = New System.Drawing.Point(1, 2)
        Me.tb_signing.Multiline = True
        Me.tb_signing.Name = "tb_signing"
        Me.tb_signing.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tb_signing.Size = New System.Drawing.Size(357, 157)
        Me.tb_signing.TabIndex = 1
        '
        'cb_defalut
        '
        Me.cb_defalut.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cb_defalut.AutoSize = True
        Me.cb_defalut.Location = New System.Drawing.Point(21, 165)
        Me.cb_defalut.Name = "cb_defalut"
        Me.cb_defalut.Size = New System.Drawing.Size(72, 16)
        Me.cb_defalut.TabIndex = 2
        Me.cb_defalut.Text = "默认使用"
        Me.cb_defalut.UseVisualStyleBackColor = True
        '
        'b_close
        '
        Me.b_close.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.b_close.Location = New System.Drawing.Point(270, 165)
        Me.b_close.Name = "b_close"
        Me.b_close.Size = New System.Drawing.Size(75, 23)
        Me.b_close.TabIndex = 3
        Me.b_close.Text = "关闭"
        Me.b_close.UseVisualStyleBackColor = True
        '
        'frmSigning
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(359, 191)
        Me.Controls.Add(Me.b_close)
        Me.Controls.Add(Me.cb_defalut)
        Me.Controls.Add(Me.tb_signing)
        Me.Controls.Add(Me.b_Ok)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmSigning"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "签名档"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents b_Ok As System.Windows.Forms.Button
    Friend WithEvents tb_signing As System.Windows.Forms.TextBox
    Friend WithEvents cb_defalut As System.Windows.Forms.CheckBox
    Friend WithEvents b_close As System.Windows.Forms.Button
End Class
