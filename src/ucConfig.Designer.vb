<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucConfig
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstAll = New System.Windows.Forms.ListBox()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdDelete = New System.Windows.Forms.Button()
        Me.cmdDown = New System.Windows.Forms.Button()
        Me.cboScreens = New System.Windows.Forms.ComboBox()
        Me.cmdUp = New System.Windows.Forms.Button()
        Me.lblScreens = New System.Windows.Forms.Label()
        Me.lstScreens = New System.Windows.Forms.ListBox()
        Me.cmdConfig = New System.Windows.Forms.Button()
        Me.cmdPreview = New System.Windows.Forms.Button()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.lblScreenInfo = New System.Windows.Forms.Label()
        Me.pnlPreview.SuspendLayout()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstAll
        '
        Me.lstAll.FormattingEnabled = True
        Me.lstAll.ItemHeight = 12
        Me.lstAll.Location = New System.Drawing.Point(14, 71)
        Me.lstAll.Name = "lstAll"
        Me.lstAll.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAll.Size = New System.Drawing.Size(200, 208)
        Me.lstAll.Sorted = True
        Me.lstAll.TabIndex = 1
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(220, 130)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(87, 30)
        Me.cmdAdd.TabIndex = 2
        Me.cmdAdd.Text = "追加(&A) >>"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(220, 180)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(87, 30)
        Me.cmdDelete.TabIndex = 3
        Me.cmdDelete.Text = "<< 削除(&R)"
        Me.cmdDelete.UseVisualStyleBackColor = True
        '
        'cmdDown
        '
        Me.cmdDown.Location = New System.Drawing.Point(519, 180)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.Size = New System.Drawing.Size(48, 30)
        Me.cmdDown.TabIndex = 8
        Me.cmdDown.Text = "↓"
        Me.cmdDown.UseVisualStyleBackColor = True
        '
        'cboScreens
        '
        Me.cboScreens.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScreens.FormattingEnabled = True
        Me.cboScreens.Location = New System.Drawing.Point(313, 45)
        Me.cboScreens.Name = "cboScreens"
        Me.cboScreens.Size = New System.Drawing.Size(200, 20)
        Me.cboScreens.TabIndex = 5
        '
        'cmdUp
        '
        Me.cmdUp.Location = New System.Drawing.Point(519, 130)
        Me.cmdUp.Name = "cmdUp"
        Me.cmdUp.Size = New System.Drawing.Size(48, 30)
        Me.cmdUp.TabIndex = 7
        Me.cmdUp.Text = "↑"
        Me.cmdUp.UseVisualStyleBackColor = True
        '
        'lblScreens
        '
        Me.lblScreens.AutoSize = True
        Me.lblScreens.Location = New System.Drawing.Point(311, 30)
        Me.lblScreens.Name = "lblScreens"
        Me.lblScreens.Size = New System.Drawing.Size(83, 12)
        Me.lblScreens.TabIndex = 4
        Me.lblScreens.Text = "画面分割数(&N):"
        '
        'lstScreens
        '
        Me.lstScreens.FormattingEnabled = True
        Me.lstScreens.ItemHeight = 12
        Me.lstScreens.Location = New System.Drawing.Point(313, 71)
        Me.lstScreens.Name = "lstScreens"
        Me.lstScreens.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstScreens.Size = New System.Drawing.Size(200, 208)
        Me.lstScreens.TabIndex = 6
        '
        'cmdConfig
        '
        Me.cmdConfig.Location = New System.Drawing.Point(313, 285)
        Me.cmdConfig.Name = "cmdConfig"
        Me.cmdConfig.Size = New System.Drawing.Size(80, 30)
        Me.cmdConfig.TabIndex = 9
        Me.cmdConfig.Text = "設定(&T)..."
        Me.cmdConfig.UseVisualStyleBackColor = True
        '
        'cmdPreview
        '
        Me.cmdPreview.Location = New System.Drawing.Point(433, 285)
        Me.cmdPreview.Name = "cmdPreview"
        Me.cmdPreview.Size = New System.Drawing.Size(80, 30)
        Me.cmdPreview.TabIndex = 10
        Me.cmdPreview.Text = "プレビュー(&V)"
        Me.cmdPreview.UseVisualStyleBackColor = True
        '
        'pnlPreview
        '
        Me.pnlPreview.BackColor = System.Drawing.Color.White
        Me.pnlPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPreview.Controls.Add(Me.picPreview)
        Me.pnlPreview.Location = New System.Drawing.Point(572, 92)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(274, 169)
        Me.pnlPreview.TabIndex = 11
        '
        'picPreview
        '
        Me.picPreview.BackColor = System.Drawing.Color.Black
        Me.picPreview.Location = New System.Drawing.Point(16, 16)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(240, 135)
        Me.picPreview.TabIndex = 16
        Me.picPreview.TabStop = False
        '
        'lblScreenInfo
        '
        Me.lblScreenInfo.AutoSize = True
        Me.lblScreenInfo.Location = New System.Drawing.Point(12, 14)
        Me.lblScreenInfo.Name = "lblScreenInfo"
        Me.lblScreenInfo.Size = New System.Drawing.Size(58, 12)
        Me.lblScreenInfo.TabIndex = 0
        Me.lblScreenInfo.Text = "ディスプレイ"
        '
        'ucConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblScreenInfo)
        Me.Controls.Add(Me.pnlPreview)
        Me.Controls.Add(Me.lstAll)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdDown)
        Me.Controls.Add(Me.cboScreens)
        Me.Controls.Add(Me.cmdUp)
        Me.Controls.Add(Me.lblScreens)
        Me.Controls.Add(Me.lstScreens)
        Me.Controls.Add(Me.cmdConfig)
        Me.Controls.Add(Me.cmdPreview)
        Me.Name = "ucConfig"
        Me.Size = New System.Drawing.Size(858, 329)
        Me.pnlPreview.ResumeLayout(False)
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstAll As System.Windows.Forms.ListBox
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdDown As System.Windows.Forms.Button
    Friend WithEvents cboScreens As System.Windows.Forms.ComboBox
    Friend WithEvents cmdUp As System.Windows.Forms.Button
    Friend WithEvents lblScreens As System.Windows.Forms.Label
    Friend WithEvents lstScreens As System.Windows.Forms.ListBox
    Friend WithEvents cmdConfig As System.Windows.Forms.Button
    Friend WithEvents cmdPreview As System.Windows.Forms.Button
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents lblScreenInfo As System.Windows.Forms.Label

End Class
