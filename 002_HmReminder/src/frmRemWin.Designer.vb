<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemWin
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.components = New System.ComponentModel.Container()
        Me.OkKey = New System.Windows.Forms.Button()
        Me.InfoPanel = New System.Windows.Forms.Panel()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.DateGroup = New System.Windows.Forms.GroupBox()
        Me.RunTypeLabel = New System.Windows.Forms.Label()
        Me.RunTypeOpt = New System.Windows.Forms.ComboBox()
        Me.DateSubPanel = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DTPLable = New System.Windows.Forms.Label()
        Me.DTP = New System.Windows.Forms.DateTimePicker()
        Me.PreDay = New System.Windows.Forms.ComboBox()
        Me.PreDayOpt = New System.Windows.Forms.CheckBox()
        Me.DateMOptType = New System.Windows.Forms.ComboBox()
        Me.DateMOptTypeLabel = New System.Windows.Forms.Label()
        Me.DateDOptType2 = New System.Windows.Forms.CheckBox()
        Me.DateDOptType = New System.Windows.Forms.CheckBox()
        Me.DateWOptType = New System.Windows.Forms.ComboBox()
        Me.DateWOpt = New System.Windows.Forms.DomainUpDown()
        Me.DLabel = New System.Windows.Forms.Label()
        Me.ProTypeLabel = New System.Windows.Forms.Label()
        Me.MCPanel = New System.Windows.Forms.Panel()
        Me.MC = New System.Windows.Forms.MonthCalendar()
        Me.ProTypeOpt = New System.Windows.Forms.ComboBox()
        Me.AcountGroup = New System.Windows.Forms.GroupBox()
        Me.KeitaiOpt = New System.Windows.Forms.CheckBox()
        Me.AddressBuffer = New System.Windows.Forms.Label()
        Me.Ckey2 = New System.Windows.Forms.Button()
        Me.AttachFile = New System.Windows.Forms.TextBox()
        Me.AttachFileLabel = New System.Windows.Forms.Label()
        Me.CKey = New System.Windows.Forms.Button()
        Me.BodyFile = New System.Windows.Forms.TextBox()
        Me.BodyFileLabel = New System.Windows.Forms.Label()
        Me.EKey = New System.Windows.Forms.Button()
        Me.AKey = New System.Windows.Forms.Button()
        Me.AddressList = New System.Windows.Forms.ComboBox()
        Me.AcLabel3 = New System.Windows.Forms.Label()
        Me.AcSubject = New System.Windows.Forms.TextBox()
        Me.AcLabel2 = New System.Windows.Forms.Label()
        Me.AcountList = New System.Windows.Forms.ComboBox()
        Me.AcLabel1 = New System.Windows.Forms.Label()
        Me.CancelKey = New System.Windows.Forms.Button()
        Me.HLPCtl = New System.Windows.Forms.HelpProvider()
        Me.OFD = New System.Windows.Forms.OpenFileDialog()
        Me.CloseTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HelpKey = New System.Windows.Forms.Button()
        Me.InfoPanel.SuspendLayout()
        Me.DateGroup.SuspendLayout()
        Me.DateSubPanel.SuspendLayout()
        Me.MCPanel.SuspendLayout()
        Me.AcountGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(230, 507)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(78, 23)
        Me.OkKey.TabIndex = 19
        Me.OkKey.Text = "ＯＫ"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'InfoPanel
        '
        Me.InfoPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.InfoPanel.Controls.Add(Me.InfoLabel)
        Me.InfoPanel.Location = New System.Drawing.Point(12, 12)
        Me.InfoPanel.Name = "InfoPanel"
        Me.InfoPanel.Size = New System.Drawing.Size(61, 36)
        Me.InfoPanel.TabIndex = 0
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(3, 11)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(100, 23)
        Me.InfoLabel.TabIndex = 1
        Me.InfoLabel.Text = "InfoLabel"
        '
        'DateGroup
        '
        Me.DateGroup.Controls.Add(Me.RunTypeLabel)
        Me.DateGroup.Controls.Add(Me.RunTypeOpt)
        Me.DateGroup.Controls.Add(Me.DateSubPanel)
        Me.DateGroup.Controls.Add(Me.DLabel)
        Me.DateGroup.Controls.Add(Me.ProTypeLabel)
        Me.DateGroup.Controls.Add(Me.MCPanel)
        Me.DateGroup.Controls.Add(Me.ProTypeOpt)
        Me.DateGroup.Location = New System.Drawing.Point(12, 208)
        Me.DateGroup.Name = "DateGroup"
        Me.DateGroup.Size = New System.Drawing.Size(472, 293)
        Me.DateGroup.TabIndex = 18
        Me.DateGroup.TabStop = False
        Me.DateGroup.Text = "リマインダの実行情報"
        '
        'RunTypeLabel
        '
        Me.RunTypeLabel.AutoSize = True
        Me.RunTypeLabel.Location = New System.Drawing.Point(236, 22)
        Me.RunTypeLabel.Name = "RunTypeLabel"
        Me.RunTypeLabel.Size = New System.Drawing.Size(90, 12)
        Me.RunTypeLabel.TabIndex = 2
        Me.RunTypeLabel.Text = "実行する動作(&R):"
        '
        'RunTypeOpt
        '
        Me.RunTypeOpt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RunTypeOpt.FormattingEnabled = True
        Me.RunTypeOpt.Items.AddRange(New Object() {"送信する", "未送信フォルダに保存する", "編集用に開く"})
        Me.RunTypeOpt.Location = New System.Drawing.Point(329, 19)
        Me.RunTypeOpt.Name = "RunTypeOpt"
        Me.RunTypeOpt.Size = New System.Drawing.Size(135, 20)
        Me.RunTypeOpt.TabIndex = 3
        '
        'DateSubPanel
        '
        Me.DateSubPanel.Controls.Add(Me.Label1)
        Me.DateSubPanel.Controls.Add(Me.DTPLable)
        Me.DateSubPanel.Controls.Add(Me.DTP)
        Me.DateSubPanel.Controls.Add(Me.PreDay)
        Me.DateSubPanel.Controls.Add(Me.PreDayOpt)
        Me.DateSubPanel.Controls.Add(Me.DateMOptType)
        Me.DateSubPanel.Controls.Add(Me.DateMOptTypeLabel)
        Me.DateSubPanel.Controls.Add(Me.DateDOptType2)
        Me.DateSubPanel.Controls.Add(Me.DateDOptType)
        Me.DateSubPanel.Controls.Add(Me.DateWOptType)
        Me.DateSubPanel.Controls.Add(Me.DateWOpt)
        Me.DateSubPanel.Location = New System.Drawing.Point(10, 45)
        Me.DateSubPanel.Name = "DateSubPanel"
        Me.DateSubPanel.Size = New System.Drawing.Size(220, 163)
        Me.DateSubPanel.TabIndex = 4
        Me.DateSubPanel.TabStop = False
        Me.DateSubPanel.Text = "実行時の詳細"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Enabled = False
        Me.Label1.Location = New System.Drawing.Point(9, 93)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "実行曜日(&W):"
        '
        'DTPLable
        '
        Me.DTPLable.AutoSize = True
        Me.DTPLable.Location = New System.Drawing.Point(10, 23)
        Me.DTPLable.Name = "DTPLable"
        Me.DTPLable.Size = New System.Drawing.Size(71, 12)
        Me.DTPLable.TabIndex = 0
        Me.DTPLable.Text = "実行日時(&D):"
        '
        'DTP
        '
        Me.DTP.CustomFormat = "yyyy/MM/dd HH:mm:00"
        Me.DTP.DropDownAlign = System.Windows.Forms.LeftRightAlignment.Right
        Me.DTP.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DTP.Location = New System.Drawing.Point(84, 18)
        Me.DTP.Name = "DTP"
        Me.DTP.Size = New System.Drawing.Size(130, 19)
        Me.DTP.TabIndex = 1
        '
        'PreDay
        '
        Me.PreDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PreDay.Enabled = False
        Me.PreDay.FormattingEnabled = True
        Me.PreDay.Items.AddRange(New Object() {"１日前から実行", "２日前から実行", "３日前から実行", "４日前から実行"})
        Me.PreDay.Location = New System.Drawing.Point(121, 115)
        Me.PreDay.Name = "PreDay"
        Me.PreDay.Size = New System.Drawing.Size(93, 20)
        Me.PreDay.TabIndex = 10
        '
        'PreDayOpt
        '
        Me.PreDayOpt.AutoSize = True
        Me.PreDayOpt.Location = New System.Drawing.Point(11, 117)
        Me.PreDayOpt.Name = "PreDayOpt"
        Me.PreDayOpt.Size = New System.Drawing.Size(111, 16)
        Me.PreDayOpt.TabIndex = 9
        Me.PreDayOpt.Text = "プレ実行を行う(&P):"
        Me.PreDayOpt.UseVisualStyleBackColor = True
        '
        'DateMOptType
        '
        Me.DateMOptType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateMOptType.Enabled = False
        Me.DateMOptType.FormattingEnabled = True
        Me.DateMOptType.Items.AddRange(New Object() {"毎月実行する", "2か月に1度実行する", "3か月に1度実行する", "4か月に1度実行する", "5か月に1度実行する", "6か月に1度実行する", "7か月に1度実行する", "8か月に1度実行する", "9か月に1度実行する", "10か月に1度実行する", "11か月に1度実行する"})
        Me.DateMOptType.Location = New System.Drawing.Point(92, 65)
        Me.DateMOptType.Name = "DateMOptType"
        Me.DateMOptType.Size = New System.Drawing.Size(108, 20)
        Me.DateMOptType.TabIndex = 4
        '
        'DateMOptTypeLabel
        '
        Me.DateMOptTypeLabel.AutoSize = True
        Me.DateMOptTypeLabel.Enabled = False
        Me.DateMOptTypeLabel.Location = New System.Drawing.Point(10, 68)
        Me.DateMOptTypeLabel.Name = "DateMOptTypeLabel"
        Me.DateMOptTypeLabel.Size = New System.Drawing.Size(71, 12)
        Me.DateMOptTypeLabel.TabIndex = 3
        Me.DateMOptTypeLabel.Text = "実行間隔(&N):"
        '
        'DateDOptType2
        '
        Me.DateDOptType2.AutoSize = True
        Me.DateDOptType2.Location = New System.Drawing.Point(7, 141)
        Me.DateDOptType2.Name = "DateDOptType2"
        Me.DateDOptType2.Size = New System.Drawing.Size(187, 16)
        Me.DateDOptType2.TabIndex = 11
        Me.DateDOptType2.Text = "土曜・日曜・祝日は実行しない(&Q)"
        Me.DateDOptType2.UseVisualStyleBackColor = True
        '
        'DateDOptType
        '
        Me.DateDOptType.AutoSize = True
        Me.DateDOptType.Enabled = False
        Me.DateDOptType.Location = New System.Drawing.Point(11, 43)
        Me.DateDOptType.Name = "DateDOptType"
        Me.DateDOptType.Size = New System.Drawing.Size(161, 16)
        Me.DateDOptType.TabIndex = 2
        Me.DateDOptType.Text = "各月の最終日に実行する(&Z)"
        Me.DateDOptType.UseVisualStyleBackColor = True
        '
        'DateWOptType
        '
        Me.DateWOptType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DateWOptType.Enabled = False
        Me.DateWOptType.FormattingEnabled = True
        Me.DateWOptType.Items.AddRange(New Object() {"毎週", "第一のみ", "第二のみ", "第三のみ", "第四のみ", "最終のみ"})
        Me.DateWOptType.Location = New System.Drawing.Point(149, 90)
        Me.DateWOptType.Name = "DateWOptType"
        Me.DateWOptType.Size = New System.Drawing.Size(65, 20)
        Me.DateWOptType.TabIndex = 8
        '
        'DateWOpt
        '
        Me.DateWOpt.BackColor = System.Drawing.SystemColors.Window
        Me.DateWOpt.Enabled = False
        Me.DateWOpt.Items.Add("日曜日")
        Me.DateWOpt.Items.Add("月曜日")
        Me.DateWOpt.Items.Add("火曜日")
        Me.DateWOpt.Items.Add("水曜日")
        Me.DateWOpt.Items.Add("木曜日")
        Me.DateWOpt.Items.Add("金曜日")
        Me.DateWOpt.Items.Add("土曜日")
        Me.DateWOpt.Location = New System.Drawing.Point(83, 90)
        Me.DateWOpt.Name = "DateWOpt"
        Me.DateWOpt.ReadOnly = True
        Me.DateWOpt.Size = New System.Drawing.Size(60, 19)
        Me.DateWOpt.TabIndex = 6
        Me.DateWOpt.Text = "日曜日"
        '
        'DLabel
        '
        Me.DLabel.AutoSize = True
        Me.DLabel.Location = New System.Drawing.Point(4, 278)
        Me.DLabel.Name = "DLabel"
        Me.DLabel.Size = New System.Drawing.Size(38, 12)
        Me.DLabel.TabIndex = 42
        Me.DLabel.Text = "Label1"
        Me.DLabel.Visible = False
        '
        'ProTypeLabel
        '
        Me.ProTypeLabel.AutoSize = True
        Me.ProTypeLabel.Location = New System.Drawing.Point(20, 22)
        Me.ProTypeLabel.Name = "ProTypeLabel"
        Me.ProTypeLabel.Size = New System.Drawing.Size(72, 12)
        Me.ProTypeLabel.TabIndex = 0
        Me.ProTypeLabel.Text = "実行タイプ(&T):"
        '
        'MCPanel
        '
        Me.MCPanel.BackColor = System.Drawing.SystemColors.Control
        Me.MCPanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.MCPanel.Controls.Add(Me.MC)
        Me.MCPanel.Location = New System.Drawing.Point(236, 50)
        Me.MCPanel.Name = "MCPanel"
        Me.MCPanel.Size = New System.Drawing.Size(228, 209)
        Me.MCPanel.TabIndex = 5
        '
        'MC
        '
        Me.MC.BackColor = System.Drawing.SystemColors.Window
        Me.MC.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.MC.Location = New System.Drawing.Point(2, 9)
        Me.MC.MaxSelectionCount = 1
        Me.MC.Name = "MC"
        Me.MC.ShowToday = False
        Me.MC.TabIndex = 25
        '
        'ProTypeOpt
        '
        Me.ProTypeOpt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProTypeOpt.FormattingEnabled = True
        Me.ProTypeOpt.Items.AddRange(New Object() {"指定日に一度だけ実行する", "週単位の繰り返し実行", "月単位の繰り返し実行", "年単位の繰り返し実行", "毎日実行する"})
        Me.ProTypeOpt.Location = New System.Drawing.Point(95, 18)
        Me.ProTypeOpt.Name = "ProTypeOpt"
        Me.ProTypeOpt.Size = New System.Drawing.Size(135, 20)
        Me.ProTypeOpt.TabIndex = 1
        '
        'AcountGroup
        '
        Me.AcountGroup.Controls.Add(Me.KeitaiOpt)
        Me.AcountGroup.Controls.Add(Me.AddressBuffer)
        Me.AcountGroup.Controls.Add(Me.Ckey2)
        Me.AcountGroup.Controls.Add(Me.AttachFile)
        Me.AcountGroup.Controls.Add(Me.AttachFileLabel)
        Me.AcountGroup.Controls.Add(Me.CKey)
        Me.AcountGroup.Controls.Add(Me.BodyFile)
        Me.AcountGroup.Controls.Add(Me.BodyFileLabel)
        Me.AcountGroup.Controls.Add(Me.EKey)
        Me.AcountGroup.Controls.Add(Me.AKey)
        Me.AcountGroup.Controls.Add(Me.AddressList)
        Me.AcountGroup.Controls.Add(Me.AcLabel3)
        Me.AcountGroup.Controls.Add(Me.AcSubject)
        Me.AcountGroup.Controls.Add(Me.AcLabel2)
        Me.AcountGroup.Controls.Add(Me.AcountList)
        Me.AcountGroup.Controls.Add(Me.AcLabel1)
        Me.AcountGroup.Location = New System.Drawing.Point(12, 54)
        Me.AcountGroup.Name = "AcountGroup"
        Me.AcountGroup.Size = New System.Drawing.Size(442, 148)
        Me.AcountGroup.TabIndex = 2
        Me.AcountGroup.TabStop = False
        Me.AcountGroup.Text = "リマインダの基本情報"
        '
        'KeitaiOpt
        '
        Me.KeitaiOpt.AutoSize = True
        Me.KeitaiOpt.Location = New System.Drawing.Point(86, 95)
        Me.KeitaiOpt.Name = "KeitaiOpt"
        Me.KeitaiOpt.Size = New System.Drawing.Size(340, 16)
        Me.KeitaiOpt.TabIndex = 14
        Me.KeitaiOpt.Text = "自動折り返し部分に改行コードを入れない(携帯電話に送る用)(&M)"
        Me.KeitaiOpt.UseVisualStyleBackColor = True
        '
        'AddressBuffer
        '
        Me.AddressBuffer.Location = New System.Drawing.Point(305, 41)
        Me.AddressBuffer.Name = "AddressBuffer"
        Me.AddressBuffer.Size = New System.Drawing.Size(80, 18)
        Me.AddressBuffer.TabIndex = 17
        Me.AddressBuffer.Text = "Label1"
        Me.AddressBuffer.Visible = False
        '
        'Ckey2
        '
        Me.Ckey2.Location = New System.Drawing.Point(302, 113)
        Me.Ckey2.Name = "Ckey2"
        Me.Ckey2.Size = New System.Drawing.Size(25, 23)
        Me.Ckey2.TabIndex = 17
        Me.Ckey2.Text = "..."
        Me.Ckey2.UseVisualStyleBackColor = True
        '
        'AttachFile
        '
        Me.AttachFile.Location = New System.Drawing.Point(87, 117)
        Me.AttachFile.Name = "AttachFile"
        Me.AttachFile.Size = New System.Drawing.Size(209, 19)
        Me.AttachFile.TabIndex = 16
        '
        'AttachFileLabel
        '
        Me.AttachFileLabel.AutoSize = True
        Me.AttachFileLabel.Location = New System.Drawing.Point(7, 120)
        Me.AttachFileLabel.Name = "AttachFileLabel"
        Me.AttachFileLabel.Size = New System.Drawing.Size(80, 12)
        Me.AttachFileLabel.TabIndex = 15
        Me.AttachFileLabel.Text = "添付ファイル(&F):"
        '
        'CKey
        '
        Me.CKey.Location = New System.Drawing.Point(301, 65)
        Me.CKey.Name = "CKey"
        Me.CKey.Size = New System.Drawing.Size(25, 23)
        Me.CKey.TabIndex = 12
        Me.CKey.Text = "..."
        Me.CKey.UseVisualStyleBackColor = True
        '
        'BodyFile
        '
        Me.BodyFile.Location = New System.Drawing.Point(86, 69)
        Me.BodyFile.Name = "BodyFile"
        Me.BodyFile.Size = New System.Drawing.Size(209, 19)
        Me.BodyFile.TabIndex = 11
        '
        'BodyFileLabel
        '
        Me.BodyFileLabel.AutoSize = True
        Me.BodyFileLabel.Location = New System.Drawing.Point(6, 72)
        Me.BodyFileLabel.Name = "BodyFileLabel"
        Me.BodyFileLabel.Size = New System.Drawing.Size(81, 12)
        Me.BodyFileLabel.TabIndex = 10
        Me.BodyFileLabel.Text = "本文ファイル(&B):"
        '
        'EKey
        '
        Me.EKey.Location = New System.Drawing.Point(340, 67)
        Me.EKey.Name = "EKey"
        Me.EKey.Size = New System.Drawing.Size(59, 23)
        Me.EKey.TabIndex = 13
        Me.EKey.Text = "編集(&E)..."
        Me.EKey.UseVisualStyleBackColor = True
        '
        'AKey
        '
        Me.AKey.Location = New System.Drawing.Point(374, 15)
        Me.AKey.Name = "AKey"
        Me.AKey.Size = New System.Drawing.Size(25, 23)
        Me.AKey.TabIndex = 7
        Me.AKey.Text = "..."
        Me.AKey.UseVisualStyleBackColor = True
        '
        'AddressList
        '
        Me.AddressList.FormattingEnabled = True
        Me.AddressList.Location = New System.Drawing.Point(257, 18)
        Me.AddressList.Name = "AddressList"
        Me.AddressList.Size = New System.Drawing.Size(111, 20)
        Me.AddressList.TabIndex = 6
        '
        'AcLabel3
        '
        Me.AcLabel3.AutoSize = True
        Me.AcLabel3.Location = New System.Drawing.Point(192, 21)
        Me.AcLabel3.Name = "AcLabel3"
        Me.AcLabel3.Size = New System.Drawing.Size(47, 12)
        Me.AcLabel3.TabIndex = 5
        Me.AcLabel3.Text = "宛先(&V):"
        '
        'AcSubject
        '
        Me.AcSubject.Location = New System.Drawing.Point(86, 44)
        Me.AcSubject.Name = "AcSubject"
        Me.AcSubject.Size = New System.Drawing.Size(209, 19)
        Me.AcSubject.TabIndex = 9
        '
        'AcLabel2
        '
        Me.AcLabel2.AutoSize = True
        Me.AcLabel2.Location = New System.Drawing.Point(6, 47)
        Me.AcLabel2.Name = "AcLabel2"
        Me.AcLabel2.Size = New System.Drawing.Size(46, 12)
        Me.AcLabel2.TabIndex = 8
        Me.AcLabel2.Text = "件名(&S):"
        '
        'AcountList
        '
        Me.AcountList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AcountList.FormattingEnabled = True
        Me.AcountList.Location = New System.Drawing.Point(102, 18)
        Me.AcountList.Name = "AcountList"
        Me.AcountList.Size = New System.Drawing.Size(80, 20)
        Me.AcountList.TabIndex = 4
        '
        'AcLabel1
        '
        Me.AcLabel1.AutoSize = True
        Me.AcLabel1.Location = New System.Drawing.Point(6, 21)
        Me.AcLabel1.Name = "AcLabel1"
        Me.AcLabel1.Size = New System.Drawing.Size(91, 12)
        Me.AcLabel1.TabIndex = 3
        Me.AcLabel1.Text = "使用アカウント(&A):"
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(317, 507)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(78, 23)
        Me.CancelKey.TabIndex = 20
        Me.CancelKey.Text = "キャンセル"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'CloseTimer
        '
        Me.CloseTimer.Interval = 10
        '
        'HelpKey
        '
        Me.HelpKey.Location = New System.Drawing.Point(405, 507)
        Me.HelpKey.Name = "HelpKey"
        Me.HelpKey.Size = New System.Drawing.Size(78, 23)
        Me.HelpKey.TabIndex = 21
        Me.HelpKey.Text = "ヘルプ"
        Me.HelpKey.UseVisualStyleBackColor = True
        '
        'frmRemWin
        '
        Me.AcceptButton = Me.OkKey
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(494, 619)
        Me.Controls.Add(Me.HelpKey)
        Me.Controls.Add(Me.InfoPanel)
        Me.Controls.Add(Me.AcountGroup)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.DateGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRemWin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "リマインダの設定"
        Me.InfoPanel.ResumeLayout(False)
        Me.DateGroup.ResumeLayout(False)
        Me.DateGroup.PerformLayout()
        Me.DateSubPanel.ResumeLayout(False)
        Me.DateSubPanel.PerformLayout()
        Me.MCPanel.ResumeLayout(False)
        Me.AcountGroup.ResumeLayout(False)
        Me.AcountGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents InfoPanel As System.Windows.Forms.Panel
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents DateGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AcountGroup As System.Windows.Forms.GroupBox
    Friend WithEvents AcountList As System.Windows.Forms.ComboBox
    Friend WithEvents AcLabel1 As System.Windows.Forms.Label
    Friend WithEvents AcSubject As System.Windows.Forms.TextBox
    Friend WithEvents AcLabel2 As System.Windows.Forms.Label
    Friend WithEvents AddressList As System.Windows.Forms.ComboBox
    Friend WithEvents AcLabel3 As System.Windows.Forms.Label
    Friend WithEvents DLabel As System.Windows.Forms.Label
    Friend WithEvents CancelKey As System.Windows.Forms.Button
    Friend WithEvents AKey As System.Windows.Forms.Button
    Friend WithEvents EKey As System.Windows.Forms.Button
    Friend WithEvents HLPCtl As System.Windows.Forms.HelpProvider
    Friend WithEvents ProTypeOpt As System.Windows.Forms.ComboBox
    Friend WithEvents ProTypeLabel As System.Windows.Forms.Label
    Friend WithEvents DateSubPanel As System.Windows.Forms.GroupBox
    Friend WithEvents DateDOptType As System.Windows.Forms.CheckBox
    Friend WithEvents DateWOptType As System.Windows.Forms.ComboBox
    Friend WithEvents DateWOpt As System.Windows.Forms.DomainUpDown
    Friend WithEvents RunTypeLabel As System.Windows.Forms.Label
    Friend WithEvents RunTypeOpt As System.Windows.Forms.ComboBox
    Friend WithEvents CKey As System.Windows.Forms.Button
    Friend WithEvents BodyFile As System.Windows.Forms.TextBox
    Friend WithEvents BodyFileLabel As System.Windows.Forms.Label
    Friend WithEvents Ckey2 As System.Windows.Forms.Button
    Friend WithEvents AttachFile As System.Windows.Forms.TextBox
    Friend WithEvents AttachFileLabel As System.Windows.Forms.Label
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MCPanel As System.Windows.Forms.Panel
    Friend WithEvents MC As System.Windows.Forms.MonthCalendar
    Friend WithEvents DateDOptType2 As System.Windows.Forms.CheckBox
    Friend WithEvents AddressBuffer As System.Windows.Forms.Label
    Friend WithEvents DateMOptType As System.Windows.Forms.ComboBox
    Friend WithEvents DateMOptTypeLabel As System.Windows.Forms.Label
    Friend WithEvents KeitaiOpt As System.Windows.Forms.CheckBox
    Friend WithEvents PreDay As System.Windows.Forms.ComboBox
    Friend WithEvents PreDayOpt As System.Windows.Forms.CheckBox
    Friend WithEvents DTP As System.Windows.Forms.DateTimePicker
    Friend WithEvents DTPLable As System.Windows.Forms.Label
    Friend WithEvents CloseTimer As System.Windows.Forms.Timer
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HelpKey As System.Windows.Forms.Button
End Class
