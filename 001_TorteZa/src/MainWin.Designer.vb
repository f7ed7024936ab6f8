<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainWin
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWin))
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
        Me.InstallPanel = New System.Windows.Forms.Panel()
        Me.HMPVOptPanel = New System.Windows.Forms.GroupBox()
        Me.TemplateFolder = New System.Windows.Forms.TextBox()
        Me.FolderKey2 = New System.Windows.Forms.Button()
        Me.StartupOpt = New System.Windows.Forms.CheckBox()
        Me.MenuOpt = New System.Windows.Forms.CheckBox()
        Me.ShortcutOpt = New System.Windows.Forms.CheckBox()
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.MessageLabel = New System.Windows.Forms.Label()
        Me.FolderGB = New System.Windows.Forms.GroupBox()
        Me.InstallFolder = New System.Windows.Forms.TextBox()
        Me.FolderKey = New System.Windows.Forms.Button()
        Me.CancelKey = New System.Windows.Forms.Button()
        Me.OkKey = New System.Windows.Forms.Button()
        Me.UnInstallPanel = New System.Windows.Forms.Panel()
        Me.CancelKey2 = New System.Windows.Forms.Button()
        Me.OkKey2 = New System.Windows.Forms.Button()
        Me.SubPanel = New System.Windows.Forms.Panel()
        Me.MessageLabel2 = New System.Windows.Forms.Label()
        Me.InfoPanel = New System.Windows.Forms.Panel()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.DummyLabel = New System.Windows.Forms.Label()
        Me.HLPCtrl = New System.Windows.Forms.HelpProvider()
        Me.ScaleLabel = New System.Windows.Forms.Label()
        Me.InstallPanel.SuspendLayout()
        Me.HMPVOptPanel.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.FolderGB.SuspendLayout()
        Me.UnInstallPanel.SuspendLayout()
        Me.SubPanel.SuspendLayout()
        Me.InfoPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'InstallPanel
        '
        Me.InstallPanel.Controls.Add(Me.HMPVOptPanel)
        Me.InstallPanel.Controls.Add(Me.StartupOpt)
        Me.InstallPanel.Controls.Add(Me.MenuOpt)
        Me.InstallPanel.Controls.Add(Me.ShortcutOpt)
        Me.InstallPanel.Controls.Add(Me.MainPanel)
        Me.InstallPanel.Controls.Add(Me.FolderGB)
        Me.InstallPanel.Controls.Add(Me.CancelKey)
        Me.InstallPanel.Controls.Add(Me.OkKey)
        Me.InstallPanel.Location = New System.Drawing.Point(11, 15)
        Me.InstallPanel.Name = "InstallPanel"
        Me.InstallPanel.Size = New System.Drawing.Size(248, 323)
        Me.InstallPanel.TabIndex = 0
        '
        'HMPVOptPanel
        '
        Me.HMPVOptPanel.Controls.Add(Me.TemplateFolder)
        Me.HMPVOptPanel.Controls.Add(Me.FolderKey2)
        Me.HMPVOptPanel.Location = New System.Drawing.Point(9, 131)
        Me.HMPVOptPanel.Name = "HMPVOptPanel"
        Me.HMPVOptPanel.Size = New System.Drawing.Size(147, 47)
        Me.HMPVOptPanel.TabIndex = 6
        Me.HMPVOptPanel.TabStop = False
        Me.HMPVOptPanel.Text = "GroupBox1"
        '
        'TemplateFolder
        '
        Me.TemplateFolder.Location = New System.Drawing.Point(6, 16)
        Me.TemplateFolder.Name = "TemplateFolder"
        Me.TemplateFolder.Size = New System.Drawing.Size(65, 19)
        Me.TemplateFolder.TabIndex = 7
        '
        'FolderKey2
        '
        Me.FolderKey2.Location = New System.Drawing.Point(77, 16)
        Me.FolderKey2.Name = "FolderKey2"
        Me.FolderKey2.Size = New System.Drawing.Size(60, 25)
        Me.FolderKey2.TabIndex = 8
        Me.FolderKey2.Text = "Button3"
        Me.FolderKey2.UseVisualStyleBackColor = True
        '
        'StartupOpt
        '
        Me.StartupOpt.AutoSize = True
        Me.StartupOpt.Location = New System.Drawing.Point(9, 235)
        Me.StartupOpt.Name = "StartupOpt"
        Me.StartupOpt.Size = New System.Drawing.Size(75, 16)
        Me.StartupOpt.TabIndex = 10
        Me.StartupOpt.Text = "StatupOpt"
        Me.StartupOpt.UseVisualStyleBackColor = True
        '
        'MenuOpt
        '
        Me.MenuOpt.AutoSize = True
        Me.MenuOpt.Location = New System.Drawing.Point(9, 218)
        Me.MenuOpt.Name = "MenuOpt"
        Me.MenuOpt.Size = New System.Drawing.Size(69, 16)
        Me.MenuOpt.TabIndex = 9
        Me.MenuOpt.Text = "MenuOpt"
        Me.MenuOpt.UseVisualStyleBackColor = True
        '
        'ShortcutOpt
        '
        Me.ShortcutOpt.AutoSize = True
        Me.ShortcutOpt.Location = New System.Drawing.Point(9, 257)
        Me.ShortcutOpt.Name = "ShortcutOpt"
        Me.ShortcutOpt.Size = New System.Drawing.Size(85, 16)
        Me.ShortcutOpt.TabIndex = 11
        Me.ShortcutOpt.Text = "ShortcutOpt"
        Me.ShortcutOpt.UseVisualStyleBackColor = True
        '
        'MainPanel
        '
        Me.MainPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MainPanel.Controls.Add(Me.MessageLabel)
        Me.MainPanel.Location = New System.Drawing.Point(9, 3)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(99, 68)
        Me.MainPanel.TabIndex = 1
        '
        'MessageLabel
        '
        Me.MessageLabel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MessageLabel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MessageLabel.Location = New System.Drawing.Point(3, 19)
        Me.MessageLabel.Name = "MessageLabel"
        Me.MessageLabel.Size = New System.Drawing.Size(80, 15)
        Me.MessageLabel.TabIndex = 2
        Me.MessageLabel.Text = "MessageLabel"
        '
        'FolderGB
        '
        Me.FolderGB.Controls.Add(Me.InstallFolder)
        Me.FolderGB.Controls.Add(Me.FolderKey)
        Me.FolderGB.Location = New System.Drawing.Point(9, 77)
        Me.FolderGB.Name = "FolderGB"
        Me.FolderGB.Size = New System.Drawing.Size(147, 47)
        Me.FolderGB.TabIndex = 3
        Me.FolderGB.TabStop = False
        Me.FolderGB.Text = "GroupBox1"
        '
        'InstallFolder
        '
        Me.InstallFolder.Location = New System.Drawing.Point(6, 16)
        Me.InstallFolder.Name = "InstallFolder"
        Me.InstallFolder.Size = New System.Drawing.Size(65, 19)
        Me.InstallFolder.TabIndex = 4
        '
        'FolderKey
        '
        Me.FolderKey.Location = New System.Drawing.Point(77, 16)
        Me.FolderKey.Name = "FolderKey"
        Me.FolderKey.Size = New System.Drawing.Size(60, 25)
        Me.FolderKey.TabIndex = 5
        Me.FolderKey.Text = "Button3"
        Me.FolderKey.UseVisualStyleBackColor = True
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(153, 284)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(75, 23)
        Me.CancelKey.TabIndex = 13
        Me.CancelKey.Text = "Button2"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(72, 284)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(75, 23)
        Me.OkKey.TabIndex = 12
        Me.OkKey.Text = "Button1"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'UnInstallPanel
        '
        Me.UnInstallPanel.Controls.Add(Me.CancelKey2)
        Me.UnInstallPanel.Controls.Add(Me.OkKey2)
        Me.UnInstallPanel.Controls.Add(Me.SubPanel)
        Me.UnInstallPanel.Location = New System.Drawing.Point(284, 18)
        Me.UnInstallPanel.Name = "UnInstallPanel"
        Me.UnInstallPanel.Size = New System.Drawing.Size(104, 121)
        Me.UnInstallPanel.TabIndex = 16
        '
        'CancelKey2
        '
        Me.CancelKey2.Location = New System.Drawing.Point(9, 85)
        Me.CancelKey2.Name = "CancelKey2"
        Me.CancelKey2.Size = New System.Drawing.Size(69, 24)
        Me.CancelKey2.TabIndex = 20
        Me.CancelKey2.Text = "Button2"
        Me.CancelKey2.UseVisualStyleBackColor = True
        '
        'OkKey2
        '
        Me.OkKey2.Location = New System.Drawing.Point(9, 56)
        Me.OkKey2.Name = "OkKey2"
        Me.OkKey2.Size = New System.Drawing.Size(75, 24)
        Me.OkKey2.TabIndex = 19
        Me.OkKey2.Text = "Button1"
        Me.OkKey2.UseVisualStyleBackColor = True
        '
        'SubPanel
        '
        Me.SubPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SubPanel.Controls.Add(Me.MessageLabel2)
        Me.SubPanel.Location = New System.Drawing.Point(0, 1)
        Me.SubPanel.Name = "SubPanel"
        Me.SubPanel.Size = New System.Drawing.Size(93, 49)
        Me.SubPanel.TabIndex = 17
        '
        'MessageLabel2
        '
        Me.MessageLabel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MessageLabel2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MessageLabel2.Location = New System.Drawing.Point(3, 18)
        Me.MessageLabel2.Name = "MessageLabel2"
        Me.MessageLabel2.Size = New System.Drawing.Size(80, 15)
        Me.MessageLabel2.TabIndex = 18
        Me.MessageLabel2.Text = "Label2"
        '
        'InfoPanel
        '
        Me.InfoPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoPanel.Controls.Add(Me.InfoLabel)
        Me.InfoPanel.Location = New System.Drawing.Point(281, 145)
        Me.InfoPanel.Name = "InfoPanel"
        Me.InfoPanel.Size = New System.Drawing.Size(81, 48)
        Me.InfoPanel.TabIndex = 14
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(13, 0)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(51, 46)
        Me.InfoLabel.TabIndex = 15
        Me.InfoLabel.Text = "InfoLabel"
        Me.InfoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DummyLabel
        '
        Me.DummyLabel.AutoSize = True
        Me.DummyLabel.Location = New System.Drawing.Point(286, 209)
        Me.DummyLabel.Name = "DummyLabel"
        Me.DummyLabel.Size = New System.Drawing.Size(70, 12)
        Me.DummyLabel.TabIndex = 21
        Me.DummyLabel.Text = "DummyLabel"
        Me.DummyLabel.Visible = False
        '
        'ScaleLabel
        '
        Me.ScaleLabel.AutoSize = True
        Me.ScaleLabel.Location = New System.Drawing.Point(306, 326)
        Me.ScaleLabel.Name = "ScaleLabel"
        Me.ScaleLabel.Size = New System.Drawing.Size(71, 12)
        Me.ScaleLabel.TabIndex = 22
        Me.ScaleLabel.Text = "スケールラベル"
        Me.ScaleLabel.Visible = False
        '
        'MainWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 350)
        Me.Controls.Add(Me.ScaleLabel)
        Me.Controls.Add(Me.DummyLabel)
        Me.Controls.Add(Me.UnInstallPanel)
        Me.Controls.Add(Me.InfoPanel)
        Me.Controls.Add(Me.InstallPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainWin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        Me.InstallPanel.ResumeLayout(False)
        Me.InstallPanel.PerformLayout()
        Me.HMPVOptPanel.ResumeLayout(False)
        Me.HMPVOptPanel.PerformLayout()
        Me.MainPanel.ResumeLayout(False)
        Me.FolderGB.ResumeLayout(False)
        Me.FolderGB.PerformLayout()
        Me.UnInstallPanel.ResumeLayout(False)
        Me.SubPanel.ResumeLayout(False)
        Me.InfoPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents InstallPanel As System.Windows.Forms.Panel
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents MessageLabel As System.Windows.Forms.Label
    Friend WithEvents FolderGB As System.Windows.Forms.GroupBox
    Friend WithEvents InstallFolder As System.Windows.Forms.TextBox
    Friend WithEvents FolderKey As System.Windows.Forms.Button
    Friend WithEvents CancelKey As System.Windows.Forms.Button
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents UnInstallPanel As System.Windows.Forms.Panel
    Friend WithEvents InfoPanel As System.Windows.Forms.Panel
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents CancelKey2 As System.Windows.Forms.Button
    Friend WithEvents OkKey2 As System.Windows.Forms.Button
    Friend WithEvents SubPanel As System.Windows.Forms.Panel
    Friend WithEvents MessageLabel2 As System.Windows.Forms.Label
    Friend WithEvents DummyLabel As System.Windows.Forms.Label
    Friend WithEvents ShortcutOpt As System.Windows.Forms.CheckBox
    Friend WithEvents StartupOpt As System.Windows.Forms.CheckBox
    Friend WithEvents MenuOpt As System.Windows.Forms.CheckBox
    Friend WithEvents HLPCtrl As System.Windows.Forms.HelpProvider
    Friend WithEvents HMPVOptPanel As System.Windows.Forms.GroupBox
    Friend WithEvents TemplateFolder As System.Windows.Forms.TextBox
    Friend WithEvents FolderKey2 As System.Windows.Forms.Button
    Friend WithEvents ScaleLabel As System.Windows.Forms.Label

End Class
