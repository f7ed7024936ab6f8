<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutWin
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents AppIcon As System.Windows.Forms.PictureBox
	Public WithEvents _Label1_3 As System.Windows.Forms.Label
	Public WithEvents HMVer As System.Windows.Forms.Label
	Public WithEvents _Label1_2 As System.Windows.Forms.Label
	Public WithEvents _Label2_1 As System.Windows.Forms.Label
	Public WithEvents _Label2_0 As System.Windows.Forms.Label
	Public WithEvents _Label1_1 As System.Windows.Forms.Label
	Public WithEvents AppCopyright As System.Windows.Forms.Label
	Public WithEvents AppTitle As System.Windows.Forms.Label
	Public WithEvents AppVer As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.AppIcon = New System.Windows.Forms.PictureBox()
        Me.OkKey = New System.Windows.Forms.Button()
        Me._Label1_3 = New System.Windows.Forms.Label()
        Me.HMVer = New System.Windows.Forms.Label()
        Me._Label1_2 = New System.Windows.Forms.Label()
        Me._Label2_1 = New System.Windows.Forms.Label()
        Me._Label2_0 = New System.Windows.Forms.Label()
        Me._Label1_1 = New System.Windows.Forms.Label()
        Me.AppCopyright = New System.Windows.Forms.Label()
        Me.AppTitle = New System.Windows.Forms.Label()
        Me.AppVer = New System.Windows.Forms.Label()
        Me.SupportFormKey = New System.Windows.Forms.Button()
        Me.SupportSiteKey = New System.Windows.Forms.Button()
        Me.VCKey = New System.Windows.Forms.Button()
        CType(Me.AppIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'AppIcon
        '
        Me.AppIcon.BackColor = System.Drawing.SystemColors.Control
        Me.AppIcon.Cursor = System.Windows.Forms.Cursors.Default
        Me.AppIcon.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AppIcon.Location = New System.Drawing.Point(12, 12)
        Me.AppIcon.Name = "AppIcon"
        Me.AppIcon.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AppIcon.Size = New System.Drawing.Size(33, 33)
        Me.AppIcon.TabIndex = 12
        Me.AppIcon.TabStop = False
        '
        'OkKey
        '
        Me.OkKey.BackColor = System.Drawing.SystemColors.Control
        Me.OkKey.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkKey.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OkKey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkKey.Location = New System.Drawing.Point(265, 313)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkKey.Size = New System.Drawing.Size(88, 23)
        Me.OkKey.TabIndex = 11
        Me.OkKey.Text = "OK"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        '_Label1_3
        '
        Me._Label1_3.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Label1_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_3.Location = New System.Drawing.Point(16, 64)
        Me._Label1_3.Name = "_Label1_3"
        Me._Label1_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_3.Size = New System.Drawing.Size(337, 2)
        Me._Label1_3.TabIndex = 15
        '
        'HMVer
        '
        Me.HMVer.BackColor = System.Drawing.SystemColors.Control
        Me.HMVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.HMVer.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.HMVer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.HMVer.Location = New System.Drawing.Point(54, 292)
        Me.HMVer.Name = "HMVer"
        Me.HMVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HMVer.Size = New System.Drawing.Size(131, 15)
        Me.HMVer.TabIndex = 13
        Me.HMVer.Text = "Ver"
        Me.HMVer.Visible = False
        '
        '_Label1_2
        '
        Me._Label1_2.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Label1_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_2.Location = New System.Drawing.Point(14, 264)
        Me._Label1_2.Name = "_Label1_2"
        Me._Label1_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_2.Size = New System.Drawing.Size(337, 2)
        Me._Label1_2.TabIndex = 10
        '
        '_Label2_1
        '
        Me._Label2_1.AutoSize = True
        Me._Label2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_1.Location = New System.Drawing.Point(16, 180)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_1.Size = New System.Drawing.Size(110, 12)
        Me._Label2_1.TabIndex = 8
        Me._Label2_1.Text = "秀シリーズの最新版は"
        '
        '_Label2_0
        '
        Me._Label2_0.AutoSize = True
        Me._Label2_0.BackColor = System.Drawing.SystemColors.Control
        Me._Label2_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label2_0.Location = New System.Drawing.Point(16, 152)
        Me._Label2_0.Name = "_Label2_0"
        Me._Label2_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_0.Size = New System.Drawing.Size(112, 12)
        Me._Label2_0.TabIndex = 7
        Me._Label2_0.Text = "秀シリーズのサポートは"
        '
        '_Label1_1
        '
        Me._Label1_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label1_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Label1_1.Location = New System.Drawing.Point(16, 136)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(329, 2)
        Me._Label1_1.TabIndex = 5
        '
        'AppCopyright
        '
        Me.AppCopyright.BackColor = System.Drawing.SystemColors.Control
        Me.AppCopyright.Cursor = System.Windows.Forms.Cursors.Default
        Me.AppCopyright.ForeColor = System.Drawing.Color.Black
        Me.AppCopyright.Location = New System.Drawing.Point(14, 76)
        Me.AppCopyright.Name = "AppCopyright"
        Me.AppCopyright.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AppCopyright.Size = New System.Drawing.Size(339, 14)
        Me.AppCopyright.TabIndex = 0
        Me.AppCopyright.Text = "copyright (c) 2001 - 2006 サンプル工房"
        Me.AppCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'AppTitle
        '
        Me.AppTitle.AutoEllipsis = True
        Me.AppTitle.BackColor = System.Drawing.SystemColors.Control
        Me.AppTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.AppTitle.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AppTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AppTitle.Location = New System.Drawing.Point(56, 12)
        Me.AppTitle.Name = "AppTitle"
        Me.AppTitle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AppTitle.Size = New System.Drawing.Size(283, 22)
        Me.AppTitle.TabIndex = 1
        Me.AppTitle.Text = "ｱﾌﾟﾘｹｰｼｮﾝ ﾀｲﾄﾙ"
        '
        'AppVer
        '
        Me.AppVer.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AppVer.AutoSize = True
        Me.AppVer.BackColor = System.Drawing.SystemColors.Control
        Me.AppVer.Cursor = System.Windows.Forms.Cursors.Default
        Me.AppVer.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.AppVer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AppVer.Location = New System.Drawing.Point(226, 39)
        Me.AppVer.Name = "AppVer"
        Me.AppVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AppVer.Size = New System.Drawing.Size(32, 16)
        Me.AppVer.TabIndex = 2
        Me.AppVer.Text = "Ver"
        Me.AppVer.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SupportFormKey
        '
        Me.SupportFormKey.Location = New System.Drawing.Point(178, 147)
        Me.SupportFormKey.Name = "SupportFormKey"
        Me.SupportFormKey.Size = New System.Drawing.Size(195, 23)
        Me.SupportFormKey.TabIndex = 18
        Me.SupportFormKey.Text = "http://www.support.example/series/"
        Me.SupportFormKey.UseVisualStyleBackColor = True
        '
        'SupportSiteKey
        '
        Me.SupportSiteKey.Location = New System.Drawing.Point(178, 175)
        Me.SupportSiteKey.Name = "SupportSiteKey"
        Me.SupportSiteKey.Size = New System.Drawing.Size(195, 23)
        Me.SupportSiteKey.TabIndex = 20
        Me.SupportSiteKey.Text = "http://downloads.example/"
        Me.SupportSiteKey.UseVisualStyleBackColor = True
        '
        'VCKey
        '
        Me.VCKey.Location = New System.Drawing.Point(178, 204)
        Me.VCKey.Name = "VCKey"
        Me.VCKey.Size = New System.Drawing.Size(195, 23)
        Me.VCKey.TabIndex = 21
        Me.VCKey.Text = "最新バージョンの確認(&V)..."
        Me.VCKey.UseVisualStyleBackColor = True
        '
        'AboutWin
        '
        Me.AcceptButton = Me.OkKey
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.OkKey
        Me.ClientSize = New System.Drawing.Size(344, 348)
        Me.Controls.Add(Me.VCKey)
        Me.Controls.Add(Me.SupportSiteKey)
        Me.Controls.Add(Me.SupportFormKey)
        Me.Controls.Add(Me.AppIcon)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me._Label1_3)
        Me.Controls.Add(Me.HMVer)
        Me.Controls.Add(Me._Label1_2)
        Me.Controls.Add(Me._Label2_1)
        Me.Controls.Add(Me._Label2_0)
        Me.Controls.Add(Me._Label1_1)
        Me.Controls.Add(Me.AppCopyright)
        Me.Controls.Add(Me.AppTitle)
        Me.Controls.Add(Me.AppVer)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(418, 739)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutWin"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ﾊﾞｰｼﾞｮﾝ情報"
        CType(Me.AppIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SupportFormKey As System.Windows.Forms.Button
    Friend WithEvents SupportSiteKey As System.Windows.Forms.Button
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents VCKey As System.Windows.Forms.Button
#End Region
End Class
