<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetupWin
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
        Me.OkKey = New System.Windows.Forms.Button()
        Me.CancelKey = New System.Windows.Forms.Button()
        Me.DLabel = New System.Windows.Forms.Label()
        Me.HLPCtl = New System.Windows.Forms.HelpProvider()
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.FontGroup = New System.Windows.Forms.GroupBox()
        Me.BPFontSize = New System.Windows.Forms.TextBox()
        Me.BPSKey = New System.Windows.Forms.Button()
        Me.BPFontName = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LOGFontSize = New System.Windows.Forms.TextBox()
        Me.LOGSKey = New System.Windows.Forms.Button()
        Me.LOGFontName = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.RLFontSize = New System.Windows.Forms.TextBox()
        Me.RLSKey = New System.Windows.Forms.Button()
        Me.RLFontName = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.RunDateGroup = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.RunDateEndN = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.RunDateEndH = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.RunDateStartN = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.RunDateStartH = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.RunDateOpt = New System.Windows.Forms.CheckBox()
        Me.IntervalTimer = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.FolderGroup = New System.Windows.Forms.GroupBox()
        Me.FKey = New System.Windows.Forms.Button()
        Me.DataFolder = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.SendModeOpt = New System.Windows.Forms.CheckBox()
        Me.HotKeyGroup = New System.Windows.Forms.GroupBox()
        Me.HotKey2 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.HotKey = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HotKeyOpt = New System.Windows.Forms.CheckBox()
        Me.SkipGroup = New System.Windows.Forms.GroupBox()
        Me.SkipUnsentMail = New System.Windows.Forms.CheckBox()
        Me.SkipOpt = New System.Windows.Forms.CheckBox()
        Me.OverDate = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.EditOpt = New System.Windows.Forms.CheckBox()
        Me.SetupTree = New System.Windows.Forms.TreeView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.ResumeTimeOpt = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PowerModeGroup = New System.Windows.Forms.GroupBox()
        Me.PowerModeOpt3 = New System.Windows.Forms.RadioButton()
        Me.PowerModeOpt2 = New System.Windows.Forms.RadioButton()
        Me.PowerModeOpt1 = New System.Windows.Forms.RadioButton()
        Me.PowerOpt = New System.Windows.Forms.CheckBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ClearHistKey = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.DayType = New System.Windows.Forms.NumericUpDown()
        Me.DayTypeLabel = New System.Windows.Forms.Label()
        Me.KeitaiOpt = New System.Windows.Forms.CheckBox()
        Me.PreDay = New System.Windows.Forms.ComboBox()
        Me.PreDayOpt = New System.Windows.Forms.CheckBox()
        Me.DateDOptType2 = New System.Windows.Forms.CheckBox()
        Me.TimeType = New System.Windows.Forms.ComboBox()
        Me.TimeTypeOpt = New System.Windows.Forms.CheckBox()
        Me.DayTypeOpt = New System.Windows.Forms.CheckBox()
        Me.RunType = New System.Windows.Forms.ComboBox()
        Me.RunTypeOpt = New System.Windows.Forms.CheckBox()
        Me.ProType = New System.Windows.Forms.ComboBox()
        Me.ProTypeOpt = New System.Windows.Forms.CheckBox()
        Me.DefAddress = New System.Windows.Forms.TextBox()
        Me.DefAddressOpt = New System.Windows.Forms.CheckBox()
        Me.HMMOpt = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.HelpKey = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.FontGroup.SuspendLayout()
        Me.RunDateGroup.SuspendLayout()
        CType(Me.RunDateEndN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RunDateEndH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RunDateStartN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RunDateStartH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IntervalTimer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FolderGroup.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.HotKeyGroup.SuspendLayout()
        Me.SkipGroup.SuspendLayout()
        CType(Me.OverDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.ResumeTimeOpt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PowerModeGroup.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.DayType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(491, 504)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(75, 23)
        Me.OkKey.TabIndex = 8
        Me.OkKey.Text = "Button1"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(572, 504)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(75, 23)
        Me.CancelKey.TabIndex = 9
        Me.CancelKey.Text = "Button2"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'DLabel
        '
        Me.DLabel.AutoSize = True
        Me.DLabel.Location = New System.Drawing.Point(447, 509)
        Me.DLabel.Name = "DLabel"
        Me.DLabel.Size = New System.Drawing.Size(38, 12)
        Me.DLabel.TabIndex = 7
        Me.DLabel.Text = "Label2"
        Me.DLabel.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.FontGroup)
        Me.Panel1.Controls.Add(Me.RunDateGroup)
        Me.Panel1.Controls.Add(Me.IntervalTimer)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.FolderGroup)
        Me.Panel1.Location = New System.Drawing.Point(418, 27)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(280, 273)
        Me.Panel1.TabIndex = 2
        '
        'FontGroup
        '
        Me.FontGroup.Controls.Add(Me.BPFontSize)
        Me.FontGroup.Controls.Add(Me.BPSKey)
        Me.FontGroup.Controls.Add(Me.BPFontName)
        Me.FontGroup.Controls.Add(Me.Label16)
        Me.FontGroup.Controls.Add(Me.LOGFontSize)
        Me.FontGroup.Controls.Add(Me.LOGSKey)
        Me.FontGroup.Controls.Add(Me.LOGFontName)
        Me.FontGroup.Controls.Add(Me.Label15)
        Me.FontGroup.Controls.Add(Me.RLFontSize)
        Me.FontGroup.Controls.Add(Me.RLSKey)
        Me.FontGroup.Controls.Add(Me.RLFontName)
        Me.FontGroup.Controls.Add(Me.Label14)
        Me.FontGroup.Location = New System.Drawing.Point(13, 168)
        Me.FontGroup.Name = "FontGroup"
        Me.FontGroup.Size = New System.Drawing.Size(256, 100)
        Me.FontGroup.TabIndex = 9
        Me.FontGroup.TabStop = False
        Me.FontGroup.Text = "フォント"
        '
        'BPFontSize
        '
        Me.BPFontSize.BackColor = System.Drawing.SystemColors.Control
        Me.BPFontSize.Location = New System.Drawing.Point(204, 66)
        Me.BPFontSize.Name = "BPFontSize"
        Me.BPFontSize.ReadOnly = True
        Me.BPFontSize.Size = New System.Drawing.Size(19, 19)
        Me.BPFontSize.TabIndex = 16
        Me.BPFontSize.TabStop = False
        Me.BPFontSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPSKey
        '
        Me.BPSKey.Location = New System.Drawing.Point(231, 66)
        Me.BPSKey.Name = "BPSKey"
        Me.BPSKey.Size = New System.Drawing.Size(19, 19)
        Me.BPSKey.TabIndex = 15
        Me.BPSKey.Text = "..."
        Me.BPSKey.UseVisualStyleBackColor = True
        '
        'BPFontName
        '
        Me.BPFontName.BackColor = System.Drawing.SystemColors.Control
        Me.BPFontName.Location = New System.Drawing.Point(104, 66)
        Me.BPFontName.Name = "BPFontName"
        Me.BPFontName.ReadOnly = True
        Me.BPFontName.Size = New System.Drawing.Size(92, 19)
        Me.BPFontName.TabIndex = 14
        Me.BPFontName.TabStop = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 68)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(74, 12)
        Me.Label16.TabIndex = 13
        Me.Label16.Text = "メール本文(&P):"
        '
        'LOGFontSize
        '
        Me.LOGFontSize.BackColor = System.Drawing.SystemColors.Control
        Me.LOGFontSize.Location = New System.Drawing.Point(204, 41)
        Me.LOGFontSize.Name = "LOGFontSize"
        Me.LOGFontSize.ReadOnly = True
        Me.LOGFontSize.Size = New System.Drawing.Size(19, 19)
        Me.LOGFontSize.TabIndex = 12
        Me.LOGFontSize.TabStop = False
        Me.LOGFontSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LOGSKey
        '
        Me.LOGSKey.Location = New System.Drawing.Point(231, 41)
        Me.LOGSKey.Name = "LOGSKey"
        Me.LOGSKey.Size = New System.Drawing.Size(19, 19)
        Me.LOGSKey.TabIndex = 11
        Me.LOGSKey.Text = "..."
        Me.LOGSKey.UseVisualStyleBackColor = True
        '
        'LOGFontName
        '
        Me.LOGFontName.BackColor = System.Drawing.SystemColors.Control
        Me.LOGFontName.Location = New System.Drawing.Point(104, 41)
        Me.LOGFontName.Name = "LOGFontName"
        Me.LOGFontName.ReadOnly = True
        Me.LOGFontName.Size = New System.Drawing.Size(92, 19)
        Me.LOGFontName.TabIndex = 10
        Me.LOGFontName.TabStop = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(6, 44)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(65, 12)
        Me.Label15.TabIndex = 9
        Me.Label15.Text = "動作ログ(&R):"
        '
        'RLFontSize
        '
        Me.RLFontSize.BackColor = System.Drawing.SystemColors.Control
        Me.RLFontSize.Location = New System.Drawing.Point(204, 18)
        Me.RLFontSize.Name = "RLFontSize"
        Me.RLFontSize.ReadOnly = True
        Me.RLFontSize.Size = New System.Drawing.Size(19, 19)
        Me.RLFontSize.TabIndex = 8
        Me.RLFontSize.TabStop = False
        Me.RLFontSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RLSKey
        '
        Me.RLSKey.Location = New System.Drawing.Point(231, 18)
        Me.RLSKey.Name = "RLSKey"
        Me.RLSKey.Size = New System.Drawing.Size(19, 19)
        Me.RLSKey.TabIndex = 7
        Me.RLSKey.Text = "..."
        Me.RLSKey.UseVisualStyleBackColor = True
        '
        'RLFontName
        '
        Me.RLFontName.BackColor = System.Drawing.SystemColors.Control
        Me.RLFontName.Location = New System.Drawing.Point(104, 18)
        Me.RLFontName.Name = "RLFontName"
        Me.RLFontName.ReadOnly = True
        Me.RLFontName.Size = New System.Drawing.Size(92, 19)
        Me.RLFontName.TabIndex = 6
        Me.RLFontName.TabStop = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 21)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 12)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "リマインダ一覧(&L):"
        '
        'RunDateGroup
        '
        Me.RunDateGroup.Controls.Add(Me.Label9)
        Me.RunDateGroup.Controls.Add(Me.RunDateEndN)
        Me.RunDateGroup.Controls.Add(Me.Label10)
        Me.RunDateGroup.Controls.Add(Me.RunDateEndH)
        Me.RunDateGroup.Controls.Add(Me.Label8)
        Me.RunDateGroup.Controls.Add(Me.RunDateStartN)
        Me.RunDateGroup.Controls.Add(Me.Label7)
        Me.RunDateGroup.Controls.Add(Me.RunDateStartH)
        Me.RunDateGroup.Controls.Add(Me.Label6)
        Me.RunDateGroup.Controls.Add(Me.Label5)
        Me.RunDateGroup.Controls.Add(Me.RunDateOpt)
        Me.RunDateGroup.Location = New System.Drawing.Point(13, 93)
        Me.RunDateGroup.Name = "RunDateGroup"
        Me.RunDateGroup.Size = New System.Drawing.Size(256, 69)
        Me.RunDateGroup.TabIndex = 8
        Me.RunDateGroup.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(202, 43)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(17, 12)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "分"
        '
        'RunDateEndN
        '
        Me.RunDateEndN.BackColor = System.Drawing.SystemColors.Window
        Me.RunDateEndN.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.RunDateEndN.Location = New System.Drawing.Point(154, 41)
        Me.RunDateEndN.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.RunDateEndN.Name = "RunDateEndN"
        Me.RunDateEndN.ReadOnly = True
        Me.RunDateEndN.Size = New System.Drawing.Size(42, 19)
        Me.RunDateEndN.TabIndex = 18
        Me.RunDateEndN.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.RunDateEndN.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(131, 43)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 12)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "時"
        '
        'RunDateEndH
        '
        Me.RunDateEndH.BackColor = System.Drawing.SystemColors.Window
        Me.RunDateEndH.Location = New System.Drawing.Point(83, 41)
        Me.RunDateEndH.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.RunDateEndH.Name = "RunDateEndH"
        Me.RunDateEndH.ReadOnly = True
        Me.RunDateEndH.Size = New System.Drawing.Size(42, 19)
        Me.RunDateEndH.TabIndex = 16
        Me.RunDateEndH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.RunDateEndH.Value = New Decimal(New Integer() {23, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(202, 20)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(17, 12)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "分"
        '
        'RunDateStartN
        '
        Me.RunDateStartN.BackColor = System.Drawing.SystemColors.Window
        Me.RunDateStartN.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.RunDateStartN.Location = New System.Drawing.Point(154, 18)
        Me.RunDateStartN.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.RunDateStartN.Name = "RunDateStartN"
        Me.RunDateStartN.ReadOnly = True
        Me.RunDateStartN.Size = New System.Drawing.Size(42, 19)
        Me.RunDateStartN.TabIndex = 13
        Me.RunDateStartN.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.RunDateStartN.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(131, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(17, 12)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "時"
        '
        'RunDateStartH
        '
        Me.RunDateStartH.BackColor = System.Drawing.SystemColors.Window
        Me.RunDateStartH.Location = New System.Drawing.Point(83, 18)
        Me.RunDateStartH.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.RunDateStartH.Name = "RunDateStartH"
        Me.RunDateStartH.ReadOnly = True
        Me.RunDateStartH.Size = New System.Drawing.Size(42, 19)
        Me.RunDateStartH.TabIndex = 11
        Me.RunDateStartH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.RunDateStartH.Value = New Decimal(New Integer() {23, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 12)
        Me.Label6.TabIndex = 15
        Me.Label6.Text = "終了時間(&E):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(71, 12)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "起動時間(&A):"
        '
        'RunDateOpt
        '
        Me.RunDateOpt.AutoSize = True
        Me.RunDateOpt.Location = New System.Drawing.Point(6, 0)
        Me.RunDateOpt.Name = "RunDateOpt"
        Me.RunDateOpt.Size = New System.Drawing.Size(216, 16)
        Me.RunDateOpt.TabIndex = 9
        Me.RunDateOpt.Text = "秀丸リマインダの実行時間を設定する(&T)"
        Me.RunDateOpt.UseVisualStyleBackColor = True
        '
        'IntervalTimer
        '
        Me.IntervalTimer.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.IntervalTimer.Location = New System.Drawing.Point(164, 68)
        Me.IntervalTimer.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.IntervalTimer.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.IntervalTimer.Name = "IntervalTimer"
        Me.IntervalTimer.Size = New System.Drawing.Size(53, 19)
        Me.IntervalTimer.TabIndex = 7
        Me.IntervalTimer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.IntervalTimer.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 12)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "内部タイマー動作間隔(秒)(&S):"
        '
        'FolderGroup
        '
        Me.FolderGroup.Controls.Add(Me.FKey)
        Me.FolderGroup.Controls.Add(Me.DataFolder)
        Me.FolderGroup.Location = New System.Drawing.Point(13, 13)
        Me.FolderGroup.Name = "FolderGroup"
        Me.FolderGroup.Size = New System.Drawing.Size(219, 45)
        Me.FolderGroup.TabIndex = 3
        Me.FolderGroup.TabStop = False
        Me.FolderGroup.Text = "GroupBox1"
        '
        'FKey
        '
        Me.FKey.Location = New System.Drawing.Point(177, 14)
        Me.FKey.Name = "FKey"
        Me.FKey.Size = New System.Drawing.Size(33, 23)
        Me.FKey.TabIndex = 5
        Me.FKey.Text = "..."
        Me.FKey.UseVisualStyleBackColor = True
        '
        'DataFolder
        '
        Me.DataFolder.BackColor = System.Drawing.SystemColors.Window
        Me.DataFolder.Location = New System.Drawing.Point(6, 18)
        Me.DataFolder.Name = "DataFolder"
        Me.DataFolder.ReadOnly = True
        Me.DataFolder.Size = New System.Drawing.Size(165, 19)
        Me.DataFolder.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.SendModeOpt)
        Me.Panel2.Controls.Add(Me.HotKeyGroup)
        Me.Panel2.Controls.Add(Me.SkipGroup)
        Me.Panel2.Controls.Add(Me.EditOpt)
        Me.Panel2.Location = New System.Drawing.Point(27, 336)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(108, 103)
        Me.Panel2.TabIndex = 4
        '
        'SendModeOpt
        '
        Me.SendModeOpt.AutoSize = True
        Me.SendModeOpt.Location = New System.Drawing.Point(0, 230)
        Me.SendModeOpt.Name = "SendModeOpt"
        Me.SendModeOpt.Size = New System.Drawing.Size(288, 16)
        Me.SendModeOpt.TabIndex = 36
        Me.SendModeOpt.Text = "リマインダ送信時に秀丸メールのマクロを動作させない(&M)"
        Me.SendModeOpt.UseVisualStyleBackColor = True
        '
        'HotKeyGroup
        '
        Me.HotKeyGroup.Controls.Add(Me.HotKey2)
        Me.HotKeyGroup.Controls.Add(Me.Label12)
        Me.HotKeyGroup.Controls.Add(Me.HotKey)
        Me.HotKeyGroup.Controls.Add(Me.Label1)
        Me.HotKeyGroup.Controls.Add(Me.HotKeyOpt)
        Me.HotKeyGroup.Location = New System.Drawing.Point(3, 3)
        Me.HotKeyGroup.Name = "HotKeyGroup"
        Me.HotKeyGroup.Size = New System.Drawing.Size(270, 112)
        Me.HotKeyGroup.TabIndex = 25
        Me.HotKeyGroup.TabStop = False
        Me.HotKeyGroup.Text = "GroupBox1"
        '
        'HotKey2
        '
        Me.HotKey2.BackColor = System.Drawing.SystemColors.Window
        Me.HotKey2.Location = New System.Drawing.Point(59, 66)
        Me.HotKey2.Name = "HotKey2"
        Me.HotKey2.ReadOnly = True
        Me.HotKey2.Size = New System.Drawing.Size(112, 19)
        Me.HotKey2.TabIndex = 30
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(15, 69)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(44, 12)
        Me.Label12.TabIndex = 29
        Me.Label12.Text = "Label12"
        '
        'HotKey
        '
        Me.HotKey.BackColor = System.Drawing.SystemColors.Window
        Me.HotKey.Location = New System.Drawing.Point(59, 41)
        Me.HotKey.Name = "HotKey"
        Me.HotKey.ReadOnly = True
        Me.HotKey.Size = New System.Drawing.Size(112, 19)
        Me.HotKey.TabIndex = 28
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 12)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Label1"
        '
        'HotKeyOpt
        '
        Me.HotKeyOpt.AutoSize = True
        Me.HotKeyOpt.Location = New System.Drawing.Point(15, 18)
        Me.HotKeyOpt.Name = "HotKeyOpt"
        Me.HotKeyOpt.Size = New System.Drawing.Size(82, 16)
        Me.HotKeyOpt.TabIndex = 26
        Me.HotKeyOpt.Text = "CheckBox1"
        Me.HotKeyOpt.UseVisualStyleBackColor = True
        '
        'SkipGroup
        '
        Me.SkipGroup.Controls.Add(Me.SkipUnsentMail)
        Me.SkipGroup.Controls.Add(Me.SkipOpt)
        Me.SkipGroup.Controls.Add(Me.OverDate)
        Me.SkipGroup.Controls.Add(Me.Label2)
        Me.SkipGroup.Location = New System.Drawing.Point(3, 121)
        Me.SkipGroup.Name = "SkipGroup"
        Me.SkipGroup.Size = New System.Drawing.Size(270, 81)
        Me.SkipGroup.TabIndex = 31
        Me.SkipGroup.TabStop = False
        '
        'SkipUnsentMail
        '
        Me.SkipUnsentMail.AutoSize = True
        Me.SkipUnsentMail.Location = New System.Drawing.Point(7, 59)
        Me.SkipUnsentMail.Name = "SkipUnsentMail"
        Me.SkipUnsentMail.Size = New System.Drawing.Size(234, 16)
        Me.SkipUnsentMail.TabIndex = 35
        Me.SkipUnsentMail.Text = "スキップ処理後未送信フォルダに保存する(&U)"
        Me.SkipUnsentMail.UseVisualStyleBackColor = True
        '
        'SkipOpt
        '
        Me.SkipOpt.AutoSize = True
        Me.SkipOpt.Location = New System.Drawing.Point(6, 0)
        Me.SkipOpt.Name = "SkipOpt"
        Me.SkipOpt.Size = New System.Drawing.Size(248, 16)
        Me.SkipOpt.TabIndex = 32
        Me.SkipOpt.Text = "リマインダ実行時にスキップ処理を有効にする(&R)"
        Me.SkipOpt.UseVisualStyleBackColor = True
        '
        'OverDate
        '
        Me.OverDate.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.OverDate.Location = New System.Drawing.Point(182, 26)
        Me.OverDate.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.OverDate.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.OverDate.Name = "OverDate"
        Me.OverDate.Size = New System.Drawing.Size(53, 19)
        Me.OverDate.TabIndex = 34
        Me.OverDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.OverDate.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(155, 12)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "実行をスキップする時間(分)(&M):"
        '
        'EditOpt
        '
        Me.EditOpt.AutoSize = True
        Me.EditOpt.Location = New System.Drawing.Point(3, 208)
        Me.EditOpt.Name = "EditOpt"
        Me.EditOpt.Size = New System.Drawing.Size(214, 16)
        Me.EditOpt.TabIndex = 35
        Me.EditOpt.Text = "本文の編集にはテキストエディタを使う(&E)"
        Me.EditOpt.UseVisualStyleBackColor = True
        '
        'SetupTree
        '
        Me.SetupTree.HideSelection = False
        Me.SetupTree.Location = New System.Drawing.Point(14, 27)
        Me.SetupTree.Name = "SetupTree"
        Me.SetupTree.Size = New System.Drawing.Size(121, 67)
        Me.SetupTree.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 12)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "設定項目(&L)"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ResumeTimeOpt)
        Me.Panel3.Controls.Add(Me.Label11)
        Me.Panel3.Controls.Add(Me.PowerModeGroup)
        Me.Panel3.Controls.Add(Me.PowerOpt)
        Me.Panel3.Location = New System.Drawing.Point(27, 445)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(116, 92)
        Me.Panel3.TabIndex = 5
        '
        'ResumeTimeOpt
        '
        Me.ResumeTimeOpt.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.ResumeTimeOpt.Location = New System.Drawing.Point(207, 27)
        Me.ResumeTimeOpt.Maximum = New Decimal(New Integer() {300, 0, 0, 0})
        Me.ResumeTimeOpt.Minimum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.ResumeTimeOpt.Name = "ResumeTimeOpt"
        Me.ResumeTimeOpt.Size = New System.Drawing.Size(53, 19)
        Me.ResumeTimeOpt.TabIndex = 39
        Me.ResumeTimeOpt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ResumeTimeOpt.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(19, 29)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(185, 12)
        Me.Label11.TabIndex = 38
        Me.Label11.Text = "サスペンドからの復帰タイミング(秒)(&M):"
        '
        'PowerModeGroup
        '
        Me.PowerModeGroup.Controls.Add(Me.PowerModeOpt3)
        Me.PowerModeGroup.Controls.Add(Me.PowerModeOpt2)
        Me.PowerModeGroup.Controls.Add(Me.PowerModeOpt1)
        Me.PowerModeGroup.Location = New System.Drawing.Point(21, 61)
        Me.PowerModeGroup.Name = "PowerModeGroup"
        Me.PowerModeGroup.Size = New System.Drawing.Size(239, 85)
        Me.PowerModeGroup.TabIndex = 40
        Me.PowerModeGroup.TabStop = False
        Me.PowerModeGroup.Text = "リマインダ処理後の動作"
        '
        'PowerModeOpt3
        '
        Me.PowerModeOpt3.AutoSize = True
        Me.PowerModeOpt3.Location = New System.Drawing.Point(6, 62)
        Me.PowerModeOpt3.Name = "PowerModeOpt3"
        Me.PowerModeOpt3.Size = New System.Drawing.Size(115, 16)
        Me.PowerModeOpt3.TabIndex = 43
        Me.PowerModeOpt3.Text = "休止状態にする(&H)"
        Me.PowerModeOpt3.UseVisualStyleBackColor = True
        '
        'PowerModeOpt2
        '
        Me.PowerModeOpt2.AutoSize = True
        Me.PowerModeOpt2.Location = New System.Drawing.Point(6, 40)
        Me.PowerModeOpt2.Name = "PowerModeOpt2"
        Me.PowerModeOpt2.Size = New System.Drawing.Size(139, 16)
        Me.PowerModeOpt2.TabIndex = 42
        Me.PowerModeOpt2.Text = "スタンバイモードにする(&S)"
        Me.PowerModeOpt2.UseVisualStyleBackColor = True
        '
        'PowerModeOpt1
        '
        Me.PowerModeOpt1.AutoSize = True
        Me.PowerModeOpt1.Checked = True
        Me.PowerModeOpt1.Location = New System.Drawing.Point(6, 18)
        Me.PowerModeOpt1.Name = "PowerModeOpt1"
        Me.PowerModeOpt1.Size = New System.Drawing.Size(89, 16)
        Me.PowerModeOpt1.TabIndex = 41
        Me.PowerModeOpt1.TabStop = True
        Me.PowerModeOpt1.Text = "何もしない(&N)"
        Me.PowerModeOpt1.UseVisualStyleBackColor = True
        '
        'PowerOpt
        '
        Me.PowerOpt.AutoSize = True
        Me.PowerOpt.Location = New System.Drawing.Point(0, 0)
        Me.PowerOpt.Name = "PowerOpt"
        Me.PowerOpt.Size = New System.Drawing.Size(268, 16)
        Me.PowerOpt.TabIndex = 37
        Me.PowerOpt.Text = "スタンバイ・休止状態の時はパソコンを復帰させる(&W)"
        Me.PowerOpt.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.ClearHistKey)
        Me.Panel4.Location = New System.Drawing.Point(159, 446)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(94, 56)
        Me.Panel4.TabIndex = 6
        '
        'ClearHistKey
        '
        Me.ClearHistKey.Location = New System.Drawing.Point(3, 2)
        Me.ClearHistKey.Name = "ClearHistKey"
        Me.ClearHistKey.Size = New System.Drawing.Size(161, 23)
        Me.ClearHistKey.TabIndex = 45
        Me.ClearHistKey.Text = "宛先の履歴を消去する(&C)"
        Me.ClearHistKey.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.DayType)
        Me.Panel5.Controls.Add(Me.DayTypeLabel)
        Me.Panel5.Controls.Add(Me.KeitaiOpt)
        Me.Panel5.Controls.Add(Me.PreDay)
        Me.Panel5.Controls.Add(Me.PreDayOpt)
        Me.Panel5.Controls.Add(Me.DateDOptType2)
        Me.Panel5.Controls.Add(Me.TimeType)
        Me.Panel5.Controls.Add(Me.TimeTypeOpt)
        Me.Panel5.Controls.Add(Me.DayTypeOpt)
        Me.Panel5.Controls.Add(Me.RunType)
        Me.Panel5.Controls.Add(Me.RunTypeOpt)
        Me.Panel5.Controls.Add(Me.ProType)
        Me.Panel5.Controls.Add(Me.ProTypeOpt)
        Me.Panel5.Controls.Add(Me.DefAddress)
        Me.Panel5.Controls.Add(Me.DefAddressOpt)
        Me.Panel5.Controls.Add(Me.HMMOpt)
        Me.Panel5.Controls.Add(Me.Label13)
        Me.Panel5.Location = New System.Drawing.Point(150, 27)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(262, 273)
        Me.Panel5.TabIndex = 3
        '
        'DayType
        '
        Me.DayType.Location = New System.Drawing.Point(80, 141)
        Me.DayType.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.DayType.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DayType.Name = "DayType"
        Me.DayType.Size = New System.Drawing.Size(57, 19)
        Me.DayType.TabIndex = 9
        Me.DayType.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.DayType.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'DayTypeLabel
        '
        Me.DayTypeLabel.AutoSize = True
        Me.DayTypeLabel.Location = New System.Drawing.Point(143, 143)
        Me.DayTypeLabel.Name = "DayTypeLabel"
        Me.DayTypeLabel.Size = New System.Drawing.Size(29, 12)
        Me.DayTypeLabel.TabIndex = 10
        Me.DayTypeLabel.Text = "日後"
        '
        'KeitaiOpt
        '
        Me.KeitaiOpt.AutoSize = True
        Me.KeitaiOpt.Location = New System.Drawing.Point(9, 66)
        Me.KeitaiOpt.Name = "KeitaiOpt"
        Me.KeitaiOpt.Size = New System.Drawing.Size(242, 16)
        Me.KeitaiOpt.TabIndex = 3
        Me.KeitaiOpt.Text = "自動折り返し部分に改行コードを入れない(&M)"
        Me.KeitaiOpt.UseVisualStyleBackColor = True
        '
        'PreDay
        '
        Me.PreDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PreDay.Enabled = False
        Me.PreDay.FormattingEnabled = True
        Me.PreDay.Items.AddRange(New Object() {"１日前から実行", "２日前から実行", "３日前から実行", "４日前から実行"})
        Me.PreDay.Location = New System.Drawing.Point(98, 194)
        Me.PreDay.Name = "PreDay"
        Me.PreDay.Size = New System.Drawing.Size(159, 20)
        Me.PreDay.TabIndex = 14
        '
        'PreDayOpt
        '
        Me.PreDayOpt.AutoSize = True
        Me.PreDayOpt.Location = New System.Drawing.Point(9, 196)
        Me.PreDayOpt.Name = "PreDayOpt"
        Me.PreDayOpt.Size = New System.Drawing.Size(83, 16)
        Me.PreDayOpt.TabIndex = 13
        Me.PreDayOpt.Text = "プレ実行(&P):"
        Me.PreDayOpt.UseVisualStyleBackColor = True
        '
        'DateDOptType2
        '
        Me.DateDOptType2.AutoSize = True
        Me.DateDOptType2.Location = New System.Drawing.Point(10, 223)
        Me.DateDOptType2.Name = "DateDOptType2"
        Me.DateDOptType2.Size = New System.Drawing.Size(187, 16)
        Me.DateDOptType2.TabIndex = 15
        Me.DateDOptType2.Text = "土曜・日曜・祝日は実行しない(&Q)"
        Me.DateDOptType2.UseVisualStyleBackColor = True
        '
        'TimeType
        '
        Me.TimeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TimeType.FormattingEnabled = True
        Me.TimeType.Items.AddRange(New Object() {"00:00時に設定する", "01:00時に設定する", "02:00時に設定する", "03:00時に設定する", "04:00時に設定する", "05:00時に設定する", "06:00時に設定する", "07:00時に設定する", "08:00時に設定する", "09:00時に設定する", "10:00時に設定する", "11:00時に設定する", "12:00時に設定する", "13:00時に設定する", "14:00時に設定する", "15:00時に設定する", "16:00時に設定する", "17:00時に設定する", "18:00時に設定する", "19:00時に設定する", "20:00時に設定する", "21:00時に設定する", "22:00時に設定する", "23:00時に設定する"})
        Me.TimeType.Location = New System.Drawing.Point(80, 168)
        Me.TimeType.Name = "TimeType"
        Me.TimeType.Size = New System.Drawing.Size(177, 20)
        Me.TimeType.TabIndex = 12
        '
        'TimeTypeOpt
        '
        Me.TimeTypeOpt.AutoSize = True
        Me.TimeTypeOpt.Location = New System.Drawing.Point(9, 168)
        Me.TimeTypeOpt.Name = "TimeTypeOpt"
        Me.TimeTypeOpt.Size = New System.Drawing.Size(65, 16)
        Me.TimeTypeOpt.TabIndex = 11
        Me.TimeTypeOpt.Text = "時間(&E):"
        Me.TimeTypeOpt.UseVisualStyleBackColor = True
        '
        'DayTypeOpt
        '
        Me.DayTypeOpt.AutoSize = True
        Me.DayTypeOpt.Location = New System.Drawing.Point(9, 142)
        Me.DayTypeOpt.Name = "DayTypeOpt"
        Me.DayTypeOpt.Size = New System.Drawing.Size(66, 16)
        Me.DayTypeOpt.TabIndex = 8
        Me.DayTypeOpt.Text = "日付(&D):"
        Me.DayTypeOpt.UseVisualStyleBackColor = True
        '
        'RunType
        '
        Me.RunType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RunType.FormattingEnabled = True
        Me.RunType.Items.AddRange(New Object() {"送信する", "未送信フォルダに保存する", "編集用に開く"})
        Me.RunType.Location = New System.Drawing.Point(80, 116)
        Me.RunType.Name = "RunType"
        Me.RunType.Size = New System.Drawing.Size(177, 20)
        Me.RunType.TabIndex = 7
        '
        'RunTypeOpt
        '
        Me.RunTypeOpt.AutoSize = True
        Me.RunTypeOpt.Location = New System.Drawing.Point(9, 116)
        Me.RunTypeOpt.Name = "RunTypeOpt"
        Me.RunTypeOpt.Size = New System.Drawing.Size(66, 16)
        Me.RunTypeOpt.TabIndex = 6
        Me.RunTypeOpt.Text = "動作(&R):"
        Me.RunTypeOpt.UseVisualStyleBackColor = True
        '
        'ProType
        '
        Me.ProType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProType.FormattingEnabled = True
        Me.ProType.Items.AddRange(New Object() {"指定日に一度だけ実行する", "週単位の繰り返し実行", "月単位の繰り返し実行", "月単位の繰り返し実行(月末指定)", "年単位の繰り返し実行", "毎日実行する"})
        Me.ProType.Location = New System.Drawing.Point(81, 91)
        Me.ProType.Name = "ProType"
        Me.ProType.Size = New System.Drawing.Size(177, 20)
        Me.ProType.TabIndex = 5
        '
        'ProTypeOpt
        '
        Me.ProTypeOpt.AutoSize = True
        Me.ProTypeOpt.Location = New System.Drawing.Point(10, 91)
        Me.ProTypeOpt.Name = "ProTypeOpt"
        Me.ProTypeOpt.Size = New System.Drawing.Size(67, 16)
        Me.ProTypeOpt.TabIndex = 4
        Me.ProTypeOpt.Text = "タイプ(&T):"
        Me.ProTypeOpt.UseVisualStyleBackColor = True
        '
        'DefAddress
        '
        Me.DefAddress.Location = New System.Drawing.Point(80, 41)
        Me.DefAddress.Name = "DefAddress"
        Me.DefAddress.Size = New System.Drawing.Size(177, 19)
        Me.DefAddress.TabIndex = 2
        '
        'DefAddressOpt
        '
        Me.DefAddressOpt.AutoSize = True
        Me.DefAddressOpt.Location = New System.Drawing.Point(9, 44)
        Me.DefAddressOpt.Name = "DefAddressOpt"
        Me.DefAddressOpt.Size = New System.Drawing.Size(66, 16)
        Me.DefAddressOpt.TabIndex = 1
        Me.DefAddressOpt.Text = "宛先(&V):"
        Me.DefAddressOpt.UseVisualStyleBackColor = True
        '
        'HMMOpt
        '
        Me.HMMOpt.AutoSize = True
        Me.HMMOpt.Location = New System.Drawing.Point(9, 245)
        Me.HMMOpt.Name = "HMMOpt"
        Me.HMMOpt.Size = New System.Drawing.Size(248, 16)
        Me.HMMOpt.TabIndex = 16
        Me.HMMOpt.Text = "秀丸メールから呼び出された時のみ適用する(&H)"
        Me.HMMOpt.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 9)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(252, 12)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "　リマインダ作成ダイアログの標準設定を指定します。"
        '
        'HelpKey
        '
        Me.HelpKey.Location = New System.Drawing.Point(650, 504)
        Me.HelpKey.Name = "HelpKey"
        Me.HelpKey.Size = New System.Drawing.Size(75, 23)
        Me.HelpKey.TabIndex = 10
        Me.HelpKey.Text = "ヘルプ"
        Me.HelpKey.UseVisualStyleBackColor = True
        '
        'frmSetupWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(737, 558)
        Me.Controls.Add(Me.HelpKey)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.SetupTree)
        Me.Controls.Add(Me.DLabel)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.OkKey)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetupWin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSetupWin"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.FontGroup.ResumeLayout(False)
        Me.FontGroup.PerformLayout()
        Me.RunDateGroup.ResumeLayout(False)
        Me.RunDateGroup.PerformLayout()
        CType(Me.RunDateEndN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RunDateEndH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RunDateStartN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RunDateStartH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IntervalTimer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FolderGroup.ResumeLayout(False)
        Me.FolderGroup.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.HotKeyGroup.ResumeLayout(False)
        Me.HotKeyGroup.PerformLayout()
        Me.SkipGroup.ResumeLayout(False)
        Me.SkipGroup.PerformLayout()
        CType(Me.OverDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.ResumeTimeOpt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PowerModeGroup.ResumeLayout(False)
        Me.PowerModeGroup.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.DayType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents CancelKey As System.Windows.Forms.Button
    Friend WithEvents DLabel As System.Windows.Forms.Label
    Friend WithEvents HLPCtl As System.Windows.Forms.HelpProvider
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents IntervalTimer As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FolderGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FKey As System.Windows.Forms.Button
    Friend WithEvents DataFolder As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents SkipGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SkipOpt As System.Windows.Forms.CheckBox
    Friend WithEvents OverDate As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents EditOpt As System.Windows.Forms.CheckBox
    Friend WithEvents SetupTree As System.Windows.Forms.TreeView
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents RunDateGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RunDateOpt As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents RunDateStartN As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents RunDateStartH As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents RunDateEndN As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents RunDateEndH As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PowerOpt As System.Windows.Forms.CheckBox
    Friend WithEvents PowerModeGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PowerModeOpt3 As System.Windows.Forms.RadioButton
    Friend WithEvents PowerModeOpt2 As System.Windows.Forms.RadioButton
    Friend WithEvents PowerModeOpt1 As System.Windows.Forms.RadioButton
    Friend WithEvents ResumeTimeOpt As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents ClearHistKey As System.Windows.Forms.Button
    Friend WithEvents HotKeyGroup As System.Windows.Forms.GroupBox
    Friend WithEvents HotKey As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HotKeyOpt As System.Windows.Forms.CheckBox
    Friend WithEvents HotKey2 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents SkipUnsentMail As System.Windows.Forms.CheckBox
    Friend WithEvents SendModeOpt As System.Windows.Forms.CheckBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents DefAddress As System.Windows.Forms.TextBox
    Friend WithEvents DefAddressOpt As System.Windows.Forms.CheckBox
    Friend WithEvents ProType As System.Windows.Forms.ComboBox
    Friend WithEvents ProTypeOpt As System.Windows.Forms.CheckBox
    Friend WithEvents RunType As System.Windows.Forms.ComboBox
    Friend WithEvents RunTypeOpt As System.Windows.Forms.CheckBox
    Friend WithEvents DayTypeOpt As System.Windows.Forms.CheckBox
    Friend WithEvents TimeType As System.Windows.Forms.ComboBox
    Friend WithEvents TimeTypeOpt As System.Windows.Forms.CheckBox
    Friend WithEvents PreDay As System.Windows.Forms.ComboBox
    Friend WithEvents PreDayOpt As System.Windows.Forms.CheckBox
    Friend WithEvents DateDOptType2 As System.Windows.Forms.CheckBox
    Friend WithEvents HMMOpt As System.Windows.Forms.CheckBox
    Friend WithEvents KeitaiOpt As System.Windows.Forms.CheckBox
    Friend WithEvents DayTypeLabel As System.Windows.Forms.Label
    Friend WithEvents DayType As System.Windows.Forms.NumericUpDown
    Friend WithEvents FontGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RLSKey As System.Windows.Forms.Button
    Friend WithEvents RLFontName As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents RLFontSize As System.Windows.Forms.TextBox
    Friend WithEvents BPFontSize As System.Windows.Forms.TextBox
    Friend WithEvents BPSKey As System.Windows.Forms.Button
    Friend WithEvents BPFontName As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents LOGFontSize As System.Windows.Forms.TextBox
    Friend WithEvents LOGSKey As System.Windows.Forms.Button
    Friend WithEvents LOGFontName As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents HelpKey As System.Windows.Forms.Button
End Class
