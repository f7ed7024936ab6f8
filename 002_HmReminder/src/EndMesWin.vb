''' <summary>
''' Asks the user to confirm quitting and lists the reminders that will come due before the next
''' scheduled run. On load it lays out the controls, shows the shared message, fills the list and
''' starts a one-second countdown. The answer goes into the shared pbolEndInfoDialogResult: "はい",
''' Enter or the timeout set True, while "いいえ" or Escape set False. The caller reads that flag after
''' the form closes.
''' </summary>
Public Class EndMesWin

    Private STime As Integer

    '-----------------------------------------------------------
    ' sub      : EndMesWin_FormClosed
    ' overview : Close後ResourceでUIを解放
    '-----------------------------------------------------------
    Private Sub EndMesWin_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed

        Me.Dispose(True)

    End Sub

    '-----------------------------------------------------------
    ' sub      : EndMesWin_KeyDown
    ' overview : キーダウンイベント
    '-----------------------------------------------------------
    Private Sub EndMesWin_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Enter and Escape go through the button handlers, so keyboard and mouse set the result in
        ' the same way.
        Select Case e.KeyCode
            Case Keys.Enter
                OkKey_Click(sender, e)
            Case Keys.Escape
                CancelKey_Click(sender, e)
        End Select

    End Sub

    Private Sub frmEndMesWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '============================
        '= フォーム                 =
        '============================
        'タイトル
        Me.Text = "秀丸リマインダ終了確認"

        '============================
        '= コントロール移動         =
        '============================
        With pclsCONTROL
            ' Each Move places a control relative to ones already moved, so this order must be
            ' kept: the picture, then the label to its right, then the list below, then the
            ' buttons under the list.
            .Move(PictureBox1, .FORMMARGIN, .FORMMARGIN, -1, 1)
            .Move(Label1, PictureBox1.Left + PictureBox1.Width + .FORMMARGIN_H, PictureBox1.Top, Me.ClientRectangle.Width - (PictureBox1.Left + PictureBox1.Width + .FORMMARGIN_H + .FORMMARGIN), -1)
            ' The list takes the label's width and the height left over after three margins, one
            ' button row and the label.
            .Move(ListBox1, Label1.Left, Label1.Top + Label1.Height + .FORMMARGIN_H, Label1.Width, Me.ClientRectangle.Height - (.FORMMARGIN * 3 + .BUTTONHEIGHT + Label1.Height))

            CancelKey.Text = "いいえ"
            CancelKey.Height = .BUTTONHEIGHT
            CancelKey.Width = .BUTTONWIDTH
            .Move(CancelKey, Me.ClientRectangle.Width - (.FORMMARGIN + CancelKey.Width), ListBox1.Top + ListBox1.Height + .FORMMARGIN_H, -1, -1)

            OkKey.Text = "はい"
            OkKey.Height = .BUTTONHEIGHT
            OkKey.Width = .BUTTONWIDTH
            ' OK sits to the left of Cancel, which is anchored to the right edge.
            .Move(OkKey, CancelKey.Left - (OkKey.Width + .FORMMARGIN_H), CancelKey.Top, -1, -1)
        End With

        Label1.Text = pstrEndInfoDialogMessage
        HitRemList()

        Timer1.Interval = 1000
        Timer1.Enabled = True

        Me.Activate()

    End Sub

    Private Sub OkKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkKey.Click

        pbolEndInfoDialogResult = True  'あいまいに答えた場合はYes（はい）とする
        Me.Close()
    End Sub

    Private Sub CancelKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey.Click

        pbolEndInfoDialogResult = False 'No（いいえ）

        Me.Close()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim lngTMAX As Integer = 15
        ' STime counts ticks from zero, so after the first tick the title shows 14 seconds left.
        STime += 1

        If STime >= lngTMAX Then
            ' A timeout counts as "はい", like an ambiguous answer.
            pbolEndInfoDialogResult = True
            Me.Close()
        End If

        Me.Text = "秀丸リマインダ終了確認" & "(自動的に閉じるまで後" & CStr(lngTMAX - STime) & "秒)"

    End Sub

    ''' <summary>
    ''' Fills ListBox1 as a side effect and always returns an empty string.
    ''' </summary>
    Private Function HitRemList() As String

        Dim strRes As String = ""

        Dim TargetTime As DateTime = Nothing
        Dim NextRunTime As DateTime = Nothing

        ListBox1.Items.Clear()
        NextRunTime = GetNextRunDate()

        With psttRemInfo
            For i As Integer = 0 To .Length - 1
                With psttRemInfo(i)
                    ' The scan stops at the first entry with no date, so later entries are never
                    ' listed.
                    If .NextRunDate = "" Then
                        Exit For
                    End If

                    TargetTime = Nothing
                    TargetTime = CDate(.NextRunDate)
                    If TargetTime = Nothing Then
                        Exit For
                    End If

                    ' Only reminders due before the next run are listed, since a negative minute
                    ' difference means TargetTime comes earlier than NextRunTime.
                    If DateDiff(DateInterval.Minute, NextRunTime, TargetTime) < 0 Then

                        strRes = ""

                        strRes = pclsMF.Format2(pclsMF.ParseDateTimeExact(.NextRunDate), "yyyy/MM/dd HH:mm:ss") & " "

                        ' An entry with no subject shows the subject header from GetUniHeader
                        ' instead.
                        If .Subject = "" Then
                            '秀丸操作
                            strRes = strRes & GetUniHeader(.RemID, HEADERID.Subject)
                        Else
                            '非表示
                            strRes = strRes & .Subject
                        End If


                        ListBox1.Items.Add(strRes)

                    End If
                End With
            Next
        End With

        Return ""

    End Function

    ''' <summary>
    ''' Builds today's date at the configured start hour and minute and moves it to tomorrow if that
    ''' time has passed. For example, at 14:30 a start of 09:00 gives a -330 minute difference, so
    ''' the result is 09:00 tomorrow. A start of 18:00 stays today.
    ''' </summary>
    Function GetNextRunDate() As DateTime

        Dim dtmRes As DateTime = pclsMF.ParseDateTimeExact(Now.Year & "/" & Now.Month & "/" & Now.Day & " " & _
                                         CType(psttEnvInfo.RunDateStartH & ":" & psttEnvInfo.RunDateStartN & ":00", DateTime))
        If DateDiff(DateInterval.Minute, Now(), dtmRes) < 0 Then
            dtmRes = DateAdd(DateInterval.Day, 1, dtmRes)
        End If
        Return dtmRes

    End Function

End Class
