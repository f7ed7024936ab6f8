Imports System.Windows.Forms
Imports HmReminder
Imports HmReminder.My

''' <summary>
''' The windows reached from the tray menu and the list (settings, backups, details, body editor,
''' address book, preview, end dialog, about) and MainWin's messages (hot keys, power, macro link),
''' each through the program's own code; modal windows and message boxes are answered from a timer.
''' </summary>
Public Class ToolWindowTests
    Inherits HmReminderTestBase
    Implements IDisposable

    ''' <summary>
    ''' Once a visible window of type T holds a button with the text Caption, Act runs on that window
    ''' and the button is clicked (Caption "" only runs Act); T Form stands for a message box.
    ''' </summary>
    Private Sub WhenOpen(Of T As Form)(ByVal Caption As String, ByVal Act As Action(Of T))
        ' A Windows Forms timer ticks only while a message loop runs. A call that opens a modal
        ' window or a message box blocks inside that window's own loop, so the timer is started
        ' before such a call and does its work from within that loop.
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If Not f.Visible OrElse Not TypeOf f Is T Then Continue For
                                     ' When T is Form every window matches. The program's own
                                     ' windows are therefore passed over, so that only a window
                                     ' from another assembly, such as a message box, is answered.
                                     If GetType(T) Is GetType(Form) AndAlso f.GetType.Assembly Is GetType(MainWin).Assembly Then Continue For
                                     Dim btn As Button = f.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = Caption)
                                     ' A window that does not yet hold the button is passed over,
                                     ' and polling continues at the next tick.
                                     If btn Is Nothing AndAlso Caption <> "" Then Continue For
                                     ' The timer is stopped before Act and the click, because
                                     ' either can open another modal loop in which this timer
                                     ' would fire again and act on the same window twice.
                                     tmr.Stop()
                                     Act(CType(f, T))
                                     If btn IsNot Nothing Then btn.PerformClick()
                                     Exit For
                                 Next
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>
    ''' The windows these tests open are made afresh for the next test.
    ''' </summary>
    Public Sub DisposeWindows() Implements IDisposable.Dispose
        ' Assigning Nothing to a My.Forms default instance disposes that form. The next test then
        ' builds a new one instead of reusing one that this test closed or changed.
        With MyProject.Forms
            .frmSetupWin = Nothing
            .EditBackupWin = Nothing
            .BackupListWin = Nothing
            .frmPrevWin = Nothing
            .EndInfoWin = Nothing
            .AboutWin = Nothing
            .frmSuspendInfoWin = Nothing
            .MainWin = Nothing
        End With
        pintHotKeyID = 0
        ' This class maps IDisposable to its own method, so the base Dispose runs only through
        ' this call. It clears the base class's forms and deletes the test folder.
        MyBase.Dispose()
    End Sub

    Private Sub Send(ByVal Msg As Integer, ByVal WParam As Integer, ByVal LParam As Integer)
        ' Reading Handle creates MainWin's window if it does not exist yet. WndProc is protected,
        ' so reflection calls it with the message, which is handled at once on this thread rather
        ' than posted to a queue.
        Dim m As Message = Message.Create(MyProject.Forms.MainWin.Handle, Msg, New IntPtr(WParam), New IntPtr(LParam))
        GetType(MainWin).GetMethod("WndProc", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MyProject.Forms.MainWin, {m})
    End Sub

    <Fact>
    Public Sub SettingsOkMovesTheDataAndHoldsAtTheNextStart()
        Dim strNew As String = Path.Combine(BaseFolder, "newdata")
        StartWith(TwoReminders)

        ' The message box that OK raises is answered Yes.
        WhenOpen(Of Form)("Yes", Sub(f) Return)
        With MyProject.Forms.frmSetupWin
            .Show()
            .DataFolder.Text = strNew
            .IntervalTimer.Value = 30
            .BPFontName.Text = "IPAGothic"
            .BPFontSize.Text = "10"
            .OkKey.PerformClick()
        End With
        MyProject.Forms.MainWin.SaveEnvInfo()
        ' The interval field counts seconds: 30 becomes a RemTimer interval of 30000 ms.
        Assert.Equal(30000, MyProject.Forms.MainWin.RemTimer.Interval)

        ' Clearing the settings and running Main again reads everything back as a new start would.
        ' The data folder, error file, log and body file must all now be in newdata, and the list
        ' must still hold both reminders.
        psttEnvInfo = Nothing
        basMainCode.Main()
        Assert.Equal(strNew, pstrDataFolder)
        Assert.Equal(strNew & "\hmreminder.err", pstrErrorFilename)
        Assert.True(File.Exists(Path.Combine(strNew, "hmreminder.log")))
        Assert.True(File.Exists(Path.Combine(strNew, "20250107100000.TXT")))
        Assert.Equal(30000, psttEnvInfo.IntervalTimer)
        Assert.Equal("IPAGothic", psttEnvInfo.BPFontName)
        Assert.Equal(10, psttEnvInfo.BPFontSize)
        MyProject.Forms.frmRemListWin.Show()
        Assert.Equal(2, MyProject.Forms.frmRemListWin.RemList.Items.Count)
    End Sub

    <Fact>
    Public Sub ChoosingAnOpenTrayItemAgainLeavesItsWindowOpen()
        Dim exAgain As Exception = Nothing
        Dim bolOpen As Boolean = False
        StartWith(TwoReminders)

        ' The timer can fire only while the first click is still inside a message loop, so the
        ' window is already open when the second click comes. That second click must neither throw
        ' nor close the window.
        WhenOpen(Of frmSetupWin)("", Sub(f)
                            exAgain = Record.Exception(Sub() MyProject.Forms.MainWin.MenuSetup.PerformClick())
                            bolOpen = f.Visible
                            f.Close()
                        End Sub)
        MyProject.Forms.MainWin.MenuSetup.PerformClick()

        Assert.Null(exAgain)
        Assert.True(bolOpen)
    End Sub

    <Fact>
    Public Sub BackupIsListedLookedAtRestoredAndDeleted()
        StartWith(TwoReminders)
        MyProject.Forms.frmRemListWin.Show()
        ' The backup taken when Main started still holds both reminders. After this delete the
        ' live file holds one, and the Look view and the restore tell the two apart.
        MyProject.Forms.frmRemListWin.DeleteRem("20250107090000")
        Dim intLooked As Integer = -1

        With MyProject.Forms.EditBackupWin
            .Show()
            Assert.Equal(1, .FileList.Items.Count)
            WhenOpen(Of BackupListWin)("", Sub(f)
                             intLooked = f.RemList.Items.Count
                             f.Close()
                         End Sub)
            .LookKey.PerformClick()
            Assert.Equal(2, intLooked)

            File.SetLastWriteTime(Path.Combine(DataFolder, "hmreminder.ini"), Now.AddMinutes(1))
            WhenOpen(Of Form)("Yes", Sub(f) Return)
            ' The restore's question is answered Yes, and the list window then shows the two
            ' reminders from the backup.
            .ChangeKey.PerformClick()
            Assert.Equal(2, MyProject.Forms.frmRemListWin.RemList.Items.Count)

            ' The restore backed the one-reminder file up first; that backup is the one left.
            Assert.Equal(1, .FileList.Items.Count)
            WhenOpen(Of Form)("Yes", Sub(f) Return)
            .DeleteKey.PerformClick()
            Assert.Equal(0, .FileList.Items.Count)
        End With
        ' The pattern matches only dated backups such as hmreminder20990105090000.ini and never
        ' hmreminder.ini itself, so no backup may remain.
        Assert.Empty(Directory.GetFiles(DataFolder, "hmreminder2*.ini"))
    End Sub

    <Fact>
    Public Sub AddressBookFillsTheAddressFieldAndTheEditor()
        ' The address book sits in HomeDir as Shift-JIS lines of a name and an address.
        File.WriteAllText(Path.Combine(BaseFolder, "Home", "AdrBook.txt"), "山田 太郎,yamada@example.com" & vbCrLf & "佐藤 花子,sato@example.com" & vbCrLf, Text.Encoding.GetEncoding(932))
        StartWith(TwoReminders)
        ' Each pick schedules its own handler before the button opens the book. The handler
        ' selects the first tree node and item intItem, then raises DoubleClick on the list
        ' through the protected OnDoubleClick.
        Dim pick = Sub(intItem As Integer)
                       WhenOpen(Of frmAddBookWin)("", Sub(adr)
                                        adr.TreeView.SelectedNode = adr.TreeView.Nodes(0)
                                        adr.ListView.Items(intItem).Selected = True
                                        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(adr.ListView, {EventArgs.Empty})
                                    End Sub)
                   End Sub
        pintRemWinShowMode = 0
        pstrRemID = ""

        MyProject.Forms.frmRemWin.Show()
        MyProject.Forms.frmRemWin.AddressList.Text = ""
        pick(0)
        MyProject.Forms.frmRemWin.AKey.PerformClick()
        pick(1)
        MyProject.Forms.frmRemWin.AKey.PerformClick()
        ' Each pick is added as "name <address>", joined to the earlier ones with ", " in the
        ' order picked.
        Assert.Equal("山田 太郎 <yamada@example.com>, 佐藤 花子 <sato@example.com>", MyProject.Forms.frmRemWin.AddressList.Text)

        MyProject.Forms.frmEditWin.mstrEditFilename = Path.Combine(DataFolder, "20250107100000.TXT")
        MyProject.Forms.frmEditWin.Show()
        pick(1)
        ' The editor's own address button must put the pick into the body text.
        MyProject.Forms.frmEditWin.AKey.PerformClick()
        Assert.Contains("佐藤 花子 <sato@example.com>", MyProject.Forms.frmEditWin.EditArea.Text)
    End Sub

    <Fact>
    Public Sub AddressBookPutsADeeperGroupUnderAGroupNamedWithDigits()
        File.WriteAllText(Path.Combine(BaseFolder, "Home", "AdrBook.txt"), "G1 2024" & vbCrLf & "G2 営業" & vbCrLf, Text.Encoding.GetEncoding(932))
        StartWith(TwoReminders)

        Using objWin As New frmAddBookWin
            objWin.Show()
            ' The G1 group, whose name 2024 is all digits, sits under the tree's first node. The
            ' G2 line after it becomes that group's only child.
            Assert.Equal("営業", objWin.TreeView.Nodes(0).Nodes(0).Nodes.Cast(Of TreeNode).Single().Text)
        End Using
    End Sub

    <Fact>
    Public Sub StartDeletesEachBrokenEntryItNamesAndTheBackupListShowsThem()
        Dim strBroken As String = "=""acc1,a@example.com,壊れ,1,5,9:0,2099/01/05 09:00:00,0,0,x""" & vbCrLf

        ' The start raises two message boxes. The first handler schedules a second handler before
        ' it clicks Yes, so the next box is answered once the first one is gone.
        WhenOpen(Of Form)("Yes", Sub(f) WhenOpen(Of Form)("Yes", Sub(g) Return))
        ' B2 and B3 go into [List] with "x" as their last field, next to the two valid reminders.
        StartWith(TwoReminders.Replace("[BodyFileList]", "B2" & strBroken & "B3" & strBroken & "[BodyFileList]"))

        Assert.Contains("20250107090000=", ReadIni())
        Assert.Contains("20250107100000=", ReadIni())
        Assert.DoesNotContain("B2=", ReadIni())
        Assert.DoesNotContain("B3=", ReadIni())

        ' The backup made at the start still holds them, and its list shows all four.
        Dim intLooked As Integer = -1
        WhenOpen(Of BackupListWin)("", Sub(f)
                                         intLooked = f.RemList.Items.Count
                                         f.Close()
                                     End Sub)
        MyProject.Forms.EditBackupWin.Show()
        MyProject.Forms.EditBackupWin.LookKey.PerformClick()
        ' The backup must list all four entries, the two broken ones included.
        Assert.Equal(4, intLooked)
    End Sub

    <Fact>
    Public Sub DetailsOfAReminderWithAHedFileShowAndKeepItsHeader()
        Dim strHed As String = Path.Combine(DataFolder, "20250107090000.hed")
        Dim strShown As String = ""
        ' File.WriteAllText without an encoding writes UTF-8, so these non-ASCII names show
        ' whether the header is read back as UTF-8.
        File.WriteAllText(strHed, "To: Zoë <zoe@example.com>" & vbCrLf & "Subject: Grüße" & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf & vbCrLf)
        ' The weekly entry becomes a one-shot with an empty address and subject, so the values
        ' shown can only come from the .hed file.
        StartWith(TwoReminders.Replace("acc1,boss@example.com,週報,1,2,2/0 9:0,", "acc1,,,1,1,2099/1/5 9:0,"))

        ' Without an address OK stops on a message box, so the window is then only closed.
        WhenOpen(Of frmRemWin)("", Sub(f)
                         strShown = f.AddressList.Text & " / " & f.AcSubject.Text
                         If f.AddressList.Text = "" Then f.Close() Else f.OkKey.PerformClick()
                     End Sub)
        With MyProject.Forms.frmRemListWin
            .Show()
            .RemList.Items("20250107090000").Selected = True
            .EditKey.PerformClick()
        End With

        Assert.Equal("Zoë <zoe@example.com> / Grüße", strShown)
        ' After OK the list entry keeps its empty address and subject, and the .hed file keeps its
        ' header lines.
        Assert.Contains("20250107090000=""acc1,,,1,1,2099/1/5 9:0,", ReadIni())
        Assert.StartsWith("To: Zoë <zoe@example.com>" & vbCrLf & "Subject: Grüße" & vbCrLf, File.ReadAllText(strHed))
    End Sub

    <Fact>
    Public Sub BodyEditorKeepsAUtf8BodyInUtf8()
        Dim strBody As String = Path.Combine(DataFolder, "body.txt")
        ' The characters outside ASCII show whether the body is both read and saved as UTF-8.
        Dim strText As String = "Dear Zoë," & vbCrLf & "the café bill — €12." & vbCrLf
        Dim strShown As String = ""
        StartWith(TwoReminders)
        File.WriteAllText(strBody, strText)
        pintRemWinShowMode = 0
        pstrRemID = ""

        WhenOpen(Of frmEditWin)("OK", Sub(f)
                          strShown = f.EditArea.Text
                          f.EditArea.Text = f.EditArea.Text & "Thanks."
                      End Sub)
        With MyProject.Forms.frmRemWin
            .Show()
            .AddressList.Text = "team@example.com"
            .AcSubject.Text = "Bill"
            .BodyFile.Text = strBody
            ' EKey opens the editor on the body file, and the handler above appends text and
            ' clicks OK.
            .EKey.PerformClick()
        End With

        Assert.Equal(strText, strShown)
        Assert.Equal(strText & "Thanks.", File.ReadAllText(strBody, Text.Encoding.UTF8))
    End Sub

    <Fact>
    Public Sub PreviewShowsTheBodyFileAndFollowsItsChanges()
        Dim strBody As String = Path.Combine(DataFolder, "20250107100000.TXT")
        StartWith(TwoReminders)
        With MyProject.Forms.frmRemListWin
            .Show()
            .RemList.Items("20250107100000").Selected = True
            .PrevKey.PerformClick()
        End With
        Assert.Equal("請求書", MyProject.Forms.frmPrevWin.PrevArea.Text)

        File.WriteAllText(strBody, "請求書を送る", Text.Encoding.GetEncoding(932))
        ' The later write time lets the preview's polling see a change even when the write falls
        ' within the same timestamp.
        File.SetLastWriteTime(strBody, Now.AddMinutes(1))
        Dim dateEnd As Date = Now.AddSeconds(3)
        ' Pumping messages for up to 3 seconds lets the preview's own timer fire and reload the
        ' text.
        Do While Now < dateEnd AndAlso MyProject.Forms.frmPrevWin.PrevArea.Text = "請求書"
            Application.DoEvents()
        Loop
        Assert.Equal("請求書を送る", MyProject.Forms.frmPrevWin.PrevArea.Text)

        ' A tick while the editor holds the file open reads it at the next tick.
        File.WriteAllText(strBody, "請求書を送ります", Text.Encoding.GetEncoding(932))
        File.SetLastWriteTime(strBody, Now.AddMinutes(2))
        Dim tick = Sub() GetType(Timer).GetMethod("OnTick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(MyProject.Forms.frmPrevWin.Timer1, {EventArgs.Empty})
        ' With no sharing allowed, the read during this tick fails. The tick after it must still
        ' load the new text, so a failed read may not count the change as already seen.
        Using objLock As New FileStream(strBody, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            tick()
        End Using
        tick()
        Assert.Equal("請求書を送ります", MyProject.Forms.frmPrevWin.PrevArea.Text)
        MyProject.Forms.frmPrevWin.Close()
    End Sub

    <Fact>
    Public Sub EndInfoWinNamesTheReminderDueBeforeTheNextStart()
        ' The monthly reminder is moved to 5 minutes from now. The weekly one is suspended and due
        ' in 2099, and only the monthly one is expected in the list.
        StartWith(TwoReminders.Replace("2099/01/15 10:30:00", Format(Now.AddMinutes(5), "yyyy/MM/dd HH:mm:ss")))

        MyProject.Forms.EndInfoWin.Show()
        Assert.Equal("件名", MyProject.Forms.EndInfoWin.RemList.Columns(0).Text)

        Assert.Equal({"月次請求"}, MyProject.Forms.EndInfoWin.RemList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray())
        MyProject.Forms.EndInfoWin.CloseKey.PerformClick()
    End Sub

    <Fact>
    Public Sub ExitDialogRefreshesForTheCurrentMinuteAndEscapeCancelsTheExit()
        Dim exRefresh As Exception = Nothing
        Dim bolExit As Boolean = False
        StartWith(TwoReminders)
        Dim hWin As IntPtr = MyProject.Forms.MainWin.Handle   ' a window, as in the tray
        AddHandler MyProject.Forms.MainWin.FormClosing, Sub(s, e)
                                                          bolExit = True
                                                          e.Cancel = True
                                                      End Sub
        ' Starting no later than second 50 keeps the minute set below current until the refresh
        ' runs.
        Do While Now.Second > 50
            Threading.Thread.Sleep(1000)
        Loop

        WhenOpen(Of EndInfoWin)("", Sub(f)
                          f.NextRunDate.Value = Now
                          f.NextRunH.Value = Now.Hour
                          f.NextRunM.Value = Now.Minute
                          exRefresh = Record.Exception(Sub() f.RKey.PerformClick())
                          ' This is scheduled before the Escape, so any OK box raised from here on
                          ' is answered.
                          WhenOpen(Of Form)("OK", Sub(m) Return)
                          ' OnKeyDown is protected. The Escape must hide the dialog and cancel the
                          ' exit.
                          GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {New KeyEventArgs(Keys.Escape)})
                      End Sub)
        ' Exit opens EndInfoWin, and the handler scheduled above runs inside its loop.
        MyProject.Forms.MainWin.MenuExit.PerformClick()

        Assert.Null(exRefresh)
        Assert.False(MyProject.Forms.EndInfoWin.Visible)
        ' FormClosing never fired, so the Escape cancelled the exit before MainWin began to close.
        Assert.False(bolExit)
    End Sub

    <Fact>
    Public Sub AboutShowsTitleVersionIconAndTheVersionCheckHandlesTheFailedOpen()
        StartWith(TwoReminders)
        With MyProject.Forms.AboutWin
            .Show()
            Assert.Equal("秀丸リマインダ", .AppTitle.Text)
            Assert.Equal("Version 1.00", .AppVer.Text)
            Assert.NotNull(.AppIcon.Image)

            WhenOpen(Of Form)("OK", Sub(f) Return)
            ' The version check cannot open its target here. Its message box is answered OK, and
            ' the About window must then be hidden.
            .VCKey.PerformClick()
            Assert.False(.Visible)
        End With
    End Sub

    <Fact>
    Public Sub HotKeysOpenTheMenuAndTheNewReminderWindow()
        Dim bolShown As Boolean = False
        StartWith(TwoReminders)
        ' UpdateHotKey registers the keys once HotKeyOpt is on and sets pintHotKeyID and
        ' pintHotKeyID2, which the messages below carry.
        psttEnvInfo.HotKeyOpt = True
        MyProject.Forms.MainWin.UpdateHotKey()

        ' The first key must show the tray menu, and the second must open the new reminder window.
        Send(WM_HOTKEY, pintHotKeyID, 0)
        Assert.True(MyProject.Forms.MainWin.TrayMenu.Visible)
        MyProject.Forms.MainWin.TrayMenu.Close()

        WhenOpen(Of frmRemWin)("", Sub(f)
                         bolShown = True
                         f.Close()
                     End Sub)
        Send(WM_HOTKEY, pintHotKeyID2, 0)
        Assert.True(bolShown)
    End Sub

    <Fact>
    Public Sub SuspendSetsTheWakeTimerAndResumeChecksIt()
        StartWith(TwoReminders.Replace("2099/01/15 10:30:00", Format(Now.AddSeconds(150), "yyyy/MM/dd HH:mm:ss")))
        psttEnvInfo.PowerOpt = True
        psttEnvInfo.PowerModeOpt = 2
        psttEnvInfo.ResumeTimeOpt = 60

        ' Suspending must create a wake timer in phTimer and stop RemTimer. Resuming must set
        ' pbolTimerResult, clear phTimer and start RemTimer again.
        Send(WM_POWERBROADCAST, PBT_APMSUSPEND, 0)
        Assert.NotEqual(IntPtr.Zero, phTimer)
        Assert.False(MyProject.Forms.MainWin.RemTimer.Enabled)
        Send(WM_POWERBROADCAST, PBT_APMRESUMEAUTOMATIC, 0)
        Assert.True(pbolTimerResult)
        Assert.Equal(IntPtr.Zero, phTimer)
        Assert.True(MyProject.Forms.MainWin.RemTimer.Enabled)

        ' Once the reminder's time has passed, the question to go back to standby; answered No.
        pdateRunRem = Now.AddMinutes(-5)
        ' Cancel answers No to the question of going back to standby. The window's result and
        ' pbolTimerResult are then both False.
        WhenOpen(Of frmSuspendInfoWin)("キャンセル", Sub(f) Return)
        MyProject.Forms.MainWin.CheckSuspendReturn()
        Assert.False(MyProject.Forms.frmSuspendInfoWin.mbolResult)
        Assert.False(pbolTimerResult)
        ' The answer stops the countdown, so it cannot answer OK later; the next question counts again.
        Assert.False(MyProject.Forms.frmSuspendInfoWin.CloseTimer.Enabled)
        Dim bolCounting As Boolean = False
        ' pbolTimerResult is set True again, as after a resume, so the second check asks once more
        ' and its countdown must be running.
        pbolTimerResult = True
        WhenOpen(Of frmSuspendInfoWin)("キャンセル", Sub(f) bolCounting = f.CloseTimer.Enabled)
        MyProject.Forms.MainWin.CheckSuspendReturn()
        Assert.True(bolCounting)
    End Sub

    <Fact>
    Public Sub MacroMakeReminderSavesAReminderInMacroMode()
        StartWith(TwoReminders)

        WhenOpen(Of frmRemWin)("", Sub(f)
                         f.AddressList.Text = "macro@example.com"
                         f.AcSubject.Text = "マクロから"
                         f.DTP.Value = Now.AddDays(2)
                         f.OkKey.PerformClick()
                     End Sub)
        ' The message must open the reminder window in macro mode. After the save,
        ' pbolMakeReminderFlg is left True and pbolHMMMakeReminderFlg False.
        Send(HMM_MAKEREMINDER, 1234, WM_USER + 1)

        Assert.True(pbolMakeReminderFlg)
        Assert.False(pbolHMMMakeReminderFlg)
        ' The saved entry uses the default account acc1.
        Assert.Contains("=""acc1,macro@example.com,マクロから,", ReadIni())
    End Sub

    <Fact>
    Public Sub InfoLogWritesALineOnceAfterAFailedWrite()
        Dim strLog As String = Path.Combine(DataFolder, "x.log")
        StartWith("")

        ' DataFolder is a folder, so this write fails. The next write, to x.log, must carry that
        ' line exactly once, neither lost nor repeated.
        InfoLog("一行目", DataFolder)
        InfoLog("二行目", strLog)

        Assert.Equal(1, Split(File.ReadAllText(strLog), "一行目").Length - 1)
    End Sub
End Class
