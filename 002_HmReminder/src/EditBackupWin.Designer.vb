<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditBackupWin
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
        Me.FileList = New System.Windows.Forms.ListBox()
        Me.CloseKey = New System.Windows.Forms.Button()
        Me.DeleteKey = New System.Windows.Forms.Button()
        Me.ChangeKey = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LookKey = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HLPCtl = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'FileList
        '
        Me.FileList.FormattingEnabled = True
        Me.FileList.ItemHeight = 12
        Me.FileList.Location = New System.Drawing.Point(12, 24)
        Me.FileList.Name = "FileList"
        Me.FileList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.FileList.Size = New System.Drawing.Size(196, 136)
        Me.FileList.TabIndex = 1
        '
        'CloseKey
        '
        Me.CloseKey.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseKey.Location = New System.Drawing.Point(216, 140)
        Me.CloseKey.Name = "CloseKey"
        Me.CloseKey.Size = New System.Drawing.Size(105, 23)
        Me.CloseKey.TabIndex = 5
        Me.CloseKey.Text = "閉じる"
        Me.CloseKey.UseVisualStyleBackColor = True
        '
        'DeleteKey
        '
        Me.DeleteKey.Location = New System.Drawing.Point(215, 53)
        Me.DeleteKey.Name = "DeleteKey"
        Me.DeleteKey.Size = New System.Drawing.Size(106, 23)
        Me.DeleteKey.TabIndex = 3
        Me.DeleteKey.Text = "削除(&D)"
        Me.DeleteKey.UseVisualStyleBackColor = True
        '
        'ChangeKey
        '
        Me.ChangeKey.Location = New System.Drawing.Point(216, 82)
        Me.ChangeKey.Name = "ChangeKey"
        Me.ChangeKey.Size = New System.Drawing.Size(105, 23)
        Me.ChangeKey.TabIndex = 4
        Me.ChangeKey.Text = "入れ替える(&C)"
        Me.ChangeKey.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(198, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "保存されているバックアップファイル一覧(&L)"
        '
        'LookKey
        '
        Me.LookKey.Location = New System.Drawing.Point(214, 24)
        Me.LookKey.Name = "LookKey"
        Me.LookKey.Size = New System.Drawing.Size(106, 23)
        Me.LookKey.TabIndex = 2
        Me.LookKey.Text = "内容を確認する(&V)"
        Me.LookKey.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(214, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'EditBackupWin
        '
        Me.AcceptButton = Me.LookKey
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseKey
        Me.ClientSize = New System.Drawing.Size(344, 175)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LookKey)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ChangeKey)
        Me.Controls.Add(Me.DeleteKey)
        Me.Controls.Add(Me.CloseKey)
        Me.Controls.Add(Me.FileList)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditBackupWin"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "バックアップファイルの整理"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileList As System.Windows.Forms.ListBox
    Friend WithEvents CloseKey As System.Windows.Forms.Button
    Friend WithEvents DeleteKey As System.Windows.Forms.Button
    Friend WithEvents ChangeKey As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LookKey As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HLPCtl As System.Windows.Forms.HelpProvider

End Class
