<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemListWin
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
        Me.RemList = New System.Windows.Forms.ListView()
        Me.NewKey = New System.Windows.Forms.Button()
        Me.EditKey = New System.Windows.Forms.Button()
        Me.DeleteKey = New System.Windows.Forms.Button()
        Me.StateKey = New System.Windows.Forms.Button()
        Me.PrevKey = New System.Windows.Forms.Button()
        Me.BackupKey = New System.Windows.Forms.Button()
        Me.CloseKey = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'RemList
        '
        Me.RemList.FullRowSelect = True
        Me.RemList.GridLines = True
        Me.RemList.HideSelection = False
        Me.RemList.LabelWrap = False
        Me.RemList.Location = New System.Drawing.Point(0, 0)
        Me.RemList.MultiSelect = False
        Me.RemList.Name = "RemList"
        Me.RemList.ShowItemToolTips = True
        Me.RemList.Size = New System.Drawing.Size(600, 260)
        Me.RemList.TabIndex = 0
        Me.RemList.UseCompatibleStateImageBehavior = False
        Me.RemList.View = System.Windows.Forms.View.Details
        '
        'NewKey
        '
        Me.NewKey.Location = New System.Drawing.Point(8, 268)
        Me.NewKey.Name = "NewKey"
        Me.NewKey.Size = New System.Drawing.Size(75, 23)
        Me.NewKey.TabIndex = 1
        Me.NewKey.Text = "作成(&N)"
        Me.NewKey.UseVisualStyleBackColor = True
        '
        'EditKey
        '
        Me.EditKey.Location = New System.Drawing.Point(89, 268)
        Me.EditKey.Name = "EditKey"
        Me.EditKey.Size = New System.Drawing.Size(75, 23)
        Me.EditKey.TabIndex = 2
        Me.EditKey.Text = "詳細(&D)"
        Me.EditKey.UseVisualStyleBackColor = True
        '
        'DeleteKey
        '
        Me.DeleteKey.Location = New System.Drawing.Point(170, 268)
        Me.DeleteKey.Name = "DeleteKey"
        Me.DeleteKey.Size = New System.Drawing.Size(75, 23)
        Me.DeleteKey.TabIndex = 3
        Me.DeleteKey.Text = "削除(&E)"
        Me.DeleteKey.UseVisualStyleBackColor = True
        '
        'StateKey
        '
        Me.StateKey.Location = New System.Drawing.Point(251, 268)
        Me.StateKey.Name = "StateKey"
        Me.StateKey.Size = New System.Drawing.Size(75, 23)
        Me.StateKey.TabIndex = 4
        Me.StateKey.Text = "中止/再開(&S)"
        Me.StateKey.UseVisualStyleBackColor = True
        '
        'PrevKey
        '
        Me.PrevKey.Location = New System.Drawing.Point(332, 268)
        Me.PrevKey.Name = "PrevKey"
        Me.PrevKey.Size = New System.Drawing.Size(75, 23)
        Me.PrevKey.TabIndex = 5
        Me.PrevKey.Text = "本文(&P)"
        Me.PrevKey.UseVisualStyleBackColor = True
        '
        'BackupKey
        '
        Me.BackupKey.Location = New System.Drawing.Point(413, 268)
        Me.BackupKey.Name = "BackupKey"
        Me.BackupKey.Size = New System.Drawing.Size(75, 23)
        Me.BackupKey.TabIndex = 6
        Me.BackupKey.Text = "バックアップ(&B)"
        Me.BackupKey.UseVisualStyleBackColor = True
        '
        'CloseKey
        '
        Me.CloseKey.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseKey.Location = New System.Drawing.Point(517, 268)
        Me.CloseKey.Name = "CloseKey"
        Me.CloseKey.Size = New System.Drawing.Size(75, 23)
        Me.CloseKey.TabIndex = 7
        Me.CloseKey.Text = "閉じる"
        Me.CloseKey.UseVisualStyleBackColor = True
        '
        'frmRemListWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseKey
        Me.ClientSize = New System.Drawing.Size(780, 300)
        Me.Controls.Add(Me.RemList)
        Me.Controls.Add(Me.NewKey)
        Me.Controls.Add(Me.EditKey)
        Me.Controls.Add(Me.DeleteKey)
        Me.Controls.Add(Me.StateKey)
        Me.Controls.Add(Me.PrevKey)
        Me.Controls.Add(Me.BackupKey)
        Me.Controls.Add(Me.CloseKey)
        Me.MinimizeBox = False
        Me.Name = "frmRemListWin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "リマインダの一覧"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RemList As System.Windows.Forms.ListView
    Friend WithEvents NewKey As System.Windows.Forms.Button
    Friend WithEvents EditKey As System.Windows.Forms.Button
    Friend WithEvents DeleteKey As System.Windows.Forms.Button
    Friend WithEvents StateKey As System.Windows.Forms.Button
    Friend WithEvents PrevKey As System.Windows.Forms.Button
    Friend WithEvents BackupKey As System.Windows.Forms.Button
    Friend WithEvents CloseKey As System.Windows.Forms.Button
End Class
