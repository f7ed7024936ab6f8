<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class EndInfoWin
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.RemList = New System.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NextRunDate = New System.Windows.Forms.DateTimePicker()
        Me.NextRunM = New System.Windows.Forms.NumericUpDown()
        Me.NextRunH = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.RKey = New System.Windows.Forms.Button()
        Me.CloseKey = New System.Windows.Forms.Button()
        Me.HLPCtl = New System.Windows.Forms.HelpProvider()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.CancelKey = New System.Windows.Forms.Button()
        CType(Me.NextRunM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NextRunH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(12, 9)
        Me.InfoLabel.Name = "InfoLabel"
        Me.InfoLabel.Size = New System.Drawing.Size(362, 43)
        Me.InfoLabel.TabIndex = 0
        Me.InfoLabel.Text = "Label1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 233)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Label1"
        '
        'RemList
        '
        Me.RemList.FullRowSelect = True
        Me.RemList.GridLines = True
        Me.RemList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.RemList.HideSelection = False
        Me.RemList.LabelWrap = False
        Me.RemList.Location = New System.Drawing.Point(12, 127)
        Me.RemList.MultiSelect = False
        Me.RemList.Name = "RemList"
        Me.RemList.ShowItemToolTips = True
        Me.RemList.Size = New System.Drawing.Size(360, 101)
        Me.RemList.TabIndex = 7
        Me.RemList.UseCompatibleStateImageBehavior = False
        Me.RemList.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "対象リマインダ(&L)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 71)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 12)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "次回起動予想日時(&T):"
        '
        'NextRunDate
        '
        Me.NextRunDate.Location = New System.Drawing.Point(112, 86)
        Me.NextRunDate.Name = "NextRunDate"
        Me.NextRunDate.Size = New System.Drawing.Size(105, 19)
        Me.NextRunDate.TabIndex = 2
        '
        'NextRunM
        '
        Me.NextRunM.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NextRunM.Location = New System.Drawing.Point(280, 86)
        Me.NextRunM.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.NextRunM.Name = "NextRunM"
        Me.NextRunM.Size = New System.Drawing.Size(39, 19)
        Me.NextRunM.TabIndex = 4
        Me.NextRunM.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NextRunH
        '
        Me.NextRunH.Location = New System.Drawing.Point(223, 86)
        Me.NextRunH.Maximum = New Decimal(New Integer() {23, 0, 0, 0})
        Me.NextRunH.Name = "NextRunH"
        Me.NextRunH.Size = New System.Drawing.Size(38, 19)
        Me.NextRunH.TabIndex = 3
        Me.NextRunH.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(267, 88)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(7, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = ":"
        '
        'RKey
        '
        Me.RKey.Location = New System.Drawing.Point(324, 86)
        Me.RKey.Name = "RKey"
        Me.RKey.Size = New System.Drawing.Size(58, 19)
        Me.RKey.TabIndex = 5
        Me.RKey.Text = "更新(&R)"
        Me.RKey.UseVisualStyleBackColor = True
        '
        'CloseKey
        '
        Me.CloseKey.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseKey.Location = New System.Drawing.Point(223, 234)
        Me.CloseKey.Name = "CloseKey"
        Me.CloseKey.Size = New System.Drawing.Size(75, 23)
        Me.CloseKey.TabIndex = 8
        Me.CloseKey.Text = "終了する"
        Me.CloseKey.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'CancelKey
        '
        Me.CancelKey.Location = New System.Drawing.Point(307, 234)
        Me.CancelKey.Name = "CancelKey"
        Me.CancelKey.Size = New System.Drawing.Size(75, 23)
        Me.CancelKey.TabIndex = 9
        Me.CancelKey.Text = "終了しない"
        Me.CancelKey.UseVisualStyleBackColor = True
        '
        'EndInfoWin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(394, 267)
        Me.Controls.Add(Me.CancelKey)
        Me.Controls.Add(Me.CloseKey)
        Me.Controls.Add(Me.RKey)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NextRunH)
        Me.Controls.Add(Me.NextRunM)
        Me.Controls.Add(Me.NextRunDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.RemList)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.InfoLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EndInfoWin"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "終了確認"
        CType(Me.NextRunM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NextRunH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents InfoLabel As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents RemList As ListView
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents NextRunDate As DateTimePicker
    Friend WithEvents NextRunM As NumericUpDown
    Friend WithEvents NextRunH As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents RKey As Button
    Friend WithEvents CloseKey As Button
    Friend WithEvents HLPCtl As HelpProvider
    Friend WithEvents Timer1 As Timer
    Friend WithEvents CancelKey As Button
End Class
