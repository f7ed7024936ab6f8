<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditWin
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
        Me.EditArea = New System.Windows.Forms.TextBox()
        Me.AKey = New System.Windows.Forms.Button()
        Me.OkKey = New System.Windows.Forms.Button()
        Me.CancelKey = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'EditArea
        '
        Me.EditArea.AcceptsReturn = True
        Me.EditArea.AcceptsTab = True
        Me.EditArea.Location = New System.Drawing.Point(0, 0)
        Me.EditArea.MaxLength = 0
        Me.EditArea.Multiline = True
        Me.EditArea.Name = "EditArea"
        Me.EditArea.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.EditArea.Size = New System.Drawing.Size(480, 300)
        Me.EditArea.TabIndex = 0
        Me.EditArea.WordWrap = False
        '
        'AKey
        '
        Me.AKey.Location = New System.Drawing.Point(8, 308)
        Me.AKey.Name = "AKey"
        Me.AKey.Size = New System.Drawing.Size(100, 23)
        Me.AKey.TabIndex = 1
        Me.AKey.Text = "アドレス帳(&A)"
        Me.AKey.UseVisualStyleBackColor = True
        '
        'OkKey
        '
        Me.OkKey.Location = New System.Drawing.Point(316, 308)
        Me.OkKey.Name = "OkKey"
        Me.OkKey.Size = New System.Drawing.Size(75, 23)
        Me.OkKey.TabIndex = 2
        Me.OkKey.Text = "OK"
        Me.OkKey.UseVisualStyleBackColor = True
        '
        'CancelKey
        '
        Me.CancelKey.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelKey.Location = New System.Drawing.Point(397, 308)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(75, 23)
        Me.CancelKey.TabIndex = 3
        Me.CancelKey.Text = "キャンセル"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'frmEditWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelKey
        Me.ClientSize = New System.Drawing.Size(480, 340)
        Me.Controls.Add(Me.EditArea)
        Me.Controls.Add(Me.AKey)
        Me.Controls.Add(Me.OkKey)
        Me.Controls.Add(Me.CancelKey)
        Me.MinimizeBox = False
        Me.Name = "frmEditWin"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "本文の編集"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents EditArea As System.Windows.Forms.TextBox
    Friend WithEvents AKey As System.Windows.Forms.Button
    Friend WithEvents OkKey As System.Windows.Forms.Button
    Friend WithEvents CancelKey As System.Windows.Forms.Button
End Class
