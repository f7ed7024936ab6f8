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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TrayMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuList = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBackup = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FSWatcher = New System.IO.FileSystemWatcher()
        Me.TrayMenu.SuspendLayout()
        CType(Me.FSWatcher, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TrayIcon
        '
        Me.TrayIcon.ContextMenuStrip = Me.TrayMenu
        Me.TrayIcon.Icon = Global.HmReminder.My.Resources.HmReminder
        Me.TrayIcon.Text = "秀丸リマインダ"
        '
        'TrayMenu
        '
        Me.TrayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuNew, Me.MenuList, Me.MenuSep1, Me.MenuSetup, Me.MenuBackup, Me.MenuAbout, Me.MenuSep2, Me.MenuExit})
        Me.TrayMenu.Name = "TrayMenu"
        Me.TrayMenu.Size = New System.Drawing.Size(221, 148)
        '
        'MenuNew
        '
        Me.MenuNew.Name = "MenuNew"
        Me.MenuNew.Size = New System.Drawing.Size(220, 22)
        Me.MenuNew.Text = "リマインダの作成(&N)..."
        '
        'MenuList
        '
        Me.MenuList.Name = "MenuList"
        Me.MenuList.Size = New System.Drawing.Size(220, 22)
        Me.MenuList.Text = "リマインダの一覧(&L)..."
        '
        'MenuSep1
        '
        Me.MenuSep1.Name = "MenuSep1"
        Me.MenuSep1.Size = New System.Drawing.Size(217, 6)
        '
        'MenuSetup
        '
        Me.MenuSetup.Name = "MenuSetup"
        Me.MenuSetup.Size = New System.Drawing.Size(220, 22)
        Me.MenuSetup.Text = "動作環境の設定(&S)..."
        '
        'MenuBackup
        '
        Me.MenuBackup.Name = "MenuBackup"
        Me.MenuBackup.Size = New System.Drawing.Size(220, 22)
        Me.MenuBackup.Text = "バックアップの管理(&B)..."
        '
        'MenuAbout
        '
        Me.MenuAbout.Name = "MenuAbout"
        Me.MenuAbout.Size = New System.Drawing.Size(220, 22)
        Me.MenuAbout.Text = "バージョン情報(&A)..."
        '
        'MenuSep2
        '
        Me.MenuSep2.Name = "MenuSep2"
        Me.MenuSep2.Size = New System.Drawing.Size(217, 6)
        '
        'MenuExit
        '
        Me.MenuExit.Name = "MenuExit"
        Me.MenuExit.Size = New System.Drawing.Size(220, 22)
        Me.MenuExit.Text = "終了(&X)"
        '
        'FSWatcher
        '
        Me.FSWatcher.EnableRaisingEvents = False
        Me.FSWatcher.Filter = "hmreminder.ini"
        Me.FSWatcher.NotifyFilter = System.IO.NotifyFilters.LastWrite
        Me.FSWatcher.SynchronizingObject = Me
        '
        'MainWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(120, 40)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Location = New System.Drawing.Point(-32000, -32000)
        Me.Name = "MainWin"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "秀丸リマインダ"
        Me.TrayMenu.ResumeLayout(False)
        CType(Me.FSWatcher, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents TrayMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBackup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemTimer As System.Windows.Forms.Timer
    Friend WithEvents FSWatcher As System.IO.FileSystemWatcher
End Class
