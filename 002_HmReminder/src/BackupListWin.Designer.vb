<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackupListWin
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackupListWin))
    Me.RemList = New System.Windows.Forms.ListView()
    Me.SuspendLayout()
    '
    'RemList
    '
    Me.RemList.FullRowSelect = True
    Me.RemList.GridLines = True
    Me.RemList.HideSelection = False
    Me.RemList.LabelWrap = False
    Me.RemList.Location = New System.Drawing.Point(1, 2)
    Me.RemList.Name = "RemList"
    Me.RemList.ShowItemToolTips = True
    Me.RemList.Size = New System.Drawing.Size(123, 106)
    Me.RemList.TabIndex = 2
    Me.RemList.UseCompatibleStateImageBehavior = False
    Me.RemList.View = System.Windows.Forms.View.Details
    '
    'BackupListWin
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(221, 131)
    Me.Controls.Add(Me.RemList)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MinimizeBox = False
    Me.Name = "BackupListWin"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents RemList As System.Windows.Forms.ListView
End Class
