''' <summary>
''' The resident window: it stays hidden, calls Main on load, and keeps the tray icon whose menu
''' opens every other window. It holds RemTimer and the watcher of the data file.
''' </summary>
Public Class MainWin

    Private Sub MainWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bolCreated As Boolean = False

        '二重起動の防止
        pobjMutex = New Threading.Mutex(True, "Evdeza_HmReminder", bolCreated)
        If bolCreated = False Then
            MsgBox("　秀丸リマインダは既に起動しています。", vbInformation + vbOKOnly, My.Application.Info.Title)
            End
        End If

        Main()

        Call UpdateFSWatcherDataFolder()
        RemTimer.Interval = psttEnvInfo.IntervalTimer
        RemTimer.Enabled = True
        TrayIcon.Visible = True
    End Sub

    Private Sub MainWin_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'タスクトレイに常駐する
        Me.Hide()
    End Sub

    Private Sub MainWin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        TrayIcon.Visible = False
        pobjMutex.ReleaseMutex()
    End Sub

    ''' <summary>
    ''' Points the watcher at the data file of the current data folder and notes its time stamp.
    ''' </summary>
    Public Sub UpdateFSWatcherDataFolder()
        FSWatcher.EnableRaisingEvents = False
        FSWatcher.Path = pstrDataFolder
        FSWatcher.EnableRaisingEvents = True
        pdateRemFileDate = CDate(pclsFS.GetFileInfo(pstrRemFilename, clsFileSystem.GFIII.LastWriteTime))
        pbolDataFileChangesFlg = False
    End Sub

    Private Sub FSWatcher_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FSWatcher.Changed
        'データファイルが更新されたことを記録する
        If pdateRemFileDate <> CDate(pclsFS.GetFileInfo(pstrRemFilename, clsFileSystem.GFIII.LastWriteTime)) Then
            pbolDataFileChangesFlg = True
        End If
    End Sub

    ''' <summary>
    ''' Runs the reminders that are due: outside the run window nothing runs; each active
    ''' reminder whose next run date has come goes to the mail client, or is skipped when it is
    ''' overdue past the skip minutes; a failed run is retried after RetryTimeOpt seconds until
    ''' CheckRetry gives up. Reminders with pre-run days also run once a day before their date.
    ''' </summary>
    Private Sub RemTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemTimer.Tick
        Dim strList(ALLREMCOUNT) As String
        Dim dateNext As Date
        Dim intRunType As Integer
        Dim bolPreRun As Boolean
        Dim strError As String
        Dim i As Integer

        RemTimer.Enabled = False
        RemTimer.Interval = psttEnvInfo.IntervalTimer
        If psttEnvInfo.RunDateOpt = 1 And Not CheckRunDate(Now) Then
            RemTimer.Enabled = True
            Exit Sub
        End If
        'リマインダ作成中は本文ファイルを消さないようにダイアログ扱いで読む
        ReDim psttRemInfo(ALLREMCOUNT)
        GetRemList(strList)
        SetRemData(strList, psttRemInfo, Application.OpenForms.OfType(Of frmRemWin)().Any())
        For i = 0 To ALLREMCOUNT - 1
            With psttRemInfo(i)
                If .RemID = "" Then Exit For
                If Not .RemState Then Continue For
                If GetRetryCount(.RemID) > 0 And DateDiff(DateInterval.Second, GetRetryDate(.RemID), Now) < psttEnvInfo.RetryTimeOpt Then Continue For
                dateNext = pclsMF.ParseDateTimeExact(.NextRunDate)
                intRunType = CInt(.RunType)
                bolPreRun = False
                If dateNext > Now Then
                    'プレ実行：実行予定日のPreDayOpt日前から一日一度、予定の時刻に実行する
                    If DateDiff(DateInterval.Day, Today, dateNext) > CInt(.PreDayOpt) Or .PreRunDay = Today Or _
                       DateAdd(DateInterval.Day, -DateDiff(DateInterval.Day, Today, dateNext), dateNext) > Now Then Continue For
                    bolPreRun = True
                ElseIf CheckSkip(dateNext) Then
                    If psttEnvInfo.SkipUnsentMail = False Then
                        InfoLog("実行時刻を過ぎたためスキップしました。(" & .NextRunDate & " " & .Subject & ")", pstrLogFilename)
                        EndRun(psttRemInfo(i), False)
                        Continue For
                    End If
                    intRunType = 2
                End If
                If CheckTKRun() Then
                    '秀丸メールが送信中なのでリトライ時間後にやり直す
                    RemTimer.Interval = psttEnvInfo.RetryTimeOpt * 1000
                    Exit For
                End If

                pclsTK.LastError = ""
                pclsMF.ShellEx(psttTKInfo.AppDir & "\" & pclsTK.ExecFilename, _
                               Choose(intRunType, "send", "save", "edit") & " " & .Account & _
                               " """ & If(.ToAddress = "", GetUniHeader(.RemID, HEADERID.Address), .ToAddress) & _
                               """ """ & If(.Subject = "", GetUniHeader(.RemID, HEADERID.Subject), .Subject) & _
                               """ """ & .BodyFile & """ """ & .AttachFile & """ " & .KeitaiOpt, _
                               MyFunction.SHEX.shexWSNormal, True, 0)
                pclsTK.CheckErrorDlg()
                strError = pclsTK.LastError
                If strError = "" Then
                    ClearRetry(.RemID)
                    InfoLog("リマインダを実行しました。(" & Choose(intRunType, "送信", "未送信フォルダに保存", "編集用に開く") & " " & .Subject & ")", pstrLogFilename)
                    EndRun(psttRemInfo(i), bolPreRun)
                Else
                    InfoLog("リマインダの実行でエラーが発生しました。(" & .Subject & " : " & strError & ")", pstrLogFilename)
                    SetRetry(.RemID)
                    If CheckRetry(.RemID) = False Then
                        MsgBox("　リマインダ「" & .Subject & "」の実行で秀丸メールのエラーが続いたため、実行をあきらめました。" & vbNewLine & vbNewLine & _
                               "　エラー内容：" & strError, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        ClearRetry(.RemID)
                        EndRun(psttRemInfo(i), bolPreRun)
                    End If
                End If
            End With
        Next
        If Application.OpenForms.OfType(Of frmRemListWin)().Any() Then
            frmRemListWin.ReadRemList()
        End If
        RemTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' After a run: a pre-run notes today in [RemRunDate]; a real run clears it and writes the next
    ''' run date into field 7 of the [List] line, and a once-only reminder ends: it is deleted as
    ''' the list's delete does, since it has no next date.
    ''' </summary>
    Private Sub EndRun(ByRef Info As RemInfo, ByVal PreRun As Boolean)
        Dim strLine As String = ""
        Dim strBuf() As String
        Dim dateBase As Date
        Dim intPos As Integer

        With Info
            If PreRun Then
                SetRemRunDate(.RemID, True)
                Exit Sub
            End If
            If .PreRunDay <> Nothing Then SetRemRunDate(.RemID, False)
            dateBase = pclsMF.ParseDateTimeExact(.NextRunDate)
            Select Case .DateType
                Case "2"
                    dateBase = MakeNextRunDate(2, CInt(Mid(.RunDate, 1, 1)), CInt(Mid(.RunDate, 3, 1)), dateBase, CInt(.DateType2))
                Case "3"
                    intPos = InStr(1, .RunDate, "/")
                    strLine = Mid(.RunDate, intPos + 1, 1)
                    intPos = InStr(intPos + 1, .RunDate, "/")
                    dateBase = MakeNextRunDate(3, CInt(strLine), If(intPos = 0, 1, CInt(Val(Mid(.RunDate, intPos + 1, 2)))), dateBase, CInt(.DateType2))
                Case "4", "5"
                    dateBase = MakeNextRunDate(CInt(.DateType), 0, 0, dateBase, CInt(.DateType2))
                Case Else
                    frmRemListWin.DeleteRem(.RemID)
                    Exit Sub
            End Select
            .NextRunDate = pclsMF.Format2(dateBase, "yyyy/MM/dd HH:mm:ss")
            pclsREG.GetINIValue("List", .RemID, "", strLine, pstrRemFilename)
            strBuf = Split(strLine, ",")
            strBuf(6) = .NextRunDate
            pclsREG.SetINIValue("List", .RemID, Join(strBuf, ","), pstrRemFilename, True)
        End With
    End Sub

    Private Sub MenuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuNew.Click
        If frmRemWin.Visible Then frmRemWin.BringToFront() : Exit Sub
        pintRemWinShowMode = 0
        pstrRemID = ""
        psttTempRemInfo = Nothing
        frmRemWin.ShowDialog()
        If Application.OpenForms.OfType(Of frmRemListWin)().Any() Then
            frmRemListWin.ReadRemList()
        End If
    End Sub

    Private Sub MenuList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuList.Click, TrayIcon.DoubleClick
        frmRemListWin.Show()
        frmRemListWin.Activate()
    End Sub

    Private Sub MenuSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuSetup.Click
        If frmSetupWin.Visible Then frmSetupWin.BringToFront() : Exit Sub
        frmSetupWin.ShowDialog()
        SaveEnvInfo()
    End Sub

    Private Sub MenuBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBackup.Click
        If EditBackupWin.Visible Then EditBackupWin.BringToFront() : Exit Sub
        EditBackupWin.ShowDialog()
    End Sub

    Private Sub MenuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAbout.Click
        If AboutWin.Visible Then AboutWin.BringToFront() : Exit Sub
        AboutWin.ShowDialog()
    End Sub

    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        ' With a run window the next start is the window's opening, so the reminders due before it
        ' are listed and the answer decides; otherwise EndInfoWin lists those due before the start
        ' time the user gives, and its 終了しない (or Escape) cancels.
        If psttEnvInfo.RunDateOpt = 1 Then
            pstrEndInfoDialogMessage = "　秀丸リマインダを終了しますか？" & vbCrLf & "　次回の起動予定日時までに実行予定時間を迎えるリマインダ:"
            pbolEndInfoDialogResult = False
            EndMesWin.ShowDialog()
        Else
            pbolEndInfoDialogResult = True
            EndInfoWin.ShowDialog()
        End If
        If pbolEndInfoDialogResult = False Then Exit Sub
        Me.Close()
    End Sub
End Class
