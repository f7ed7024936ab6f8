''' <summary>
''' A dialog that lets the user choose what to do when a file to be copied already exists. On load
''' it captions, sizes and stacks its controls, then fits the form's height to them. Each of the
''' three buttons stores a code in the shared pintOverWriteResult and closes the form: 1 for
''' overwrite, 2 for don't copy, 3 for backup. Code that shows the form reads that value after it
''' closes.
''' </summary>
Public Class OverWriteWin

    Private Sub OverWriteWin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RemoveControl()
    End Sub

    ''' <summary>
    ''' DLabel is used as a measuring label. Each button's caption is put into DLabel, and DLabel's
    ''' width decides whether the button must grow beyond BUTTONWIDTH. Buttons are sized first
    ''' because the later right-to-left placement depends on their widths.
    ''' </summary>
    Public Sub RemoveControl()
        BackupKey.Text = "バックアップ(&B)"
        BackupKey.Width = pclsCONTROL.BUTTONWIDTH
        BackupKey.Height = pclsCONTROL.BUTTONHEIGHT

        DLabel.Text = BackupKey.Text
        ' For example, with BUTTONWIDTH 80, FORMMARGIN 10 and a caption width of 70, 70+20=90 is
        ' at least 80, so the button becomes 90 wide. A caption width of 50 gives 70, so the
        ' button stays 80.
        If DLabel.Width + pclsCONTROL.FORMMARGIN * 2 >= pclsCONTROL.BUTTONWIDTH Then
            BackupKey.Width = DLabel.Width + pclsCONTROL.FORMMARGIN * 2
        End If

        NoCopyKey.Text = "コピーしない(&N)"
        NoCopyKey.Width = pclsCONTROL.BUTTONWIDTH
        NoCopyKey.Height = pclsCONTROL.BUTTONHEIGHT
        DLabel.Text = NoCopyKey.Text
        If DLabel.Width + pclsCONTROL.FORMMARGIN * 2 >= pclsCONTROL.BUTTONWIDTH Then
            NoCopyKey.Width = DLabel.Width + pclsCONTROL.FORMMARGIN * 2
        End If

        OverWriteKey.Text = "上書きする(&O)"
        OverWriteKey.Width = pclsCONTROL.BUTTONWIDTH
        OverWriteKey.Height = pclsCONTROL.BUTTONHEIGHT
        DLabel.Text = OverWriteKey.Text
        If DLabel.Width + pclsCONTROL.FORMMARGIN * 2 >= pclsCONTROL.BUTTONWIDTH Then
            OverWriteKey.Width = DLabel.Width + pclsCONTROL.FORMMARGIN * 2
        End If

        ' The controls are stacked top to bottom, each placed below the previous one with a
        ' half-margin gap. The Label controls given height 2 act as separator lines. InfoLabel is
        ' eight DLabel heights tall, and InfoPanel is then resized to wrap it.
        pclsCONTROL.Move(InfoPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - (pclsCONTROL.FORMMARGIN * 2), -1)
        pclsCONTROL.Move(InfoLabel, pclsCONTROL.FORMMARGIN / 2, pclsCONTROL.FORMMARGIN / 2, InfoPanel.ClientRectangle.Width - pclsCONTROL.FORMMARGIN, DLabel.Height * 8)
        InfoPanel.Height = InfoLabel.Top + InfoLabel.Height + (pclsCONTROL.FORMMARGIN / 2)
        pclsCONTROL.Move(Label3, InfoPanel.Left, InfoPanel.Top + InfoPanel.Height + (pclsCONTROL.FORMMARGIN / 2), InfoPanel.Width, 2)
        SFileTitle.Text = "新しくコピーするファイル"
        pclsCONTROL.Move(SFileTitle, InfoPanel.Left, Label3.Top + Label3.Height + (pclsCONTROL.FORMMARGIN / 2), InfoPanel.Width, -1)
        pclsCONTROL.Move(SFilename, SFileTitle.Left, SFileTitle.Top + SFileTitle.Height + (pclsCONTROL.FORMMARGIN / 2), -1, -1)
        pclsCONTROL.Move(SFileInfo, SFilename.Left, SFilename.Top + SFilename.Height + (pclsCONTROL.FORMMARGIN / 2), -1, -1)

        pclsCONTROL.Move(Label1, SFileInfo.Left, SFileInfo.Top + SFileInfo.Height + (pclsCONTROL.FORMMARGIN / 2), InfoPanel.Width, 2)
        DFileTitle.Text = "既に存在するファイル"
        pclsCONTROL.Move(DFileTitle, Label1.Left, Label1.Top + Label1.Height + (pclsCONTROL.FORMMARGIN / 2), InfoPanel.Width, -1)
        pclsCONTROL.Move(DFilename, DFileTitle.Left, DFileTitle.Top + DFileTitle.Height + (pclsCONTROL.FORMMARGIN / 2), -1, -1)
        pclsCONTROL.Move(DFileInfo, DFilename.Left, DFilename.Top + DFilename.Height + (pclsCONTROL.FORMMARGIN / 2), -1, -1)

        pclsCONTROL.Move(Label2, DFileInfo.Left, DFileInfo.Top + DFileInfo.Height + (pclsCONTROL.FORMMARGIN / 2), InfoPanel.Width, 2)

        ' The buttons are right-aligned and placed right to left: backup first, then each
        ' following button to the left of the one before.
        pclsCONTROL.Move(BackupKey, Me.ClientRectangle.Width - (pclsCONTROL.FORMMARGIN + BackupKey.Width), Label2.Top + Label2.Height + (pclsCONTROL.FORMMARGIN / 2), -1, -1)
        pclsCONTROL.Move(NoCopyKey, BackupKey.Left - (NoCopyKey.Width + (pclsCONTROL.FORMMARGIN / 2)), BackupKey.Top, -1, -1)
        pclsCONTROL.Move(OverWriteKey, NoCopyKey.Left - (OverWriteKey.Width + (pclsCONTROL.FORMMARGIN / 2)), NoCopyKey.Top, -1, -1)
        ' The title bar height is added because Height covers the whole window, not only the
        ' client area.
        Me.Height = BackupKey.Top + BackupKey.Height + pclsCONTROL.FORMMARGIN + (pclsCONTROL.FORMMARGIN / 2) + pclsCONTROL.GetFormTitleHeight()

    End Sub

    Private Sub OverWriteKey_Click(sender As Object, e As EventArgs) Handles OverWriteKey.Click
        pintOverWriteResult = 1
        Me.Close()

    End Sub

    Private Sub NoCopyKey_Click(sender As Object, e As EventArgs) Handles NoCopyKey.Click
        pintOverWriteResult = 2
        Me.Close()

    End Sub

    Private Sub BackupKey_Click(sender As Object, e As EventArgs) Handles BackupKey.Click
        pintOverWriteResult = 3
        Me.Close()

    End Sub


End Class
