<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfig
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdOk = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.grpMultiDisplay = New System.Windows.Forms.GroupBox()
        Me.radAllDisplay = New System.Windows.Forms.RadioButton()
        Me.radEveryDisplay = New System.Windows.Forms.RadioButton()
        Me.tabctrlDisplays = New System.Windows.Forms.TabControl()
        Me.tabctrlAllDisplay = New System.Windows.Forms.TabControl()
        Me.grpMultiDisplay.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(712, 457)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(80, 30)
        Me.cmdOk.TabIndex = 301
        Me.cmdOk.Text = "OK"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(799, 457)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 30)
        Me.cmdCancel.TabIndex = 302
        Me.cmdCancel.Text = "キャンセル"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'grpMultiDisplay
        '
        Me.grpMultiDisplay.Controls.Add(Me.radAllDisplay)
        Me.grpMultiDisplay.Controls.Add(Me.radEveryDisplay)
        Me.grpMultiDisplay.Location = New System.Drawing.Point(12, 12)
        Me.grpMultiDisplay.Name = "grpMultiDisplay"
        Me.grpMultiDisplay.Size = New System.Drawing.Size(244, 62)
        Me.grpMultiDisplay.TabIndex = 0
        Me.grpMultiDisplay.TabStop = False
        Me.grpMultiDisplay.Text = "マルチディスプレイ対応"
        '
        'radAllDisplay
        '
        Me.radAllDisplay.AutoSize = True
        Me.radAllDisplay.Location = New System.Drawing.Point(6, 18)
        Me.radAllDisplay.Name = "radAllDisplay"
        Me.radAllDisplay.Size = New System.Drawing.Size(186, 16)
        Me.radAllDisplay.TabIndex = 1
        Me.radAllDisplay.TabStop = True
        Me.radAllDisplay.Text = "ディスプレイ全体として設定する(&M)"
        Me.radAllDisplay.UseVisualStyleBackColor = True
        '
        'radEveryDisplay
        '
        Me.radEveryDisplay.AutoSize = True
        Me.radEveryDisplay.Location = New System.Drawing.Point(6, 40)
        Me.radEveryDisplay.Name = "radEveryDisplay"
        Me.radEveryDisplay.Size = New System.Drawing.Size(155, 16)
        Me.radEveryDisplay.TabIndex = 2
        Me.radEveryDisplay.TabStop = True
        Me.radEveryDisplay.Text = "ディスプレイ毎に設定する(&E)"
        Me.radEveryDisplay.UseVisualStyleBackColor = True
        '
        'tabctrlDisplays
        '
        Me.tabctrlDisplays.Location = New System.Drawing.Point(11, 80)
        Me.tabctrlDisplays.Name = "tabctrlDisplays"
        Me.tabctrlDisplays.SelectedIndex = 0
        Me.tabctrlDisplays.Size = New System.Drawing.Size(868, 358)
        Me.tabctrlDisplays.TabIndex = 200
        '
        'tabctrlAllDisplay
        '
        Me.tabctrlAllDisplay.Location = New System.Drawing.Point(11, 80)
        Me.tabctrlAllDisplay.Name = "tabctrlAllDisplay"
        Me.tabctrlAllDisplay.SelectedIndex = 0
        Me.tabctrlAllDisplay.Size = New System.Drawing.Size(868, 358)
        Me.tabctrlAllDisplay.TabIndex = 100
        '
        'frmConfig
        '
        Me.AcceptButton = Me.cmdOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(891, 499)
        Me.Controls.Add(Me.tabctrlAllDisplay)
        Me.Controls.Add(Me.grpMultiDisplay)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.tabctrlDisplays)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConfig"
        Me.grpMultiDisplay.ResumeLayout(False)
        Me.grpMultiDisplay.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdOk As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents grpMultiDisplay As GroupBox
    Friend WithEvents radAllDisplay As RadioButton
    Friend WithEvents radEveryDisplay As RadioButton
    Friend WithEvents tabctrlDisplays As TabControl
    Friend WithEvents tabctrlAllDisplay As TabControl
End Class
