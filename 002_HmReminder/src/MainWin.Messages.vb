''' <summary>
''' The resident window's messages and settings: the two hot keys, the power messages (wake timer
''' before a suspend, its check on resume, the question to go back to sleep) and the macro link
''' (HMM_MAKEREMINDER / HMM_GETVERSION, answered by PostMessage to the macro's window), and the
''' writing of [Conf] and the registry DataFolder after the settings dialog.
''' </summary>
Partial Public Class MainWin

    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        'ショートカットキーの登録（Mainで[Conf]を読んだ後）
        UpdateHotKey()
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As System.Windows.Forms.FormClosedEventArgs)
        If pintHotKeyID <> 0 Then
            pclsMF.DeleteHotKey(Me.Handle, pintHotKeyID)
            pclsMF.DeleteHotKey(Me.Handle, pintHotKeyID2)
            pclsMF.DeleteAtomID(pintHotKeyID)
            pclsMF.DeleteAtomID(pintHotKeyID2)
            pintHotKeyID = 0
        End If
        CloseTimer()
        MyBase.OnFormClosed(e)
    End Sub

    ''' <summary>
    ''' Drops the registered hot keys and registers the two of psttEnvInfo again when HotKeyOpt is
    ''' on; a key code of 0 means no key.
    ''' </summary>
    Public Sub UpdateHotKey()
        If pintHotKeyID = 0 Then
            pintHotKeyID = pclsMF.MakeAtomID("HmReminderHotKey")
            pintHotKeyID2 = pclsMF.MakeAtomID("HmReminderHotKey2")
        Else
            pclsMF.DeleteHotKey(Me.Handle, pintHotKeyID)
            pclsMF.DeleteHotKey(Me.Handle, pintHotKeyID2)
        End If
        If psttEnvInfo.HotKeyOpt Then
            If psttEnvInfo.KeyCode <> 0 Then SetHotKey(Me, pintHotKeyID, psttEnvInfo.MaskKeyCode, psttEnvInfo.KeyCode)
            If psttEnvInfo.KeyCode2 <> 0 Then SetHotKey(Me, pintHotKeyID2, psttEnvInfo.MaskKeyCode2, psttEnvInfo.KeyCode2)
        End If
    End Sub

    ''' <summary>
    ''' After the settings dialog: writes psttEnvInfo to [Conf] under the keys Main reads and the
    ''' data folder to the registry, then applies the timer interval and the hot keys.
    ''' </summary>
    Public Sub SaveEnvInfo()
        Dim strF As String = pstrRemFilename
        pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
        pclsREG.SubKey = REGKEY_HMREMINDER_CONF
        pclsREG.SetValue("DataFolder", pstrDataFolder)
        With psttEnvInfo
            pclsREG.SetINIValue("Conf", "HotKeyOpt", IIf(.HotKeyOpt, "1", "0"), strF, False)
            pclsREG.SetINIValue("Conf", "HotKeyMaskKeyCode", .MaskKeyCode, strF, False)
            pclsREG.SetINIValue("Conf", "HotKeyKeyCode", .KeyCode, strF, False)
            pclsREG.SetINIValue("Conf", "HotKeyMaskKeyCode2", .MaskKeyCode2, strF, False)
            pclsREG.SetINIValue("Conf", "HotKeyKeyCode2", .KeyCode2, strF, False)
            pclsREG.SetINIValue("Conf", "Minute", .OverDate, strF, False)
            pclsREG.SetINIValue("Conf", "Interval", .IntervalTimer \ 1000, strF, False)
            pclsREG.SetINIValue("Conf", "RunDateOpt", .RunDateOpt, strF, False)
            pclsREG.SetINIValue("Conf", "RunDateStart", .RunDateStartH & ":" & .RunDateStartN, strF, False)
            pclsREG.SetINIValue("Conf", "RunDateEnd", .RunDateEndH & ":" & .RunDateEndN, strF, False)
            pclsREG.SetINIValue("Conf", "EditOpt", .EditMode, strF, False)
            pclsREG.SetINIValue("Conf", "SendModeOpt", IIf(.SendModeOpt, "1", "0"), strF, False)
            pclsREG.SetINIValue("Conf", "SkipOpt", .SkipOpt, strF, False)
            pclsREG.SetINIValue("Conf", "SkipUnsentMail", IIf(.SkipUnsentMail, "1", "0"), strF, False)
            pclsREG.SetINIValue("Conf", "PowerOpt", IIf(.PowerOpt, "1", "0"), strF, False)
            pclsREG.SetINIValue("Conf", "PowerModeOpt", .PowerModeOpt, strF, False)
            pclsREG.SetINIValue("Conf", "ResumeTimeOpt", .ResumeTimeOpt, strF, False)
            pclsREG.SetINIValue("Conf", "DefAddressOpt", IIf(.DefAddressOpt, "1", "0"), strF, False)
            pclsREG.SetINIValue("Conf", "DefAddress", .DefAddress, strF, True)
            pclsREG.SetINIValue("Conf", "DefHMMOpt", IIf(.HMMOpt, "1", "0"), strF, False)
            pclsREG.SetINIValue("Conf", "DefProType", .ProType, strF, False)
            pclsREG.SetINIValue("Conf", "DefRunType", .RunType, strF, False)
            pclsREG.SetINIValue("Conf", "DefDayType", .DayType, strF, False)
            pclsREG.SetINIValue("Conf", "DefTimeType", .TimeType, strF, False)
            pclsREG.SetINIValue("Conf", "DefPreDay", .PreDay, strF, False)
            pclsREG.SetINIValue("Conf", "DefDateDOptType2", IIf(.DateDOptType2, "1", "0"), strF, False)
            pclsREG.SetINIValue("Conf", "DefKeitaiOpt", IIf(.KeitaiOpt, "1", "0"), strF, False)
            pclsREG.SetINIValue("Conf", "RLFontName", .RLFontName, strF, True)
            pclsREG.SetINIValue("Conf", "RLFontSize", .RLFontSize, strF, False)
            pclsREG.SetINIValue("Conf", "LogFontName", .LOGFontName, strF, True)
            pclsREG.SetINIValue("Conf", "LOGFontSize", .LOGFontSize, strF, False)
            pclsREG.SetINIValue("Conf", "BPFontName", .BPFontName, strF, True)
            pclsREG.SetINIValue("Conf", "BPFontSize", .BPFontSize, strF, False)
        End With
        ' The watcher saw our own write; it is not a change from outside.
        Call UpdateFSWatcherDataFolder()
        RemTimer.Interval = psttEnvInfo.IntervalTimer
        UpdateHotKey()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_HOTKEY
                If m.WParam.ToInt32 = pintHotKeyID Then
                    'メニューの表示
                    pintFGWHandle = GetForegroundWindow()
                    SetForegroundWindow(Me.Handle.ToInt32)
                    TrayMenu.Show(Cursor.Position)
                ElseIf m.WParam.ToInt32 = pintHotKeyID2 Then
                    'リマインダの作成
                    MenuNew_Click(Me, EventArgs.Empty)
                End If
                Exit Sub
            Case WM_POWERBROADCAST
                Select Case m.WParam.ToInt32
                    Case PBT_APMSUSPEND, PBT_APMSTANDBY
                        SuspendPower()
                    Case PBT_APMRESUMEAUTOMATIC, PBT_APMRESUMESUSPEND
                        ResumePower()
                End Select
                m.Result = New IntPtr(1)
                Exit Sub
            Case HMM_MAKEREMINDER
                ' wParam: the macro's window, lParam: the message number of the answer
                pintHMMHandle = m.WParam.ToInt32
                pintHMMMsgNo = m.LParam.ToInt32
                pbolHMMMakeReminderFlg = True
                pbolMakeReminderFlg = False
                pintRemWinShowMode = 0
                pstrRemID = ""
                psttTempRemInfo = Nothing
                frmRemWin.ShowDialog()
                pbolHMMMakeReminderFlg = False
                PostMessage(pintHMMHandle, pintHMMMsgNo, IIf(pbolMakeReminderFlg, 1, 0), 0)
                Exit Sub
            Case HMM_GETVERSION
                PostMessage(m.WParam.ToInt32, m.LParam.ToInt32, CInt(pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMajor) & pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMinor) & pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerBuild)), 0)
                Exit Sub
        End Select
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Before a suspend: with PowerOpt, the wake timer is set ResumeTimeOpt seconds before the
    ''' earliest active reminder, which is kept in pdateRunRem / pstrRunRemID.
    ''' </summary>
    Private Sub SuspendPower()
        Dim i As Integer
        Dim intSec As Integer
        RemTimer.Enabled = False
        pbolSuspendFlg = True
        pdateSetTimeDate = Nothing
        pdateRunRem = Nothing
        If Not psttEnvInfo.PowerOpt Then Exit Sub
        For i = 0 To ALLREMCOUNT - 1
            With psttRemInfo(i)
                If .RemID = "" Then Exit For
                If CheckRemState(.RemID) AndAlso IsDate(.NextRunDate) Then
                    If pdateRunRem = Nothing OrElse CDate(.NextRunDate) < pdateRunRem Then
                        pdateRunRem = CDate(.NextRunDate)
                        pstrRunRemID = .RemID
                    End If
                End If
            End With
        Next
        If pdateRunRem = Nothing Then Exit Sub
        intSec = CInt(DateDiff(DateInterval.Second, Now, pdateRunRem)) - psttEnvInfo.ResumeTimeOpt
        If intSec > 0 Then
            Wait(intSec)
            pdateSetTimeDate = DateAdd(DateInterval.Second, intSec, Now)
        End If
    End Sub

    ''' <summary>
    ''' On resume: whether the wake timer woke the machine (CheckTimerResult), then the timer is
    ''' closed and the reminders run again.
    ''' </summary>
    Private Sub ResumePower()
        If Not pbolSuspendFlg Then Exit Sub
        pbolSuspendFlg = False
        pdateResumeTimeDate = Now
        pbolTimerResult = CheckTimerResult(pdateSetTimeDate, pdateResumeTimeDate)
        CloseTimer()
        RemTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' After a wake by the timer, once a tick has passed the reminder's time, asks (frmSuspendInfoWin)
    ''' whether to go back to standby or hibernation as PowerModeOpt says.
    ''' </summary>
    Friend Sub CheckSuspendReturn()
        If Not pbolTimerResult Then Exit Sub
        If DateDiff(DateInterval.Second, pdateRunRem, Now) * 1000 <= psttEnvInfo.IntervalTimer Then Exit Sub
        pbolTimerResult = False
        If psttEnvInfo.PowerModeOpt = 1 Then Exit Sub
        frmSuspendInfoWin.ShowDialog()
        If frmSuspendInfoWin.mbolResult Then
            Application.SetSuspendState(IIf(psttEnvInfo.PowerModeOpt = 3, PowerState.Hibernate, PowerState.Suspend), False, False)
        End If
    End Sub

    Private Sub RemTimer_PowerTick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemTimer.Tick
        CheckSuspendReturn()
    End Sub
End Class
