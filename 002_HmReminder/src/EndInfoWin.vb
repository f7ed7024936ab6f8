''' <summary>
''' Confirms shutdown and lists the reminders whose next run time falls before the next planned
''' launch, closing itself after a 20-second countdown unless the user interacts. Load lays out the
''' controls, fills the launch date and time from GetNextRunDate, restores the column widths and
''' calls RKey_Click to fill the list, then starts Timer1. Timer1_Tick advances the shared STime
''' counter and closes the form at 20, while every click or focus on the inputs or the list stops
''' the countdown for good. CancelKey sets pbolEndInfoDialogResult to False, and FormClosing saves
''' the column widths on every close path.
''' </summary>
Public Class EndInfoWin
    Public RemCount As Integer
    Public RemBuffer As String
    ''' <summary>
    ''' Seconds elapsed in the countdown; Load resets it to 0 and Timer1_Tick closes the form once
    ''' it reaches 20.
    ''' </summary>
    Dim STime As Integer

    Private Sub CancelKey_Click(sender As Object, e As EventArgs) Handles CancelKey.Click
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
        ' The countdown stops, the message is shown and the form closes; MainWin then does not exit.
        MsgBox("秀丸リマインダの終了処理をキャンセルしました", MsgBoxStyle.Information, My.Application.Info.Title)
        pbolEndInfoDialogResult = False
        Me.Close()
    End Sub

    Private Sub CloseKey_Click(sender As Object, e As EventArgs) Handles CloseKey.Click
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
        ' Unlike CancelKey_Click, this path and the timeout close leave pbolEndInfoDialogResult at
        ' whatever value it already had.
        Me.Close()
    End Sub

    Private Sub EndInfoWin_Click(sender As Object, e As EventArgs) Handles MyBase.Click

    End Sub

    ''' <summary>
    ''' Runs for the cancel, close, timeout and title-bar close alike, so the widths Load reads back
    ''' (default 100) always reflect the last session.
    ''' </summary>
    Private Sub EndInfoWin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' 幅を記録
        pclsREG.SetINIValue("RemList2", "Col1", RemList.Columns(0).Width, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList2", "Col2", RemList.Columns(1).Width, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList2", "Col3", RemList.Columns(2).Width, pstrRemFilename, False)
    End Sub

    Private Sub EndInfoWin_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode

            ' Escape takes the cancel path, so it also sets pbolEndInfoDialogResult to False.
            Case Keys.Escape
                ' Passing Nothing is fine because CancelKey_Click never reads e.
                CancelKey_Click(sender, Nothing)     ' ESCキーでキャンセル終了

        End Select
    End Sub

    Private Sub EndInfoWin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim wstrBuf As String = ""
        Dim wdatSetRun As Date = Nothing

        ' A failing step is logged with its error number and description under the tag "EIW:FL=",
        ' and Resume Next carries on with the following statement, so the layout still completes
        ' as far as it can.
        On Error GoTo ENDERRORPROC
        Label1.Visible = False
        Me.Text = "秀丸リマインダ終了確認"

        ' form幅 = 430
        Me.Width = 430

        With pclsCONTROL
            ' ボタン位置決め
            .Move(CancelKey, -CancelKey.Width * 2, 0, -1, -1)
            ' 次回起動以降の実行予定日時が設定されているリマインダが存在します。
            .Move(InfoLabel, .FORMMARGIN, .FORMMARGIN, Me.ClientRectangle.Width - .FORMMARGIN_W, -1)

            wstrBuf = "　秀丸リマインダが終了されます。" & vbCrLf
            wstrBuf = wstrBuf & "　次回の秀丸リマインダ起動予定日時までに実行予定時間を迎える"
            wstrBuf = wstrBuf & "リマインダがありますので確認してください。"
            ' InfoLabel's height is derived from the hidden Label1, which is given the same width
            ' and text, and then doubled.
            Label1.Width = InfoLabel.Width
            Label1.Text = wstrBuf
            InfoLabel.Text = wstrBuf
            InfoLabel.Height = Label1.Height * 2
            Label3.Text = "次回起動予定日時(&T):"
            ' Blocks past days only; a past time on today's date is rejected by RKey_Click.
            NextRunDate.MinDate = Today
            .Move(NextRunDate, Label3.Width + .FORMMARGIN + .FORMMARGIN_H, InfoLabel.Top + InfoLabel.Height + .FORMMARGIN_H, -1, -1)
            ' Centres Label3 on the date picker, e.g. heights 23 and 15 give a top 4 pixels below
            ' the picker's.
            .Move(Label3, .FORMMARGIN, (NextRunDate.Height - Label3.Height) / 2 + NextRunDate.Top, -1, -1)
            .Move(NextRunH, NextRunDate.Left + NextRunDate.Width + .FORMMARGIN_H, NextRunDate.Top, -1, -1)
            .Move(Label4, NextRunH.Left + NextRunH.Width + .FORMMARGIN_H, Label3.Top, -1, -1)
            .Move(NextRunM, Label4.Left + Label4.Width + .FORMMARGIN_H, NextRunH.Top, -1, -1)
            .Move(RKey, NextRunM.Left + NextRunM.Width + .FORMMARGIN_H, NextRunM.Top, -1, -1)        '更新ボタン
            ' Only Load sets these values from GetNextRunDate; after that the user's edits are
            ' what RKey_Click reads.
            wdatSetRun = GetNextRunDate()
            NextRunDate.Value = wdatSetRun
            NextRunH.Value = wdatSetRun.Hour
            NextRunM.Value = wdatSetRun.Minute
            .Move(Label2, Label3.Left, NextRunDate.Top + NextRunDate.Height + .FORMMARGIN_H, -1, -1)
            .Move(RemList, Label2.Left, Label2.Top + Label2.Height + .FORMMARGIN_H, InfoLabel.Width, -1)        '一覧
            RemList.Columns.Clear()
            ' wstrBuf is filled with the stored width, or 100 when none is stored, and converted
            ' with CInt.
            pclsREG.GetINIValue("RemList2", "Col1", 100, wstrBuf, pstrRemFilename)
            RemList.Columns.Add("件名", CInt(wstrBuf), HorizontalAlignment.Left)
            pclsREG.GetINIValue("RemList2", "Col2", 100, wstrBuf, pstrRemFilename)
            RemList.Columns.Add("実行タイプ", CInt(wstrBuf), HorizontalAlignment.Left)
            pclsREG.GetINIValue("RemList2", "Col3", 100, wstrBuf, pstrRemFilename)
            RemList.Columns.Add("実行予定日時", CInt(wstrBuf), HorizontalAlignment.Left)
            ' 終了しないボタン
            CancelKey.Width = .BUTTONWIDTH
            CancelKey.Height = .BUTTONHEIGHT
            .Move(CancelKey, Me.ClientRectangle.Width - (CancelKey.Width + .FORMMARGIN), RemList.Top + RemList.Height + .FORMMARGIN_H, -1, -1)
            ' 終了ボタン
            CloseKey.Width = .BUTTONWIDTH
            CloseKey.Height = .BUTTONHEIGHT
            .Move(CloseKey, CancelKey.Left - (CloseKey.Width + .FORMMARGIN_H), CancelKey.Top, -1, -1)

            ' The height covers the button bottom, three vertical margins and the title-bar
            ' height.
            Me.Height = CloseKey.Top + CloseKey.Height + (.FORMMARGIN_H * 3) + .GetFormTitleHeight()
            ' RKey_Click disables Timer1, but the timer is enabled further down, so the countdown
            ' still starts.
            RKey_Click(Me, e)
        End With

        Dim ToolTipControl As ToolTip = New ToolTip()
        ' helpの位置決め
        With ToolTipControl
            .SetToolTip(Label3, "秀丸リマインダの次回起動日時")
            .SetToolTip(NextRunDate, "秀丸リマインダの次回起動日時")
            .SetToolTip(NextRunH, "秀丸リマインダの次回起動日時")
            .SetToolTip(Label4, "秀丸リマインダの次回起動日時")
            .SetToolTip(NextRunM, "秀丸リマインダの次回起動日時")
            .SetToolTip(RKey, "対象リマインダ更新ボタン")
            .SetToolTip(RemList, "対象となるリマインダ一覧")
            .SetToolTip(CloseKey, "秀丸リマインダを終了します")
        End With
        With HLPCtl
            wstrBuf = ""
            wstrBuf = "秀丸リマインダの次回起動予定日時が表示されています。" & vbCrLf
            wstrBuf = wstrBuf & "変更することも可能です。"
            .SetHelpString(Label3, wstrBuf)
            .SetHelpString(NextRunDate, wstrBuf)
            .SetHelpString(NextRunH, wstrBuf)
            .SetHelpString(Label4, wstrBuf)
            .SetHelpString(NextRunM, wstrBuf)
            wstrBuf = "クリックすると設定されている次回起動予定日時を元に対象リマインダが更新されます。" & vbCrLf
            .SetHelpString(RKey, wstrBuf)        '一覧を更新
            wstrBuf = "次回起動予定日時までに実行日時を迎えてしまうリマインダ情報が表示されています。" & vbCrLf
            .SetHelpString(RemList, wstrBuf)        ' 一覧のヘルプ
        End With

        ' Each tick is one second of the 20-second countdown.
        Timer1.Interval = 1000
        Timer1.Enabled = True
        STime = 0

        Exit Sub

ENDERRORPROC:
        pclsMF.InfoErrorLog("EIW:FL=" & Err.Number & ":" & Err.Description)
        Resume Next
    End Sub

    Private Sub RKey_Click(sender As Object, e As EventArgs) Handles RKey.Click
        Dim wlstItem As ListViewItem = Nothing
        Dim widxRem As Integer = 0

        Dim wdatSetRun As Date = Nothing
        Dim wdatRunDate As Date = Nothing

        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"

        With NextRunDate
            ' Hour and minute are not zero-padded, so 9 and 5 produce " 9:5:00".
            wdatSetRun = pclsMF.ParseDateTimeExact(.Value.Year & "/" & .Value.Month & "/" & .Value.Day & " " & NextRunH.Value & ":" & NextRunM.Value & ":00")
            ' DateDiff counts minute boundaries, so a time earlier in the current minute gives 0
            ' and is accepted; only earlier minutes are refused.
            If DateDiff(DateInterval.Minute, Now, wdatSetRun) < 0 Then
                MsgBox("起動予定時間に過去の日時は設定できません。", MsgBoxStyle.Critical, My.Application.Info.Title)
                Exit Sub
            End If
            ' Writes the combined date and time back so that NextRunDate.Value carries the chosen
            ' hour and minute for the filter below.
            .Value = pclsMF.ParseDateTimeExact(.Value.Year & "/" & .Value.Month & "/" & .Value.Day & " " & NextRunH.Value & ":" & NextRunM.Value & ":00")
        End With
        RemList.Items.Clear()
        wdatSetRun = NextRunDate.Value
        For widxRem = 0 To psttRemInfo.Length - 1
            With psttRemInfo(widxRem)
                ' 次回起動日時が空文字の場合はデータ終端とみなし終了
                If .NextRunDate = "" Then
                    Exit For
                End If
                ' 次回起動日時からデータ取得
                wdatRunDate = Nothing
                wdatRunDate = .NextRunDate
                ' 次回起動日時に問題がある場合は終了
                If wdatRunDate = Nothing Then
                    Exit For
                End If
                ' 終了時点で実行日時になっている奴を抽出
                If DateDiff(DateInterval.Minute, wdatSetRun, wdatRunDate) < 0 Then
                    ' Only reminders for which CheckRemState returns True are listed.
                    If CheckRemState(.RemID) Then
                        If .Subject = "" Then
                            ' RemID becomes the item key; an empty subject falls back to
                            ' GetUniHeader's subject header.
                            wlstItem = RemList.Items.Add(.RemID, GetUniHeader(.RemID, HEADERID.Subject), "")
                        Else
                            wlstItem = RemList.Items.Add(.RemID, .Subject, "")
                        End If
                        ' Any type code other than 1 to 5 adds no type subitem, so the run time
                        ' then appears in the second column.
                        Select Case .DateType
                            Case "1"
                                wlstItem.SubItems.Add("指定日に一度")
                            Case "2"
                                wlstItem.SubItems.Add("週単位繰り返し")
                            Case "3"
                                wlstItem.SubItems.Add("月単位繰り返し")
                            Case "4"
                                wlstItem.SubItems.Add("年単位繰り返し")
                            Case "5"
                                wlstItem.SubItems.Add("毎日")
                            Case Else
                        End Select
                        ' The stored string is parsed and reformatted to a fixed yyyy/MM/dd
                        ' HH:mm:ss form.
                        wlstItem.SubItems.Add(pclsMF.Format2(pclsMF.ParseDateTimeExact(.NextRunDate), "yyyy/MM/dd HH:mm:ss"))
                    End If
                End If

            End With
        Next
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim wintTimeOut As Integer = 20

        STime = STime + 1
        ' The 20th tick closes the form; before that, the title shows the remaining seconds, e.g.
        ' 15 after the fifth tick.
        If STime >= wintTimeOut Then
            Me.Close()
        End If
        Me.Text = "秀丸リマインダ終了確認" & "(自動的に閉じるまで後" & wintTimeOut - STime & "秒)"
    End Sub

    Private Sub NextRunDate_GotFocus(sender As Object, e As EventArgs) Handles NextRunDate.GotFocus
        ' Only Load enables Timer1, so once any of these handlers stops it the form waits for the
        ' user.
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
    End Sub

    Private Sub NextRunDate_ValueChanged(sender As Object, e As EventArgs) Handles NextRunDate.ValueChanged
        ' Load's own assignment to Value happens before the timer starts, so only later changes
        ' stop the countdown.
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
    End Sub

    Private Sub NextRunH_Click(sender As Object, e As EventArgs) Handles NextRunH.Click
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
    End Sub

    Private Sub NextRunH_GotFocus(sender As Object, e As EventArgs) Handles NextRunH.GotFocus
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
    End Sub

    Private Sub NextRunM_Click(sender As Object, e As EventArgs) Handles NextRunM.Click
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
    End Sub

    Private Sub NextRunM_GotFocus(sender As Object, e As EventArgs) Handles NextRunM.GotFocus
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
    End Sub

    Private Sub RemList_Click(sender As Object, e As EventArgs) Handles RemList.Click
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
    End Sub

    Private Sub RemList_GotFocus(sender As Object, e As EventArgs) Handles RemList.GotFocus
        Timer1.Enabled = False
        Me.Text = "秀丸リマインダ終了確認"
    End Sub
End Class
