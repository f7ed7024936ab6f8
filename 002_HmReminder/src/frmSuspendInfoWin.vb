''' <summary>
''' Asks the user to confirm moving to standby or hibernation, chosen by psttEnvInfo.PowerModeOpt,
''' and counts down in the title bar once a second. After twenty ticks the timer takes the OK path
''' itself, so no answer counts as consent. Either button stops the timer and hides the form,
''' leaving mbolResult for the caller.
''' </summary>
Public Class frmSuspendInfoWin
    Private mstrOrgTitle As String = ""
    Private mintSTime As Integer = 0
    Public mbolResult As Boolean = False

    Private Sub frmSuspendInfoWin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strMsg As String = ""
        Dim strPower As String = ""

        mintSTime = 0
        mbolResult = False

        ' Any value other than 2 or 3 leaves strPower empty, so the message names no mode.
        Select Case psttEnvInfo.PowerModeOpt
            Case 2
                strPower = "スタンバイ状態"
            Case 3
                strPower = "休止状態"
        End Select

        ' フォームタイトル
        Text = "電源モード移行確認"
        ' メッセージ文作成
        strMsg = "　" & strPower & "に移行してもよろしいですか？"
        Label1.Text = strMsg

        With pclsCONTROL
            .Move(Label1, .FORMMARGIN, .FORMMARGIN, ClientRectangle.Width - .FORMMARGIN_W, -1)
            OkKey.Width = .BUTTONWIDTH
            OkKey.Height = .BUTTONHEIGHT
            CancelKey.Width = .BUTTONWIDTH
            CancelKey.Height = .BUTTONHEIGHT

            ' 文字設定
            OkKey.Text = "ＯＫ"
            CancelKey.Text = "キャンセル"
            ' ＯＫボタン等移動
            .Move(CancelKey, ClientRectangle.Width - (.FORMMARGIN + CancelKey.Width), Label1.Top + Label1.Height + (.FORMMARGIN_H * 3), -1, -1)
            .Move(OkKey, CancelKey.Left - (OkKey.Width + .FORMMARGIN_H), CancelKey.Top, -1, -1)
            ' フォームの高さ設定
            Height = OkKey.Top + OkKey.Height + .FORMMARGIN_H * 3 + .GetFormTitleHeight()
        End With

        ' Saved after Text is set, so each tick rebuilds the title from the plain text instead of
        ' stacking countdowns.
        mstrOrgTitle = Text

        CloseTimer.Interval = 1000
        CloseTimer.Enabled = True
    End Sub

    Private Sub CloseTimer_Tick(sender As Object, e As EventArgs) Handles CloseTimer.Tick
        Dim intCn As Integer = 20

        mintSTime += 1
        ' One tick per second, so the 20th tick confirms, and the title is still rewritten once
        ' more, showing 0 seconds.
        If mintSTime >= intCn Then
            OkKey_Click(sender, e)
        End If

        Text = mstrOrgTitle & "(自動処理まで後" & intCn - mintSTime & "秒)"
        Activate()
    End Sub

    Private Sub OkKey_Click(sender As Object, e As EventArgs) Handles OkKey.Click
        mbolResult = True
        CloseTimer.Enabled = False
        ' Hiding keeps the form alive, so the caller can still read mbolResult.
        Hide()
    End Sub

    Private Sub CancelKey_Click(sender As Object, e As EventArgs) Handles CancelKey.Click
        mbolResult = False
        CloseTimer.Enabled = False
        Hide()
    End Sub
End Class
