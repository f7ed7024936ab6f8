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

    Private Sub MenuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuNew.Click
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
        frmSetupWin.ShowDialog()
    End Sub

    Private Sub MenuBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuBackup.Click
        EditBackupWin.ShowDialog()
    End Sub

    Private Sub MenuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAbout.Click
        AboutWin.ShowDialog()
    End Sub

    Private Sub MenuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExit.Click
        ' With a run window the next start is the window's opening, so the reminders due before it
        ' are listed and the answer decides; otherwise EndInfoWin lists those due before the start
        ' time the user gives.
        If psttEnvInfo.RunDateOpt = 1 Then
            pstrEndInfoDialogMessage = "　秀丸リマインダを終了しますか？" & vbCrLf & "　次回の起動予定日時までに実行予定時間を迎えるリマインダ:"
            pbolEndInfoDialogResult = False
            EndMesWin.ShowDialog()
            If pbolEndInfoDialogResult = False Then Exit Sub
        Else
            EndInfoWin.ShowDialog()
        End If
        Me.Close()
    End Sub
End Class
