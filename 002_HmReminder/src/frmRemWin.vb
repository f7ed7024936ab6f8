''' <summary>
''' Creates a new reminder or shows an existing one, and saves the result when the user presses OK.
''' frmRemWin_Load reads defaults into psttEnvInfo through SetDefValue(0), fills the account and
''' address lists, and then lets the SetDef* methods copy either those defaults or the stored
''' reminder in psttTempRemInfo into the controls. The three launch contexts (macro flag
''' pbolHMMMakeReminderFlg, detail mode pintRemWinShowMode = 1, and creation) recur in every SetDef*
''' method. While the user edits, DTP, MC and the option controls feed RefreshRunTime, which uses
''' MakeNextRunDate to move DTP to the next real run date. The mbolCalendar* flags stop that cycle
''' from prompting twice or looping. OkKey_Click validates through CheckValue, then writes a
''' comma-separated record keyed by pstrRemID, optional header, body and attachment entries, and the
''' address history file; closing the form runs SetDefValue(1) to clear one-time settings.
''' </summary>
Public Class frmRemWin

    ''' <summary>
    ''' True once EKey_Click has created a placeholder body file for this dialog. CancelKey_Click
    ''' deletes that file only while this flag is set, and frmRemWin_Load resets it to False.
    ''' </summary>
    Private mbolMakeBodyFileFlg As Boolean = False
    ''' <summary>
    ''' Path of the placeholder body file created by EKey_Click. EKey_Click reads it again after
    ''' editing, and CancelKey_Click uses it for cleanup.
    ''' </summary>
    Private mstrBodyFileName As String = ""
    ''' <summary>
    ''' Text of the placeholder body file just after it was created. EKey_Click compares the file
    ''' with it after editing; if both text and timestamp still match, the untouched placeholder is
    ''' deleted.
    ''' </summary>
    Private mstrBodyFileBuffer As String = ""
    ''' <summary>
    ''' Last-write time of the placeholder at creation. It is paired with mstrBodyFileBuffer, so a
    ''' file saved with the same content still counts as edited.
    ''' </summary>
    Private mdateBodyFileDate As Date = Nothing
    ''' <summary>
    ''' Read from OneTimeSetting/AutoClose by SetDefValue(0). When True, frmRemWin_Load starts
    ''' CloseTimer, whose tick presses OK without user input.
    ''' </summary>
    Private mbolAutoClose As Boolean = False
    ''' <summary>
    ''' True only while MC_DateChanged or OkKey_Click writes DTP or calls RefreshRunTime.
    ''' RefreshRunTime asks the user before replacing a date only when this flag is set.
    ''' </summary>
    Private mbolCalendarChanging = False
    ''' <summary>
    ''' Set by RefreshRunTime around its own DTP assignment. The assignment raises DTP_ValueChanged,
    ''' which calls RefreshRunTime again; this flag sends that nested pass down the silent branch
    ''' instead of prompting.
    ''' </summary>
    Private mbolCalendarRefreshing = False
    ''' <summary>
    ''' True after the user declined the proposed run date in RefreshRunTime. OkKey_Click then
    ''' re-runs the check and refuses to save while the user keeps declining.
    ''' </summary>
    Private mbolCalendarChangeCanceled = False

    ''' <summary>
    ''' Holds the MsgBoxResult chosen in Ckey2_Click. OFD_FileOk treats No as "append to the
    ''' existing list" and anything else as "replace"; Ckey2_Click resets it to Yes on every click.
    ''' </summary>
    Private mintAttachFileReplace As Integer = MsgBoxResult.Yes ' デフォルト値は「はい」の定数


    ' **************************************************************
    ' ***   実行日付の再計算（ダイアログ項目に合わせて）        ***
    '   再計算されたリマインダの実行日付は、DTPにセットされます
    '   処理対象項目は以下の通りです
    '       リマインダのタイプ（ProTypeOpt)
    '       詳細部分の入力値（DateWOpt、DTM、DTP
    '       オプション情報　 （DateDOptType2、PreDayTruePreDay、PreDay)
    ' **************************************************************
    Private Sub RefreshRunTime()
        ' Stays Nothing when ProTypeOpt has no recognised selection. The final adjustment block is
        ' then skipped and DTP is left alone.
        Dim dateNext As Date = Nothing
        Dim dateWork As Date = Nothing

        ' These flags default to 0, and only enabled controls are read. An option that
        ' ProTypeOpt_SelectionChangeCommitted or DateWOpt_TextChanged has disabled therefore
        ' counts as off, whatever its check state.
        Dim intDOptType As Integer = 0
        Dim intDOptType2 As Integer = 0
        Dim intWOptType As Integer = 0


        ' テキストボックスから再計算に必要な値を取得
        If DateDOptType.Enabled Then
            If DateDOptType.CheckState = CheckState.Checked Then
                intDOptType = 1
            End If
        End If

        If DateDOptType2.Enabled Then
            If DateDOptType2.CheckState = CheckState.Checked Then
                intDOptType2 = 1
            End If
        End If

        If DateWOptType.Enabled Then
            ' With no weekday-interval item selected (-1), interval 0 is used so MakeNextRunDate
            ' still gets a valid index.
            If DateWOptType.SelectedIndex = -1 Then
                intWOptType = 0
            Else
                intWOptType = DateWOptType.SelectedIndex
            End If
        End If

        ' 再計算を行うリマインダタイプを場合わけ
        Select Case ProTypeOpt.SelectedIndex + 1
            ' One-time reminder. Starting from DTP, one minute is added at a time until the value
            ' is at least one minute after Now. For example, with Now at 10:00:00 and DTP at 9:58,
            ' the differences go -2, -1, 0, 1, so the result is 10:01. A DTP already far enough
            ' ahead is kept unchanged.
            Case 1
                ' 実行時間一度だけリマインダの再計算
                '   指定された時間の次の分になるまでループを繰り返す
                dateWork = DTP.Value
                ' DateDiff is measured from Now to dateWork, so the loop does not run when DTP is
                ' already at least one minute in the future.
                Do Until 1 <= DateDiff(DateInterval.Minute, Now, dateWork)
                    dateWork = DateAdd(DateInterval.Minute, 1, dateWork)
                Loop
                dateNext = dateWork
            ' Weekly reminder. The base is today's date with DTP's hour and minute.
            ' MakeNextRunDate receives type 2, the weekday as 1..7 (DateWOpt index + 1), the
            ' interval index and the holiday flag.
            Case 2
                ' 単位が週のリマインダの再計算
                dateWork = pclsMF.ParseDateTimeExact(Now.Year & "/" & Now.Month & "/" & _
                                    Now.Day & " " & DTP.Value.Hour & ":" & _
                                    DTP.Value.Minute & ":00")
                ' 再計算を行う
                dateNext = MakeNextRunDate(2, DateWOpt.SelectedIndex + 1, intWOptType, dateWork, intDOptType2)
            ' Monthly reminder. A base date is built for the chosen day, and MakeNextRunDate gets
            ' type 3, the month-end flag as its second argument and the month interval
            ' (DateMOptType index + 1).
            Case 3
                ' 単位が月のリマインダの再計算を行う
                Select Case intDOptType
                    ' Fixed day of month. On Error Resume Next lets an impossible date, such as
                    ' the 31st of a 30-day month, set Err instead of throwing, so the retry loop
                    ' below can move to another month.
                    Case 0
                        ' 通常の日付指定リマインダの再計算
                        On Error Resume Next

                        ' The day, hour and minute come from DTP. The month starts as the current
                        ' month and is only replaced when a non-first month interval is selected.
                        Dim intDateNumber As Integer = DTP.Value.Day
                        Dim intDateMonth As Integer = Now.Month
                        Dim intDateHour As Integer = DTP.Value.Hour
                        Dim intDateMinute As Integer = DTP.Value.Minute
                        Dim intTestCount As Integer = 0
                        ' With a non-first interval, DTP's own month becomes the starting month
                        ' instead of the current one.
                        If DateMOptType.SelectedIndex <> 0 Then
                            intDateMonth = DTP.Value.Month
                            ' When DTP names the 1st of the current month and today is later than
                            ' the 1st, the base moves to one hour from now. For example, at 10:20
                            ' on the 15th the base becomes the 15th at 11:20 and its parts replace
                            ' the day, hour and minute.
                            If intDateNumber = 1 And intDateMonth = Now.Month Then
                                If intDateNumber < Now.Day Then
                                    intDateNumber = Now.Day
                                    dateWork = pclsMF.ParseDateTimeExact(Now.Year & "/" & intDateMonth & "/" & _
                                                    intDateNumber & " " & Now.Hour & ":" & _
                                                    Now.Minute & ":00")
                                    ' The one-hour shift is applied only if the date parsed; if
                                    ' parsing failed, the original day and time stay in place.
                                    If Err.Number = 0 Then
                                        dateWork = DateAdd(DateInterval.Hour, 1, dateWork)
                                        intDateMonth = dateWork.Month
                                        intDateNumber = dateWork.Day
                                        intDateHour = dateWork.Hour
                                        intDateMinute = dateWork.Minute
                                    End If
                                End If
                            End If
                        End If
                        ' Builds the base date for this year, moving one month forward each time
                        ' parsing fails. For example, day 31 with April gives a parse error, and
                        ' May 31 then succeeds. After 10 failures the loop stops, and dateWork
                        ' keeps whatever value it last held.
                        Do
                            dateWork = pclsMF.ParseDateTimeExact(Now.Year & "/" & intDateMonth & "/" & _
                                            intDateNumber & " " & intDateHour & ":" & _
                                            intDateMinute & ":00")
                            ' Under Resume Next a failed parse leaves dateWork unassigned.
                            ' Err.Number is the only signal, and it must be cleared before the
                            ' next attempt.
                            If Err.Number <> 0 Then
                                intTestCount = intTestCount + 1
                                If intTestCount < 10 Then
                                    intDateMonth = intDateMonth + 1
                                    Err.Clear()
                                Else
                                    Exit Do
                                End If
                            Else
                                Exit Do
                            End If
                        Loop
                    ' Last day of the month. The day does not matter for the base, so today with
                    ' DTP's time is used, and intDOptType = 1 tells MakeNextRunDate to pick the
                    ' month's end.
                    Case 1
                        ' 毎月の最終日の設定なので、日付を今日に仮設定

                        dateWork = pclsMF.ParseDateTimeExact(Now.Year & "/" & Now.Month & "/" & _
                                                             Now.Day & " " & DTP.Value.Hour & ":" & _
                                                             DTP.Value.Minute & ":00")
                End Select
                ' 再計算を行う
                dateNext = MakeNextRunDate(3, intDOptType, DateMOptType.SelectedIndex + 1, dateWork, intDOptType2)
            ' Yearly reminder. The base is this year's date with DTP's month and day, and only the
            ' type and holiday flag go to MakeNextRunDate.
            Case 4
                ' 単位が年のリマインダの再計算をする
                '   実行時の設定は、日付のみから１年後に設定されるため
                '   時間は疑似設定しておく。
                dateWork = pclsMF.ParseDateTimeExact(Now.Year & "/" & DTP.Value.Month & "/" & _
                                       DTP.Value.Day & " " & DTP.Value.Hour & ":" & _
                                       DTP.Value.Minute & ":00")
                dateNext = MakeNextRunDate(4, 0, 0, dateWork, intDOptType2)
            ' Daily reminder. The base is today at DTP's time, even if that time has already
            ' passed today.
            Case 5
                ' 単位が毎日のリマインダの再計算を行う
                '    再計算は、時間が今日より未来に行われている必要がある
                '     MakeNextRunDate関数内で翌日の処理はなされるため
                dateWork = pclsMF.ParseDateTimeExact(Now.Year & "/" & Now.Month & "/" & _
                                        Now.Day & " " & DTP.Value.Hour & ":" & _
                                        DTP.Value.Minute & ":00")
                ' 再計算を行う
                dateNext = MakeNextRunDate(5, 0, 0, dateWork, intDOptType2)
        End Select


        ' 現在のDTMとNextDateが一致しない場合は値を修正する

        If dateNext <> Nothing And dateNext <> DTP.Value Then
            ' Dates are compared as unpadded "y/M/d" strings built the same way on both sides. A
            ' change of time only is therefore never treated as a change of day.
            Dim strDateNext As String = dateNext.Year & "/" & dateNext.Month & "/" & dateNext.Day
            Dim strDateCurrent As String = DTP.Value.Year & "/" & DTP.Value.Month & "/" & DTP.Value.Day
            ' The user is asked only when the day itself changes, the change came from
            ' MC_DateChanged or OkKey_Click (mbolCalendarChanging), and this is not the nested
            ' pass caused by RefreshRunTime's own write. Every other difference is applied
            ' silently in the Else branch.
            If strDateNext <> strDateCurrent And mbolCalendarChanging And Not mbolCalendarRefreshing Then
                Dim strMessage As String
                strMessage = "カレンダーで指定された日を直近の実行予定日に変更します。" & vbCrLf _
                             & "カレンダーで指定された日 = " & strDateCurrent & vbCrLf _
                             & "直近の実行予定日 = " & strDateNext

                ' Index 1 is the weekly type. There, the weekday control decides the date, so the
                ' message tells the user to pick the day there instead of on the calendar.
                If ProTypeOpt.SelectedIndex = 1 Then
                    strMessage = strMessage & vbCrLf & vbCrLf _
                               & "「週単位の繰り返し実行」の場合は「実行曜日」の方で曜日を指示してください。"
                End If

                ' ユーザーの意向確認を行う
                If MsgBox(strMessage, MsgBoxStyle.OkCancel, My.Application.Info.Title) = MsgBoxResult.Ok Then
                    ' OKをクリックされた
                    DTP.Value = dateNext
                    ' The DTP assignment above raises DTP_ValueChanged, which re-enters
                    ' RefreshRunTime and resyncs MC. Clearing the flag afterwards records that the
                    ' user accepted the new date.
                    mbolCalendarChangeCanceled = False
                Else
                    ' キャンセルをクリックされた
                    mbolCalendarChangeCanceled = True
                End If
            Else

                ' 再計算後の日時に合わせ込みを行う
                mbolCalendarRefreshing = True
                ' With mbolCalendarRefreshing set, the nested RefreshRunTime started by this
                ' assignment cannot show the prompt. It is cleared straight after, so later
                ' calendar picks prompt normally.
                DTP.Value = dateNext
                mbolCalendarRefreshing = False
                mbolCalendarChangeCanceled = False
            End If
        End If
    End Sub


    ' **************************************************************
    ' ***   フォームのアクティブ化        ***
    '   アドレス帳のハンドルを一度だけ、こちらの画面のアクティブ時に取得する
    '   理由は、タスキルを使用する場合、同じウィンドウハンドルを二回、取得する
    '   ことができないため
    ' **************************************************************
    Private Sub frmRemWin_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' Runs while AKey_Click has pbolShowTKAddbookFlg set. It tries to bring the window from
        ' pclsTK.GetAddbookHandle to the front. A zero handle skips the attempt.
        Dim intAddbookHandle As Integer = 0
        If pbolShowTKAddbookFlg Then
            intAddbookHandle = pclsTK.GetAddbookHandle()
            ' A nonzero handle converts to True here, so only a found window is pushed to the
            ' front.
            If intAddbookHandle Then
                Dim LoopC As Integer = 0
                Do
                    ' LoopC runs from 0 to 100, so at most 101 attempts are made. The loop ends
                    ' earlier as soon as the target is the foreground window.
                    If Not (LoopC <= 100) Then Exit Do
                    If intAddbookHandle = GetForegroundWindow() Then Exit Do
                    Call SetForegroundWindow(intAddbookHandle)
                    ' Pumping messages gives the foreground change time to take effect before
                    ' GetForegroundWindow is checked again.
                    Application.DoEvents()
                    LoopC += 1
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' When a macro launched the dialog, focus goes back to the window in pintHMMHandle.
    ''' </summary>
    Private Sub frmRemWin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If pbolHMMMakeReminderFlg Then
            SetForegroundWindow(pintHMMHandle)
        End If
        ' Mode 1 removes the one-time settings written for a macro launch, so the next launch
        ' falls back to the Conf section.
        SetDefValue(1)
    End Sub


    ' **************************************************

    Private Sub SetDefToAddress()
        ' Macro launch: a caller-supplied address wins. Otherwise the stored default address is
        ' used when DefAddressOpt is on, and if not, the first history entry. frmRemWin_Load must
        ' fill AddressList and run SetDefValue(0) before this method.
        If pbolHMMMakeReminderFlg Then
            ' ****************************************
            ' ****    秀丸マクロからコールされた場合
            ' ****************************************
            If psttTempRemInfo.ToAddress = "" Then
                ' ****************************************************
                ' **** リマインダの宛先が指定されていない場合
                ' ****************************************************
                If psttEnvInfo.DefAddressOpt Then
                    ' メールアドレスの自動挿入がON 
                    ' **** メモリ内のデフォルトメールアドレスを選択状態にする
                    AddressList.Text = psttEnvInfo.DefAddress
                ElseIf AddressList.Items.Count <> 0 Then
                    ' **** 履歴の一番上を選択状態にする
                    AddressList.Text = AddressList.Items.Item(0)
                End If
            Else
                ' ****************************************************
                ' **** 外部から起動された、リマインダの宛先が指定されている
                ' ****************************************************
                AddressList.Text = psttTempRemInfo.ToAddress
            End If
        Else
            ' ****************************************
            ' ****    直接プログラムから起動された
            ' ****************************************
            If pintRemWinShowMode = 1 Then
                ' ****************************************************
                ' **** 実行時の詳細
                ' ****************************************************
                AddressList.Text = psttTempRemInfo.ToAddress
            Else
                ' ****************************************************
                ' **** 作成時
                ' ****************************************************
                If True = psttEnvInfo.HMMOpt Then
                    ' 秀丸リマインダ起動時に秀丸メールを起動しないオプションが有効
                    ' **** 履歴の一番上を選択状態にする
                    If AddressList.Items.Count <> 0 Then
                        ' Item(0) is the most recently used address, because OkKey_Click writes
                        ' the chosen address first when it rewrites the history file.
                        AddressList.Text = AddressList.Items.Item(0)
                    End If
                Else
                    If psttEnvInfo.DefAddressOpt Then
                        ' メールアドレスの自動挿入がON 
                        ' **** メモリ内のデフォルトメールアドレスを選択状態にする
                        AddressList.Text = psttEnvInfo.DefAddress
                    ElseIf AddressList.Items.Count <> 0 Then
                        ' **** 履歴の一番上を選択状態にする
                        AddressList.Text = AddressList.Items.Item(0)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the KeitaiOpt check state from the env default or the stored reminder, then enables the
    ''' box only when a body file is named. It must run after frmRemWin_Load has filled BodyFile.
    ''' </summary>
    Private Sub SetDefKeitaiOpt()
        If pbolHMMMakeReminderFlg Then
            ' ****************************************
            ' ****    秀丸マクロからコールされた場合
            ' ****************************************
            If psttEnvInfo.KeitaiOpt Then
                ' 改行コードを削除するオプションが有効
                ' **** オプションをONで表示
                KeitaiOpt.CheckState = CheckState.Checked
            Else
                KeitaiOpt.CheckState = CheckState.Unchecked
            End If
        Else
            ' ****************************************
            ' ****    直接プログラムから起動された
            ' ****************************************
            If pintRemWinShowMode = 1 Then
                ' ****************************************************
                ' **** 実行時の詳細
                ' ****************************************************
                If psttTempRemInfo.KeitaiOpt = "1" Then
                    ' In detail mode the stored value is a string; only "1" means checked, and any
                    ' other value, including empty, unchecks.
                    KeitaiOpt.CheckState = CheckState.Checked
                Else
                    KeitaiOpt.CheckState = CheckState.Unchecked
                End If
            Else
                ' ****************************************************
                ' **** 作成時
                ' ****************************************************
                If True = psttEnvInfo.HMMOpt Then
                    ' 秀丸リマインダ起動時に秀丸メールを起動しないオプションが有効
                    KeitaiOpt.CheckState = CheckState.Unchecked
                Else
                    If psttEnvInfo.KeitaiOpt Then
                        ' 改行コードを削除するオプションが有効
                        ' **** オプションをONで表示
                        KeitaiOpt.CheckState = CheckState.Checked
                    Else
                        KeitaiOpt.CheckState = CheckState.Unchecked
                    End If
                End If
            End If
        End If
        ' -- 本文ファイルが指定されていな時は、自動改行は選択できないように 
        If BodyFile.Text = "" Then
            ' Matches BodyFile_TextChanged. While disabled, OkKey_Click saves this option as 0
            ' whatever its check state.
            KeitaiOpt.Enabled = False
        Else
            KeitaiOpt.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The stored type has six values (0..5) but the list has five items. Type 3 maps to the
    ''' monthly item (index 2) with DateDOptType checked, which stands for "last day of month".
    ''' Unknown values and -1 select the first item.
    ''' </summary>
    Private Sub SetDefProTypeOpt()
        ' **************************************
        ' **** 実行タイプ
        ' **************************************
        If pbolHMMMakeReminderFlg Then
            ' ****************************************
            ' ****    秀丸マクロからコールされた場合
            ' ****************************************
            If psttEnvInfo.ProType = -1 Then
                ' -1 is the sentinel SetDefValue(0) keeps when no valid DefProType was read.
                ProTypeOpt.SelectedIndex = 0
            Else
                Select Case psttEnvInfo.ProType
                    Case 0
                        ProTypeOpt.SelectedIndex = 0
                    Case 1
                        ProTypeOpt.SelectedIndex = 1
                    Case 2
                        ProTypeOpt.SelectedIndex = 2
                    Case 3
                        ProTypeOpt.SelectedIndex = 2
                        ' Checking DateDOptType raises DateDOptType_CheckedChanged, which updates
                        ' the enabled controls and recalculates the run date at once.
                        DateDOptType.CheckState = CheckState.Checked
                    Case 4
                        ProTypeOpt.SelectedIndex = 3
                    Case 5
                        ProTypeOpt.SelectedIndex = 4
                    Case Else
                        ProTypeOpt.SelectedIndex = 0
                End Select
            End If
        Else
            ' ****************************************
            ' ****    直接プログラムから起動された
            ' ****************************************
            If pintRemWinShowMode = 1 Then
                ' ****************************************************
                ' **** 実行時の詳細
                ' ****************************************************
                If psttTempRemInfo.DateType = "" Then
                    ProTypeOpt.SelectedIndex = 0
                Else
                    ' The stored DateType is 1-based, so "2" selects index 1 (weekly). An empty
                    ' value falls back to the first item.
                    ProTypeOpt.SelectedIndex = CInt(psttTempRemInfo.DateType) - 1
                End If
            Else
                ' ****************************************************
                ' **** 作成時
                ' ****************************************************
                If True = psttEnvInfo.HMMOpt Then
                    ' 秀丸リマインダ起動時に秀丸メールを起動しないオプションが有効
                    ProTypeOpt.SelectedIndex = 0
                Else
                    If psttEnvInfo.ProType = -1 Then
                        ProTypeOpt.SelectedIndex = 0
                    Else
                        Select Case psttEnvInfo.ProType
                            Case 0
                                ProTypeOpt.SelectedIndex = 0
                            Case 1
                                ProTypeOpt.SelectedIndex = 1
                            Case 2
                                ProTypeOpt.SelectedIndex = 2
                            Case 3
                                ProTypeOpt.SelectedIndex = 2
                                DateDOptType.CheckState = CheckState.Checked
                            Case 4
                                ProTypeOpt.SelectedIndex = 3
                            Case 5
                                ProTypeOpt.SelectedIndex = 4
                            Case Else
                                ProTypeOpt.SelectedIndex = 0
                        End Select
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the holiday-related check box from the env default or the stored DateType2. Each change
    ''' raises DateDOptType2_CheckStateChanged and so recalculates the run date.
    ''' </summary>
    Private Sub SetDefDateDOptType2()
        If pbolHMMMakeReminderFlg Then
            ' ****************************************
            ' ****    秀丸マクロからコールされた場合
            ' ****************************************
            If psttEnvInfo.DateDOptType2 Then
                DateDOptType2.CheckState = CheckState.Checked
            Else
                DateDOptType2.CheckState = CheckState.Unchecked
            End If
        Else
            ' ****************************************
            ' ****    直接プログラムから起動された時
            ' ****************************************
            If pintRemWinShowMode = 1 Then
                ' ****************************************************
                ' **** 実行時の詳細
                ' ****************************************************
                If psttTempRemInfo.DateType2 = "" Then
                    ' Both an empty value and "0" mean off; any other stored value counts as on.
                    DateDOptType2.CheckState = CheckState.Unchecked
                ElseIf psttTempRemInfo.DateType2 = "0" Then
                    DateDOptType2.CheckState = CheckState.Unchecked
                Else
                    DateDOptType2.CheckState = CheckState.Checked
                End If
            Else
                ' ****************************************************
                ' **** 作成時
                ' ****************************************************
                If True = psttEnvInfo.HMMOpt Then
                    ' 秀丸リマインダ起動時に秀丸メールを起動しないオプションが有効
                    DateDOptType2.CheckState = CheckState.Unchecked
                Else
                    If psttEnvInfo.DateDOptType2 Then
                        DateDOptType2.CheckState = CheckState.Checked
                    Else
                        DateDOptType2.CheckState = CheckState.Unchecked
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The env RunType is already limited to 0..2 or -1 by SetDefValue(0), so it can be used as a
    ''' list index directly. The stored RunType is 1-based.
    ''' </summary>
    Private Sub SetDefRunType()
        If pbolHMMMakeReminderFlg Then
            ' ****************************************
            ' ****    秀丸マクロからコールされた場合
            ' ****************************************
            If psttEnvInfo.RunType = -1 Then
                RunTypeOpt.SelectedIndex = 0
            Else
                ' A valid env value is used directly as the list index.
                RunTypeOpt.SelectedIndex = psttEnvInfo.RunType
            End If
        Else
            ' ****************************************
            ' ****    直接プログラムから起動された時
            ' ****************************************
            If pintRemWinShowMode = 1 Then
                ' ****************************************************
                ' **** 実行時の詳細
                ' ****************************************************
                If psttTempRemInfo.RunType = "" Then
                    RunTypeOpt.SelectedIndex = 0
                Else
                    ' The stored RunType is written by OkKey_Click as SelectedIndex + 1, so
                    ' subtracting 1 restores the same item.
                    RunTypeOpt.SelectedIndex = CInt(psttTempRemInfo.RunType) - 1
                End If
            Else
                ' ****************************************************
                ' **** 作成時
                ' ****************************************************
                If True = psttEnvInfo.HMMOpt Then
                    ' 秀丸リマインダ起動時に秀丸メールを起動しないオプションが有効
                    RunTypeOpt.SelectedIndex = 0
                Else
                    If psttEnvInfo.RunType = -1 Then
                        RunTypeOpt.SelectedIndex = 0
                    Else
                        RunTypeOpt.SelectedIndex = psttEnvInfo.RunType
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets DTP, the weekday controls and the monthly options from defaults or from the stored
    ''' reminder, then syncs MC. It finishes by applying the type-dependent enabling.
    ''' SetDefProTypeOpt must already have chosen the type.
    ''' </summary>
    Private Sub SetDefDTP()
        Dim dateBuffer As Date = Nothing
        Dim strBuffer As String = ""

        ' SetDefValue(0) only accepts 1..1000, so this clamp limits DayType for values set
        ' elsewhere before it is added as days.
        If psttEnvInfo.DayType > 1000 Then
            ' 安全対策
            psttEnvInfo.DayType = 1000
        End If
        ' Weekday with Sunday as first day returns 1..7, so the index is 0 for Sunday. A Wednesday
        ' gives 4 and thus index 3.
        DateWOpt.SelectedIndex = Weekday(Now, FirstDayOfWeek.Sunday) - 1
        DateWOptType.SelectedIndex = 0
        DateMOptType.SelectedIndex = 0

        If pbolHMMMakeReminderFlg Then
            ' ****************************************
            ' ****    秀丸マクロからコールされた場合
            ' ****************************************
            If psttEnvInfo.DayType = -1 Or psttEnvInfo.DayType = 0 Then
                If psttEnvInfo.TimeType = -1 Then
                    ' Formatting with ":00" and parsing back is how the seconds are cut off before
                    ' the value reaches DTP.
                    dateBuffer = Now
                    ' **************************************
                    ' **** 実行時間
                    ' **************************************
                    DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                    DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                    DateWOptType.SelectedIndex = 0
                    DateMOptType.SelectedIndex = 0
                Else
                    ' A default hour is zero-padded with Format "00", so TimeType 9 yields today
                    ' at 09:00, even if that hour has already passed.
                    dateBuffer = pclsMF.ParseDateTimeExact(pclsMF.Format2(Now, "yyyy/MM/dd") & " " & Format(psttEnvInfo.TimeType, "00") & ":00")
                    ' **************************************
                    ' **** 実行時間
                    ' **************************************
                    DTP.Value = dateBuffer
                    DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                    DateWOptType.SelectedIndex = 0
                    DateMOptType.SelectedIndex = 0
                End If
            Else
                If psttEnvInfo.TimeType = -1 Then
                    ' DayType is added as days to Now. For example, DayType 3 on the 10th gives
                    ' the 13th at the current time.
                    dateBuffer = DateAdd(DateInterval.Day, CDbl(psttEnvInfo.DayType), Now)
                    ' **************************************
                    ' **** 実行時間
                    ' **************************************
                    DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                    DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                    DateWOptType.SelectedIndex = 0
                    DateMOptType.SelectedIndex = 0
                Else
                    ' Same day offset as above, but the time of day is replaced by the default
                    ' hour, so DayType 3 and TimeType 8 give three days ahead at 08:00.
                    dateBuffer = DateAdd(DateInterval.Day, CDbl(psttEnvInfo.DayType), Now)

                    dateBuffer = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd") & " " & Format(psttEnvInfo.TimeType, "00") & ":00")

                    ' **************************************
                    ' **** 実行時間
                    ' **************************************
                    DTP.Value = dateBuffer
                    DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                    DateWOptType.SelectedIndex = 0
                    DateMOptType.SelectedIndex = 0
                End If
            End If
        Else
            ' ****************************************
            ' ****    直接プログラムから起動された
            ' ****************************************
            If pintRemWinShowMode = 1 Then
                ' ****************************************************
                ' **** 実行時の詳細
                ' ****************************************************
                If psttTempRemInfo.RunDate = "" Then
                    ' A stored reminder without RunDate falls back to the current minute.
                    dateBuffer = Now
                    ' **************************************
                    ' **** 実行時間
                    ' **************************************
                    DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                    DateWOpt.SelectedIndex = Weekday(Now, FirstDayOfWeek.Sunday) - 1
                    DateWOptType.SelectedIndex = 0
                    DateMOptType.SelectedIndex = 0
                Else
                    ' DTP is taken from NextRunDate in every known type, truncated to the minute.
                    ' RunDate is decoded per type to restore the option controls that OkKey_Click
                    ' encoded.
                    Select Case psttTempRemInfo.DateType
                        Case "1"
                            ' ************************************************************
                            ' **** 指定日に一度だけ実行するタイプの再計算
                            ' ************************************************************
                            dateBuffer = pclsMF.ParseDateTimeExact(psttTempRemInfo.NextRunDate)
                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                            ' Once and yearly reminders keep no weekday option, so the weekday
                            ' list just mirrors the run date.
                            DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                            DateWOptType.SelectedIndex = 0
                        Case "2"
                            ' ************************************************************
                            ' **** 週単位の繰り返し実行　の再計算
                            ' ************************************************************
                            dateBuffer = pclsMF.ParseDateTimeExact(psttTempRemInfo.NextRunDate)
                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                            ' The weekly RunDate is written by OkKey_Click as "w/i H:M". Character
                            ' 1 is the weekday 1..7 and character 3 is the interval index, so "3/1
                            ' 9:30" selects DateWOpt index 2 and DateWOptType index 1.
                            strBuffer = Mid(psttTempRemInfo.RunDate, 1, 1)
                            DateWOpt.SelectedIndex = CInt(strBuffer) - 1
                            strBuffer = Mid(psttTempRemInfo.RunDate, 3, 1)
                            ' The one-character string is converted to the index by the language's
                            ' implicit conversion.
                            DateWOptType.SelectedIndex = strBuffer
                        Case "3"
                            ' ************************************************************
                            ' **** 月単位の繰り返し実行　の再計算
                            ' ************************************************************
                            dateBuffer = pclsMF.ParseDateTimeExact(psttTempRemInfo.NextRunDate)
                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                            DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                            DateWOptType.SelectedIndex = 0
                            ' The monthly RunDate is written as "d/f/m H:M". The character after
                            ' the first "/" is the month-end flag, and up to two characters after
                            ' the second "/" give the month interval.
                            Dim lngStr As Integer = 0
                            ' InStr is 1-based and returns 0 when nothing is found. With no "/",
                            ' Mid then reads the first character instead.
                            lngStr = InStr(1, psttTempRemInfo.RunDate, "/")
                            strBuffer = Mid(psttTempRemInfo.RunDate, lngStr + 1, 1)
                            Select Case strBuffer
                                Case "0"
                                    DateDOptType.Checked = False
                                Case "1"
                                    DateDOptType.Checked = True
                            End Select
                            ' The search starts just after the first "/", so this finds the second
                            ' one.
                            lngStr = InStr(lngStr + 1, psttTempRemInfo.RunDate, "/")
                            If lngStr <> 0 Then
                                ' Two characters are taken to allow a two-digit interval. Trim
                                ' removes the space that follows a one-digit value, so "31/0/2
                                ' 8:00" yields "2" and index 1.
                                strBuffer = Trim(Mid(psttTempRemInfo.RunDate, lngStr + 1, 2))
                                DateMOptType.SelectedIndex = CInt(strBuffer) - 1
                            Else
                                ' Older records without an interval part select the first
                                ' interval.
                                DateMOptType.SelectedIndex = 0
                            End If
                        Case "4"
                            ' ************************************************************
                            ' **** 年単位の繰り返し実行　の再計算
                            ' ************************************************************
                            dateBuffer = pclsMF.ParseDateTimeExact(psttTempRemInfo.NextRunDate)
                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                            DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                            DateWOptType.SelectedIndex = 0
                        Case "5"
                            ' ************************************************************
                            ' **** 毎日実行の再計算
                            ' ************************************************************
                            dateBuffer = pclsMF.ParseDateTimeExact(psttTempRemInfo.NextRunDate)
                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                            DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                            DateWOptType.SelectedIndex = 0
                        Case Else
                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            dateBuffer = Now
                            DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                            DateWOpt.SelectedIndex = Weekday(Now, FirstDayOfWeek.Sunday) - 1
                            DateWOptType.SelectedIndex = 0
                            DateMOptType.SelectedIndex = 0
                            ' An unknown stored type also resets PreDay to its first entry.
                            PreDay.SelectedIndex = 0
                    End Select
                End If
            Else
                ' ****************************************************
                ' **** 作成時
                ' ****************************************************
                If True = psttEnvInfo.HMMOpt Then
                    ' 秀丸リマインダ起動時に秀丸メールを起動しないオプションが有効
                    dateBuffer = Now
                    ' With HMMOpt on, the stored day, hour and option defaults are ignored and the
                    ' current minute is used.
                    DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                    DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                    DateWOptType.SelectedIndex = 0
                    DateMOptType.SelectedIndex = 0
                Else
                    ' -1 means no DefDayType was stored; unlike the macro path, 0 cannot reach
                    ' this branch because SetDefValue(0) accepts only 1..1000.
                    If psttEnvInfo.DayType = -1 Then
                        If psttEnvInfo.TimeType = -1 Then
                            dateBuffer = Now
                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                            DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                            DateWOptType.SelectedIndex = 0
                            DateMOptType.SelectedIndex = 0
                        Else
                            dateBuffer = pclsMF.ParseDateTimeExact(pclsMF.Format2(Now, "yyyy/MM/dd") & " " & Format(psttEnvInfo.TimeType, "00") & ":00")
                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            DTP.Value = dateBuffer
                            DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                            DateWOptType.SelectedIndex = 0
                            DateMOptType.SelectedIndex = 0
                        End If
                    Else
                        If psttEnvInfo.TimeType = -1 Then
                            dateBuffer = DateAdd(DateInterval.Day, CDbl(psttEnvInfo.DayType), Now)
                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            DTP.Value = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd HH:mm:00"))
                            DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                            DateWOptType.SelectedIndex = 0
                            DateMOptType.SelectedIndex = 0
                        Else
                            dateBuffer = DateAdd(DateInterval.Day, CDbl(psttEnvInfo.DayType), Now)

                            dateBuffer = pclsMF.ParseDateTimeExact(pclsMF.Format2(dateBuffer, "yyyy/MM/dd") & " " & Format(psttEnvInfo.TimeType, "00") & ":00")

                            ' **************************************
                            ' **** 実行時間
                            ' **************************************
                            DTP.Value = dateBuffer
                            DateWOpt.SelectedIndex = Weekday(dateBuffer, FirstDayOfWeek.Sunday) - 1
                            DateWOptType.SelectedIndex = 0
                            DateMOptType.SelectedIndex = 0
                        End If
                    End If
                End If
            End If
        End If

        ' MC gets the unrounded dateBuffer; in some branches this still has seconds, which DTP
        ' does not.
        MC.SetDate(dateBuffer)
        ' Setting SelectedIndex from code does not raise SelectionChangeCommitted in WinForms, so
        ' the enabling for the restored type is applied by calling the handler directly.
        Call ProTypeOpt_SelectionChangeCommitted(Nothing, New System.EventArgs)

    End Sub

    Public Sub SetDefPreDayOpt()


        ' The env PreDay 0..3 is used directly as the PreDay index. The stored PreDayOpt is a
        ' 1-based day count where 0 means off, so "2" selects index 1, matching OkKey_Click's
        ' SelectedIndex + 1.
        If pbolHMMMakeReminderFlg Then
            ' ****************************************
            ' ****    秀丸マクロからコールされた場合
            ' ****************************************
            ' **************************************
            ' **** プレ実行
            ' **************************************
            If psttEnvInfo.PreDay = -1 Then
                PreDayOpt.CheckState = CheckState.Unchecked
                PreDay.SelectedIndex = 0
            Else
                PreDayOpt.CheckState = CheckState.Checked
                ' Checking PreDayOpt raises PreDayOpt_CheckedChanged, which enables PreDay.
                PreDay.SelectedIndex = psttEnvInfo.PreDay
            End If
        Else
            ' ****************************************
            ' ****    直接プログラムから起動された時
            ' ****************************************
            ' **************************************
            ' **** プレ実行
            ' **************************************
            If pintRemWinShowMode = 1 Then
                ' ****************************************************
                ' **** 実行時の詳細
                ' ****************************************************
                If psttTempRemInfo.PreDayOpt = "" Then
                    ' 登録なし
                    PreDayOpt.CheckState = CheckState.Unchecked
                    PreDay.SelectedIndex = 0
                Else
                    ' 登録ありの場合
                    If CInt(psttTempRemInfo.PreDayOpt) = 0 Then
                        ' オプション設定の場合が「0」
                        PreDayOpt.CheckState = CheckState.Unchecked
                        PreDay.SelectedIndex = 0
                    Else
                        ' オプション設定の場合が「1」以上
                        PreDayOpt.CheckState = CheckState.Checked
                        ' Reverses the +1 applied when OkKey_Click saved the value.
                        PreDay.SelectedIndex = CInt(psttTempRemInfo.PreDayOpt) - 1
                    End If
                End If
            Else
                ' ****************************************************
                ' **** 作成時
                ' ****************************************************
                If True = psttEnvInfo.HMMOpt Then
                    ' 秀丸リマインダ起動時に秀丸メールを起動しないオプションが有効
                    PreDayOpt.CheckState = CheckState.Unchecked
                    PreDay.SelectedIndex = 0
                Else
                    If psttEnvInfo.PreDay = -1 Then
                        PreDayOpt.CheckState = CheckState.Unchecked
                        PreDay.SelectedIndex = 0
                    Else
                        PreDayOpt.CheckState = CheckState.Checked
                        ' Same mapping as the macro path; the -1 sentinel leaves the option
                        ' unchecked.
                        PreDay.SelectedIndex = psttEnvInfo.PreDay
                    End If
                End If
            End If
        End If
    End Sub

    ' Mode = 0 スタートアップ時
    ' Mode = 1 終了時
    Public Sub SetDefValue(ByVal Mode As Integer)
        ' Mode 0 fills psttEnvInfo from pstrRemFilename, resetting every field to its sentinel
        ' first so a missing or invalid key never leaves an old value. Mode 1 removes the one-time
        ' section for a macro launch.
        Dim strBuffer As String = ""
        Dim strConfSection As String = "Conf"
        Dim lngBuffer As Integer = 0

        ' For a macro launch with Conf/OneTimeSetting = "1", all defaults are read from the
        ' OneTimeSetting section instead of Conf. This lets a caller pass per-launch defaults.
        If pbolHMMMakeReminderFlg Then

            ' GetINIValue reports success as True and returns the value through strBuffer, which
            ' is why strBuffer is cleared before each read.
            If pclsREG.GetINIValue("Conf", "OneTimeSetting", "0", strBuffer, pstrRemFilename) = True Then
                If strBuffer = "1" Then
                    strConfSection = "OneTimeSetting"
                End If
            End If
        End If

        Select Case Mode
            Case 0
                With psttEnvInfo

                    ' **************************************
                    ' ****    デフォルト宛先の設定
                    ' **************************************
                    strBuffer = ""
                    ' Only "1" turns DefAddressOpt on; a missing key leaves it False.
                    pclsREG.GetINIValue(strConfSection, "DefAddressOpt", 0, strBuffer, pstrRemFilename)
                    If strBuffer = "1" Then
                        .DefAddressOpt = True
                    Else
                        .DefAddressOpt = False
                    End If

                    strBuffer = ""
                    pclsREG.GetINIValue(strConfSection, "DefAddress", "", strBuffer, pstrRemFilename)
                    .DefAddress = strBuffer

                    ' **************************************
                    ' ****        秀丸起動時のオプション
                    ' **************************************
                    strBuffer = ""

                    ' Each value starts at its default, and the read result is applied only when
                    ' GetINIValue returns True.
                    .HMMOpt = False
                    If pclsREG.GetINIValue(strConfSection, "DefHMMOpt", "0", strBuffer, pstrRemFilename) = True Then
                        If strBuffer = "1" Then
                            .HMMOpt = True
                        End If
                    End If

                    ' **************************************
                    ' **** 実行タイプ
                    ' **************************************
                    strBuffer = ""
                    ' Val turns text into a number and yields 0 for non-numeric text. So "abc"
                    ' becomes type 0, while a value such as 7 falls outside 0..5 and leaves -1.
                    .ProType = -1
                    If pclsREG.GetINIValue(strConfSection, "DefProType", "-1", strBuffer, pstrRemFilename) = True Then
                        ' The same Val and range pattern repeats for the next keys. Only the range
                        ' differs: RunType 0..2, DayType 1..1000, TimeType 0..23 (an hour) and
                        ' PreDay 0..3.
                        lngBuffer = Val(strBuffer)
                        Select Case lngBuffer
                            Case 0 To 5
                                .ProType = lngBuffer
                        End Select
                    End If

                    ' **************************************
                    ' **** 実行時の動作（動作タイプ）
                    ' **************************************
                    strBuffer = ""
                    .RunType = -1
                    If pclsREG.GetINIValue(strConfSection, "DefRunType", "-1", strBuffer, pstrRemFilename) = True Then
                        lngBuffer = Val(strBuffer)
                        Select Case lngBuffer
                            Case 0 To 2
                                .RunType = lngBuffer
                        End Select
                    End If

                    ' **************************************
                    ' **** 実行時間
                    ' **************************************
                    strBuffer = ""
                    ' The range starts at 1, so a stored 0 or non-numeric text keeps -1, which
                    ' SetDefDTP treats as "today".
                    .DayType = -1
                    If pclsREG.GetINIValue(strConfSection, "DefDayType", "-1", strBuffer, pstrRemFilename) = True Then
                        lngBuffer = Val(strBuffer)
                        Select Case lngBuffer
                            Case 1 To 1000
                                .DayType = lngBuffer
                        End Select
                    End If

                    strBuffer = ""
                    .TimeType = -1
                    ' TimeType is an hour of the day. SetDefDTP formats it with "00" and adds
                    ' ":00" for the minutes.
                    If pclsREG.GetINIValue(strConfSection, "DefTimeType", "-1", strBuffer, pstrRemFilename) = True Then
                        lngBuffer = Val(strBuffer)
                        Select Case lngBuffer
                            Case 0 To 23
                                .TimeType = lngBuffer
                        End Select
                    End If

                    ' **************************************
                    ' **** プレ実行
                    ' **************************************
                    strBuffer = ""
                    ' PreDay 0..3 matches the PreDay list index, so SetDefPreDayOpt can assign it
                    ' directly.
                    .PreDay = -1
                    If pclsREG.GetINIValue(strConfSection, "DefPreDay", "-1", strBuffer, pstrRemFilename) = True Then
                        lngBuffer = Val(strBuffer)
                        Select Case lngBuffer
                            Case 0 To 3
                                .PreDay = lngBuffer
                        End Select
                    End If
                    strBuffer = ""
                    ' Only "1" turns these boolean defaults on; anything else leaves them False.
                    .DateDOptType2 = False
                    If pclsREG.GetINIValue(strConfSection, "DefDateDOptType2", "0", strBuffer, pstrRemFilename) = True Then
                        If strBuffer = "1" Then
                            .DateDOptType2 = True
                        End If
                    End If

                    strBuffer = ""
                    .KeitaiOpt = False
                    If pclsREG.GetINIValue(strConfSection, "DefKeitaiOpt", "0", strBuffer, pstrRemFilename) = True Then
                        If strBuffer = "1" Then
                            .KeitaiOpt = True
                        End If
                    End If
                End With

                ' *************************************************
                ' **** ワンタイムオプションの取得
                ' *************************************************
                strBuffer = ""
                ' AutoClose is always read from the OneTimeSetting section, whichever section
                ' supplied the other defaults.
                mbolAutoClose = False
                ' A successful read of "1" sets the flag; frmRemWin_Load then starts CloseTimer.
                If pclsREG.GetINIValue("OneTimeSetting", "AutoClose", "0", strBuffer, pstrRemFilename) = True Then
                    If strBuffer = "1" Then
                        mbolAutoClose = True
                    End If
                End If
            ' Cleanup runs for macro launches only, because only then can the one-time values
            ' apply.
            Case 1
                ' ****** 終了時の動作
                If pbolHMMMakeReminderFlg Then
                    ' ****************************
                    ' **** ワンタイムオプションの削除
                    '   ワンタイムオプションが存在していれば、削除する
                    pclsREG.SetINIValue("Conf", "OneTimeSetting", Nothing, pstrRemFilename, False)
                    ' After the Conf switch key is removed, a Nothing key addresses the whole
                    ' OneTimeSetting section. This removes AutoClose and every per-launch default
                    ' with it.
                    pclsREG.SetINIValue("OneTimeSetting", Nothing, Nothing, pstrRemFilename, False)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Builds the whole dialog: window title, scaled layout, tooltips, account and address lists,
    ''' defaults, field values, option controls and help strings, in that order. SetDefValue(0) runs
    ''' before any SetDef* method, because they all read psttEnvInfo.
    ''' </summary>
    Public Sub frmRemWin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim strMessage As String = ""
        Dim intEnd As Integer = 0
        Dim intCount As Integer = 0
        Dim intIndex As Integer = -1
        Dim intRemAccountIndex As Integer = -1
        Dim strList(100) As String
        Dim strHelp As String

        ' Any failing statement jumps to LocalERR, which logs it and resumes at the next
        ' statement. A broken step therefore leaves its controls partly set instead of aborting
        ' the load.
        On Error GoTo LocalERR

        strMessage = ""

        ' pbolLoadFormFlg stays True until the end of loading.
        pbolLoadFormFlg = True

        ' 追記：Ver.7.07
        mbolMakeBodyFileFlg = False

        ' A new reminder gets a local timestamp "yyyyMMddHHmmss" as its ID. The ID names the
        ' record in the List section and the .hed, .TXT and .tmp files.
        If pstrRemID = "" Then
            pstrRemID = pclsMF.Format2(Now, "yyyyMMddHHmmss")
        End If

        ' Account names and the default account are fetched fresh on every load and used further
        ' down to fill AcountList.
        pclsTK.GetAccountList(psttTKInfo.AccountList)
        psttTKInfo.DefAccount = pclsTK.DefaultUser

        ' *************************************************************************
        ' **** フォーム上の各コントロールに対する、一般的なプロパティセットを行う
        ' *************************************************************************
        ' *** フォーム上のタイトルバーの挙動を設定する
        Select Case pintRemWinShowMode
            Case 0
                Me.Text = "リマインダの作成"
            Case 1
                Me.Text = "リマインダの詳細"
        End Select
        With pclsCONTROL
            ' *** フォームのサイズを設定する
            ' ******************************************************************************
            ' **** 2018.10.21	解像度に対応
            ' ******************************************************************************
            Dim siz As Double = 1
            ' AcLabel1 is compared with 91 to detect display scaling. For example, a width of 114
            ' gives siz ≈ 1.25 and a form width of about 625.
            If AcLabel1.Width <> 91 Then
                siz = AcLabel1.Width / 91
            End If
            ' The form width follows the scale factor, which is then handed to pclsCONTROL through
            ' SIZEPARAM.
            Width = 500 * siz
            .SIZEPARAM = siz
            ' ******************************************************************************

            ' *** 部品間隔を設定する
            Call InfoPanel.SetBounds(.FORMMARGIN, _
                                     .FORMMARGIN, _
                                     Me.ClientRectangle.Width - .FORMMARGIN_W, _
                                     .FORMMARGIN * 4)
            ' Layout runs top-down, and each control is placed from the position or size of one
            ' placed earlier, so reordering these statements changes the result. Labels are
            ' centred on their field with (field.Height - label.Height) / 2 + field.Top; a
            ' 24-pixel field at 60 with a 14-pixel label puts the label at 65.
            Call InfoLabel.SetBounds(.FORMMARGIN, _
                                     .FORMMARGIN, _
                                     InfoPanel.ClientRectangle.Width - .FORMMARGIN_W, _
                                     InfoPanel.ClientRectangle.Height - .FORMMARGIN_W)
            ' *** INFOパネル上のメッセージを設定する。
            strMessage = ""
            strMessage = strMessage & "　設定したリマインダは、指定された日時に秀丸メールにて指定された動作が"
            strMessage = strMessage & "実行されます。"
            InfoLabel.Text = strMessage

            ' *** オブジェクト（ボタン）のサイズを調整する
            AKey.Height = AddressList.Height
            ' The picker buttons are made square, with the height of the field beside them.
            AKey.Width = AKey.Height

            CKey.Height = BodyFile.Height
            CKey.Width = CKey.Height

            Ckey2.Height = AttachFile.Height
            Ckey2.Width = Ckey2.Height

            ' *** オブジェクト（ボタン）の横幅を設定する
            EKey.Height = AcSubject.Height

            ' DLabel serves as a measuring label: its width after setting the text is taken as the
            ' button text width plus a margin.
            DLabel.Text = EKey.Text
            EKey.Width = DLabel.Width + .FORMMARGIN
            ' The button never becomes narrower than BUTTONWIDTH, however short the caption.
            If EKey.Width < .BUTTONWIDTH Then EKey.Width = .BUTTONWIDTH

            ' *** アカウントグループの最上位に設定されている部品を移動する
            '     同時にアカウントグループのフレームサイズを設定する
            Call AcountGroup.SetBounds(.FORMMARGIN, _
                                       InfoPanel.Top + InfoPanel.Height + .FORMMARGIN_H, _
                                       Me.ClientRectangle.Width - .FORMMARGIN_W, _
                                       AcountGroup.Height)
            ' *** アカウントグループの内部に設定されている部品を設定する
            Call AcountList.SetBounds(AcLabel1.Width + .FORMMARGIN, _
                                      .FORMMARGIN_H * 3, _
                                      AcountGroup.Width - (AcLabel1.Width + .FORMMARGIN + .FORMMARGIN_H), _
                                      AcountList.Height)
            ' Labels are placed after their field, because their vertical position is derived from
            ' the field's top and height.
            Call AcLabel1.SetBounds(.FORMMARGIN_H, _
                                    (AcountList.Height - AcLabel1.Height) / 2 + AcountList.Top, _
                                    AcLabel1.Width, _
                                    AcLabel1.Height)
            ' *** アカウントグループの内部に設定されている部品を設定する
            Call AddressList.SetBounds(AcountList.Left, _
                                       AcountList.Top + AcountList.Height + .FORMMARGIN_H, _
                                       AcountGroup.Width - (AcountList.Left + AKey.Width + .FORMMARGIN), _
                                       AddressList.Height)
            Call AcLabel3.SetBounds(AcLabel1.Left, _
                                    (AddressList.Height - AcLabel3.Height) / 2 + AddressList.Top, _
                                    AcLabel3.Width, _
                                    AcLabel3.Height)
            ' *** アカウントグループの内部に設定されている部品を設定する
            Call AcSubject.SetBounds(AddressList.Left, _
                                     AddressList.Top + AddressList.Height + .FORMMARGIN_H, _
                                     AcountGroup.Width - (AcountList.Left + .FORMMARGIN_H), _
                                     AcSubject.Height)
            Call AcLabel2.SetBounds(.FORMMARGIN_H, _
                                    (AcSubject.Height - AcLabel2.Height) / 2 + AcSubject.Top, _
                                    AcLabel2.Width, _
                                    AcLabel2.Height)
            ' *** アカウントグループの内部に設定されている部品を設定する
            Call AKey.SetBounds(AddressList.Left + AddressList.Width + .FORMMARGIN_H, _
                                AddressList.Top, _
                                AKey.Width, _
                                AKey.Height)

            ' AddressBuffer sits exactly over AddressList. AKey_Click passes its window handle to
            ' the external program and reads the chosen address back from its Text.
            Call AddressBuffer.SetBounds(AddressList.Left, _
                                         AddressList.Top, _
                                         AddressList.Width, _
                                         AddressList.Height)

            ' *** アカウントグループの内部に設定されている部品を設定する
            Call BodyFile.SetBounds(AcSubject.Left, _
                                    AcSubject.Top + AcSubject.Height + .FORMMARGIN_H, _
                                    AcountGroup.Width - (AcSubject.Left + EKey.Width + CKey.Width + .FORMMARGIN_H * 3), _
                                    BodyFile.Height)
            Call BodyFileLabel.SetBounds(.FORMMARGIN_H, _
                                    (BodyFile.Height - BodyFileLabel.Height) / 2 + BodyFile.Top, _
                                    BodyFileLabel.Width, _
                                    BodyFileLabel.Height)
            ' *** アカウントグループの内部に設定されている部品を設定する
            Call CKey.SetBounds(BodyFile.Left + BodyFile.Width + .FORMMARGIN_H, _
                                BodyFile.Top, _
                                CKey.Width, _
                                CKey.Height)

            ' *** アカウントグループの内部に設定されている部品を設定する
            Call EKey.SetBounds(CKey.Left + CKey.Width + .FORMMARGIN_H, _
                               BodyFile.Top, _
                               EKey.Width, _
                               EKey.Height)
            ' *** アカウントグループの内部に設定されている部品を設定する
            .Move(KeitaiOpt, BodyFile.Left, BodyFile.Top + BodyFile.Height + .FORMMARGIN_H, -1, -1)

            ' The attachment field takes the width left of Ckey2; its label and Ckey2 are then
            ' placed from its final position.
            .Move(AttachFile, KeitaiOpt.Left, KeitaiOpt.Top + KeitaiOpt.Height + .FORMMARGIN_H, _
                  AcountGroup.Width - (KeitaiOpt.Left + Ckey2.Width + .FORMMARGIN_H * 2), AttachFile.Height)
            .Move(AttachFileLabel, .FORMMARGIN_H, (AttachFile.Height - AttachFileLabel.Height) / 2 + AttachFile.Top, _
                  AttachFileLabel.Width, AttachFileLabel.Height)
            .Move(Ckey2, AttachFile.Left + AttachFile.Width + .FORMMARGIN_H, AttachFile.Top, Ckey2.Width, Ckey2.Height)

            ' *** アカウントグループの内部に設定されている部品を設定する
            AcountGroup.Height = AttachFile.Top + AttachFile.Height + .FORMMARGIN_H

            ' *** 2.10 値のみのグループの幅を設定する
            DateGroup.Width = AcountGroup.Width

            ' *** 2.11 実行タイプのセレクトビューを作成する
            ' 
            .Move(ProTypeOpt, ProTypeLabel.Width + (.FORMMARGIN_H * 2), .FORMMARGIN_H * 3, _
                  DateGroup.ClientRectangle.Width / 2 - (ProTypeLabel.Width + (.FORMMARGIN_H * 3)), -1)

            ' ProTypeOpt is given half of DateGroup's client width, and RunTypeOpt and its label
            ' share the other half.
            .Move(ProTypeLabel, .FORMMARGIN_H, (ProTypeOpt.Height - ProTypeLabel.Height) / 2 + ProTypeOpt.Top, -1, -1)

            ' RunTypeOpt fills the rest of the row to the right of its label.
            .Move(RunTypeOpt, ProTypeOpt.Left + ProTypeOpt.Width + RunTypeLabel.Width + (.FORMMARGIN_H * 2), ProTypeOpt.Top, DateGroup.ClientRectangle.Width - (ProTypeOpt.Left + ProTypeOpt.Width + RunTypeLabel.Width + (.FORMMARGIN_H * 3)), -1)

            .Move(RunTypeLabel, ProTypeOpt.Left + ProTypeOpt.Width + .FORMMARGIN_H, ProTypeLabel.Top, -1, -1)

            ' *** 1.10 カレンダー部分（お試し）
            MCPanel.Width = MC.Width + 4
            ' MCPanel is 4 pixels wider than MC, which sits at its origin. The extra strip shows
            ' the panel colour that MC_GotFocus and MC_LostFocus switch.
            MCPanel.Height = MC.Height

            MC.Left = 0
            MC.Top = 0
            ' MCPanel is right-aligned in DateGroup below the type row.
            .Move(MCPanel, DateGroup.Width - (MCPanel.Width + .FORMMARGIN_H), RunTypeOpt.Top + RunTypeOpt.Height + .FORMMARGIN_H, -1, -1)

            ' DateSubPanel takes the width left of MCPanel, and the date controls are then placed
            ' inside it.
            .Move(DateSubPanel, ProTypeLabel.Left, MCPanel.Top, MCPanel.Left - .FORMMARGIN, -1)


            ' *** 1.10 日付時間の位置をカレンダーコンポーネントの位置に合わせて移動する
            With pclsCONTROL
                .Move(DTPLable, .FORMMARGIN_H, _
                      (DTP.Height - DTPLable.Height) / 2 + (.FORMMARGIN_H * 3), -1, -1)

                ' DTP fills the width of DateSubPanel to the right of its label.
                .Move(DTP, DTPLable.Left + DTPLable.Width + .FORMMARGIN_H, .FORMMARGIN_H * 3, DateSubPanel.ClientRectangle.Width - (DTPLable.Left + DTPLable.Width + .FORMMARGIN), -1)
            End With

            ' *** 1.10 各コントロールをカレンダーコンポーネントに追従する
            Call DateDOptType.SetBounds(.FORMMARGIN_H, _
                                         DTP.Top + DTP.Height + .FORMMARGIN_H, _
                                         DateDOptType.Width, _
                                         DateDOptType.Height)

            ' Each option row below is positioned from the bottom of the previous row.
            .Move(DateMOptType, _
                  DateMOptTypeLabel.Width + (.FORMMARGIN_H * 2), _
                  DateDOptType.Top + DateDOptType.Height + .FORMMARGIN_H, _
                  DateSubPanel.ClientRectangle.Width - (DateMOptTypeLabel.Width + (.FORMMARGIN_H * 3)), _
                  -1)

            .Move(DateMOptTypeLabel, _
                  DateDOptType.Left, _
                  (DateMOptType.Height - DateMOptTypeLabel.Height) / 2 + DateMOptType.Top, _
                  -1, _
                  -1)

            .Move(Label1, _
                  DateMOptTypeLabel.Left, _
                  (DateWOptType.Height - Label1.Height) / 2 + (DateMOptType.Top + DateMOptType.Height + .FORMMARGIN_H), _
                  -1, _
                  -1)

            .Move(DateWOpt, _
                  Label1.Left + Label1.Width + .FORMMARGIN_H, _
                  DateMOptType.Top + DateMOptType.Height + .FORMMARGIN_H, _
                  -1, _
                  -1)

            .Move(DateWOptType, _
                  DateWOpt.Left + DateWOpt.Width + .FORMMARGIN_H, _
                  DateWOpt.Top, _
                  DateSubPanel.ClientRectangle.Width - (DateWOpt.Left + DateWOpt.Width + .FORMMARGIN), _
                  -1)

            With pclsCONTROL
                ' *** 1.10 各コントロールをカレンダーコンポーネントに追従する
                .Move(PreDayOpt, _
                      .FORMMARGIN_H, _
                      (PreDay.Height - PreDayOpt.Height) / 2 + (DateWOptType.Top + DateWOptType.Height + .FORMMARGIN_H), _
                      -1, _
                      -1)


                .Move(PreDay, _
                      PreDayOpt.Left + PreDayOpt.Width + .FORMMARGIN_H, _
                      DateWOptType.Top + DateWOptType.Height + .FORMMARGIN_H, _
                      DateSubPanel.ClientRectangle.Width - (PreDayOpt.Left + PreDayOpt.Width + .FORMMARGIN), _
                      -1)
            End With

            ' DateDOptType2 is the last row, and its bottom edge decides DateSubPanel's height.
            DateDOptType2.SetBounds(PreDayOpt.Left, _
                                    PreDay.Top + PreDay.Height + .FORMMARGIN_H, _
                                    DateDOptType2.Width, _
                                    DateDOptType2.Height)

            ' The sub-panel height is set after its last row, so DateGroup can be sized from it
            ' below.
            DateSubPanel.Height = DateDOptType2.Top + DateDOptType2.Height + .FORMMARGIN_H

            ' DateGroup grows to whichever of DateSubPanel and MCPanel reaches lower.
            If DateSubPanel.Top + DateSubPanel.Height > MCPanel.Top + MCPanel.Height Then
                DateGroup.SetBounds(AcountGroup.Left, _
                                    AcountGroup.Top + AcountGroup.Height + .FORMMARGIN_H, _
                                    AcountGroup.Width, _
                                    DateSubPanel.Top + DateSubPanel.Height + .FORMMARGIN_H)
            Else
                DateGroup.SetBounds(AcountGroup.Left, _
                                    AcountGroup.Top + AcountGroup.Height + .FORMMARGIN_H, _
                                    AcountGroup.Width, _
                                    MCPanel.Top + MCPanel.Height + .FORMMARGIN_H)
            End If

            ' *** ボタンのサイズを最小サイズに設定する。


            ' *** ダイアログボタン([OK]　[CANCEL]　[HELP]）を整列する                                        
            ' *** OKボタン
            DLabel.Text = "ＯＫ"
            ' The OK and Cancel widths come from their measured text, with BUTTONWIDTH as the
            ' minimum.
            OkKey.Text = DLabel.Text
            OkKey.Width = DLabel.Width + .FORMMARGIN
            OkKey.Height = .BUTTONHEIGHT
            If OkKey.Width < .BUTTONWIDTH Then OkKey.Width = .BUTTONWIDTH
            ' *** CANCELボタン
            DLabel.Text = "キャンセル"
            CancelKey.Text = DLabel.Text
            CancelKey.Width = DLabel.Width + .FORMMARGIN
            CancelKey.Height = .BUTTONHEIGHT
            If CancelKey.Width < .BUTTONWIDTH Then CancelKey.Width = .BUTTONWIDTH
            ' *** HELPボタン
            HelpKey.Width = DLabel.Width + .FORMMARGIN
            HelpKey.Height = .BUTTONHEIGHT
            If HelpKey.Width < .BUTTONWIDTH Then HelpKey.Width = .BUTTONWIDTH
            ' The buttons are aligned to DateGroup's right edge and then laid out right to left:
            ' Help, Cancel, OK.
            HelpKey.SetBounds(DateGroup.Left + DateGroup.Width - HelpKey.Width, _
                              DateGroup.Top + DateGroup.Height + .FORMMARGIN_H, _
                              HelpKey.Width, _
                              HelpKey.Height)
            CancelKey.SetBounds(HelpKey.Left - (CancelKey.Width + .FORMMARGIN_H), _
                                HelpKey.Top, _
                                CancelKey.Width, _
                                CancelKey.Height)
            OkKey.SetBounds(CancelKey.Left - (OkKey.Width + .FORMMARGIN_H), _
                            CancelKey.Top, _
                            OkKey.Width, _
                            OkKey.Height)
            ' The form height is derived from the button row, the margins and the title bar
            ' height.
            Me.Height = CancelKey.Top + CancelKey.Height + .FORMMARGIN + .FORMMARGIN_H + pclsCONTROL.GetFormTitleHeight()

            ' OKをEnterキー、キャンセルをEscキーに対応させる
            AcceptButton = OkKey
            ' This makes Escape act like pressing CancelKey.
            CancelButton = CancelKey

            ' A new ToolTip instance holds the tip texts for the main fields.
            With New System.Windows.Forms.ToolTip
                ' 説明文設定
                .SetToolTip(AcountList, "使用するアカウント")
                .SetToolTip(AddressList, "リマインダの宛先")
                .SetToolTip(AKey, "アドレス帳から入力")
                .SetToolTip(EKey, "リマイダ本文の作成")
                .SetToolTip(AcSubject, "リマインダの件名")
                .SetToolTip(BodyFile, "本文用のファイル指定(省略可)")
                .SetToolTip(AttachFile, "添付ファイルの指定(省略可)")
                .SetToolTip(CKey, "本文用ファイルの選択")
                .SetToolTip(Ckey2, "添付ファイルの選択")
                .SetToolTip(RunTypeOpt, "リマインダ実行時の動作")
                .SetToolTip(ProTypeOpt, "リマインダの実行タイプ")
                .SetToolTip(DateDOptType, "毎月の末日に設定")
                .SetToolTip(DateWOpt, "曜日の設定")
                .SetToolTip(DateWOptType, "隔週の設定")
                .SetToolTip(KeitaiOpt, "自動折り返しの設定")
                .SetToolTip(DTP, "リマインダの実行日時の設定")
                .SetToolTip(PreDayOpt, "プレ実行を設定")
                .SetToolTip(PreDay, "プレ実行の開始日の設定")
            End With
        End With

        ' **************************************************************
        ' ****    管理テーブルにある値を画面上に設定する
        intEnd = 0
        intCount = -1
        intRemAccountIndex = -1

        ' *************************************
        ' ****      アカウントの設定
        ' *************************************
        AcountList.Items.Clear()
        ' The account array may have unused slots; the loop stops at the first empty name or at
        ' the array's end.
        intEnd = UBound(psttTKInfo.AccountList)
        intCount = 0

        ' Both the default account's position and the stored reminder's account position are found
        ' in the same pass.
        Do Until (intCount > intEnd)
            If psttTKInfo.AccountList(intCount) = "" Then Exit Do
            AcountList.Items.Add(psttTKInfo.AccountList(intCount))

            ' Only the first match is kept, because the checks stop once the index is no longer
            ' -1.
            If intIndex = -1 Then
                ' デフォルトアカウントの場所を設定する
                If psttTKInfo.DefAccount <> "" Then
                    If psttTKInfo.AccountList(intCount) = psttTKInfo.DefAccount Then
                        intIndex = intCount
                    End If
                End If
            End If

            ' The stored reminder's account is searched separately and wins over the default
            ' below.
            If intRemAccountIndex = -1 Then
                If psttTempRemInfo.Account <> "" Then
                    If psttTKInfo.AccountList(intCount) = psttTempRemInfo.Account Then
                        intRemAccountIndex = intCount
                    End If
                End If
            End If

            intCount = intCount + 1
        Loop

        ' Without a stored account, the default account is selected, or the first one if no
        ' default matched; an empty list selects nothing.
        If intRemAccountIndex = -1 Then
            If intIndex = -1 Then intIndex = 0
            If AcountList.Items.Count <> 0 Then
                AcountList.SelectedIndex = intIndex
            End If
        Else
            If AcountList.Items.Count >= intRemAccountIndex Then
                AcountList.SelectedIndex = intRemAccountIndex
            End If
        End If


        ' *************************************
        ' ****      宛先の設定
        ' *************************************

        ReDim strList(100)
        ' GetToAddressList fills strList; entries are added until the first empty one, and at most
        ' 100 (indices 0..99).
        intEnd = GetToAddressList(strList)
        intCount = 0
        AddressList.Items.Clear()

        ' The loop caps at index 99, so the array's last slot is never read.
        Do Until (intCount > 99)
            If strList(intCount) = "" Then Exit Do
            AddressList.Items.Add(strList(intCount))
            intCount = intCount + 1
        Loop
        ' SetDefValue(0) must precede SetDefToAddress and the other SetDef* calls, because they
        ' read the psttEnvInfo it fills.
        Call SetDefValue(0)

        Call SetDefToAddress()


        ' *************************************
        ' ****      件名の設定
        ' *************************************
        AcSubject.Text = psttTempRemInfo.Subject

        ' *************************************
        ' ****      本文ファイルの設定
        ' *************************************
        BodyFile.Text = psttTempRemInfo.BodyFile
        ' The edit button caption tells whether EKey_Click will create a new body file or open an
        ' existing one.
        If BodyFile.Text = "" Then
            EKey.Text = "作成(&E)"
        Else
            EKey.Text = "編集(&E)"
        End If

        ' Called after BodyFile is filled, because it enables KeitaiOpt based on BodyFile.Text.
        Call SetDefKeitaiOpt()

        ' *************************************
        ' ****      添付ファイルの設定
        ' *************************************
        AttachFile.Text = psttTempRemInfo.AttachFile


        ' *************************************
        ' ****     実行タイプの設定

        Call SetDefProTypeOpt()

        ' *************************************
        ' ****      土曜・日曜・祝日オプションの設定
        Call SetDefDateDOptType2()

        ' *************************************
        ' ****      実行時の動作　の設定
        ' *************************************
        Call SetDefRunType()


        ' *************************************
        ' ****      実行日時の設定
        Call SetDefDTP()

        ' *************************************
        ' ****      プレ実行の設定
        Call SetDefPreDayOpt()

        ' *************************************
        ' **** 項目ヘルプの設定
        strHelp = ""
        ' Help strings are registered per control; RequestPopupHelp looks them up by sender.
        With HLPCtl
            strHelp = "リマインダ送信に使用するアカウントを選択します。"
            .SetHelpString(AcLabel1, strHelp)
            .SetHelpString(AcountList, strHelp)

            strHelp = "リマインダを送信する宛先を指定します。"
            .SetHelpString(AcLabel3, strHelp)
            .SetHelpString(AddressList, strHelp)

            strHelp = "秀丸メールのアドレス帳を表示します。"
            .SetHelpString(AKey, strHelp)

            strHelp = "リマインダの件名を入力します。"
            .SetHelpString(AcLabel2, strHelp)
            .SetHelpString(AcSubject, strHelp)

            strHelp = "リマインダの本文用のテキストファイルを指定します。"
            .SetHelpString(BodyFile, strHelp)

            strHelp = "リマインダに添付するファイルを指定します。"
            .SetHelpString(AttachFile, strHelp)

            strHelp = "リマインダの本文用のテキストファイルを選択します。"
            .SetHelpString(CKey, strHelp)

            strHelp = "リマインダに添付するファイルを選択します。"
            .SetHelpString(Ckey2, strHelp)

            strHelp = "リマインダの本文用のテキストファイルをエディタで開きます。"
            .SetHelpString(EKey, strHelp)

            strHelp = "リマインダ実行時の動作を「送信する」「未送信フォルダに保存する」「編集" & _
                       "用に開く」の中から選択します。"
            .SetHelpString(RunTypeOpt, strHelp)

            strHelp = "リマインダの実行タイプを設定します。"
            .SetHelpString(ProTypeOpt, strHelp)

            strHelp = "リマインダを実行する日時を設定します。"
            .SetHelpString(DTP, strHelp)

            strHelp = "月の最終日に実行するように設定します。"
            .SetHelpString(DateDOptType, strHelp)

            strHelp = "週一実行の場合の実行間隔を指定します。"
            .SetHelpString(DateWOptType, strHelp)

            strHelp = "月一実行の場合の実行間隔を指定します。"
            .SetHelpString(DateMOptType, strHelp)

            strHelp = "ここのオプションをONにすると、自動折り返し部分に改行コードを入れずに送" & _
                       "信するようになります。"
            .SetHelpString(KeitaiOpt, strHelp)

            strHelp = "このオプションをONにすると、リマインダ実行予定日より数日前からリマインダ" & _
                       "の実行を行えます。"
            .SetHelpString(PreDayOpt, strHelp)

            strHelp = "リマインダ実行予定日の何日前からリマインダの実行を行うか指定します。"
            .SetHelpString(PreDay, strHelp)
        End With

        ' 追加：Ver.6.71
        pbolLoadFormFlg = False

        ' Auto-close presses OK on CloseTimer's tick. The dialog stays open if validation fails.
        If mbolAutoClose = True Then
            CloseTimer.Enabled = True
        End If

        ' Brings the dialog to the front once loading ends.
        Activate()

        Exit Sub


' Logs the error number and description with the prefix "RW:FL", clears Err and resumes at the
' statement after the one that failed.
LocalERR:
        pclsMF.InfoErrorLog("RW:FL=" & Err.Number & ":" & Err.Description)
        Err.Clear()
        Resume Next

    End Sub

    ''' <summary>
    ''' A control with a registered help string gets a popup, and the event is marked handled. Any
    ''' other control opens the MAKE topic in pstrHelpFilename.
    ''' </summary>
    Private Sub RequestPopupHelp(ByVal sender As Object, _
                                 ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        Dim strHelpTopic As String

        ' An empty string means no help was registered for this control.
        strHelpTopic = HLPCtl.GetHelpString(sender)
        If strHelpTopic <> "" Then
            Call pclsMF.ShowPopupHelp(sender, strHelpTopic)
            hlpevent.Handled = True
            Exit Sub
        End If
        ' Fallback for controls without a registered string.
        Call System.Windows.Forms.Help.ShowHelp(sender, _
                                                pstrHelpFilename, _
                                                HelpNavigator.Topic, _
                                                "/html/MAKE.html")
    End Sub


    ''' <summary>
    ''' Validates the fields in a fixed order and stops at the first problem, showing a message and
    ''' focusing the field. On success it computes the next run time into RunDate, which OkKey_Click
    ''' stores. RunDate is assigned only when True is returned.
    ''' </summary>
    Private Function CheckValue(ByRef RunDate As Date) As Boolean
        Dim ErrMsg As String = ""

        ' Account, address and subject are required; they are checked in that order, so only the
        ' first empty one is reported.
        If AcountList.Text = "" Then

            ErrMsg = "　使用する秀丸メールのアカウントが指定されていません。"
            ' [OK] ダイアログの表示
            MsgBox(ErrMsg, _
                   MsgBoxStyle.Critical, _
                   My.Application.Info.Title)

            AcountList.Focus()
            CheckValue = False

        ElseIf AddressList.Text = "" Then

            ErrMsg = "　リマインダの宛先が指定されていません。"
            MsgBox(ErrMsg, _
                   MsgBoxStyle.Critical, _
                   My.Application.Info.Title)

            AddressList.Focus()
            CheckValue = False

        ElseIf AcSubject.Text = "" Then

            ErrMsg = "　件名が指定されていません。"
            MsgBox(ErrMsg, _
                   MsgBoxStyle.Critical, _
                   My.Application.Info.Title)

            AcSubject.Focus()
            CheckValue = False

        Else

            ' From here on, the body and attachment checks may write or delete files before the
            ' run date is computed.
            Dim dateWorkC As Date = Nothing, dateBase As Date = Nothing
            Dim intCount As Integer = 0
            Dim intDOpt2 As Integer = 0

            If BodyFile.Text <> "" Then
                ' A body file that does not exist is accepted if it can be created. A one-line
                ' file is written, its existence checked, and the probe deleted again.
                If pclsFS.CheckFile(BodyFile.Text) = False Then
                    ' 存在しないファイルが指定されている場合は、仮作成して扱えるか確認する
                    pclsFS.TextFileWrite(BodyFile.Text, vbCrLf, False, clsFileSystem.FILEENCODETYPE.SHIFTJIS)

                    ' If the probe file still does not exist after writing, the path cannot be
                    ' used and the field is cleared.
                    If pclsFS.CheckFile(BodyFile.Text) = False Then
                        ErrMsg = "　指定された本文ファイルは" & My.Application.Info.Title & "では扱えない" & _
                                 "ファイルです。"
                        MsgBox(ErrMsg, _
                               MsgBoxStyle.Information, _
                               My.Application.Info.Title)

                        BodyFile.Text = ""
                        BodyFile.Focus()
                        Return False
                    End If

                    ' The probe is removed, so validation leaves no new file behind.
                    pclsFS.DeleteFile(BodyFile.Text, clsFileSystem.FILEDELETEMODE.NoMessage)


                    ' 既存のファイルが指定されている場合は、同じフォルダにファイルが作成できるか確認する
                Else
                    ' For an existing body file, writing hmreminder.tmp next to it tests whether
                    ' the folder can be written.
                    Dim strFolder As String = ""
                    Dim strTmpFile As String = ""

                    strFolder = pclsFS.GetFileInfo(BodyFile.Text, _
                                                   clsFileSystem.GFIII.FolderName)
                    ' An old probe left from an earlier run is deleted first, so the existence
                    ' check below tests this write.
                    strTmpFile = strFolder & "\hmreminder.tmp"

                    If pclsFS.CheckFile(strTmpFile) = True Then
                        pclsFS.DeleteFile(strTmpFile, clsFileSystem.FILEDELETEMODE.NoMessage)
                    End If
                    pclsFS.TextFileWrite(strTmpFile, vbCrLf, False, clsFileSystem.FILEENCODETYPE.SHIFTJIS)

                    If pclsFS.CheckFile(strFolder & "\hmreminder.tmp") = False Then
                        ErrMsg = "　指定された本文ファイルは" & My.Application.Info.Title & _
                                 "では扱えないファイルです。"
                        MsgBox(ErrMsg, MsgBoxStyle.Information, My.Application.Info.Title)
                        BodyFile.Text = ""
                        BodyFile.Focus()
                        Return False
                    End If

                    pclsFS.DeleteFile(strFolder & "\hmreminder.tmp", clsFileSystem.FILEDELETEMODE.NoMessage)
                End If
            End If


            ' ******************************************************************************
            ' **** 添付ファイル
            ' ******************************************************************************

            If AttachFile.Text <> "" Then
                ' Several attachments are separated by ";". Empty pieces, such as after a trailing
                ' ";", are skipped by the file_name <> "" test.
                If AttachFile.Text.Contains(";") Then
                    ' 複数添付ファイル指定
                    Dim Files() As String

                    ' Split keeps empty entries, which is why the loop below has to test for empty
                    ' names.
                    Files = Split(AttachFile.Text, ";")

                    For Each file_name As String In Files
                        ' Retry loops until the file exists or the user chooses otherwise. Abort
                        ' cancels validation, and Ignore accepts the missing file.
                        Do While file_name <> "" _
                           And pclsFS.CheckFile(file_name) = False
                            ErrMsg = "複数指定された添付ファイルの中に存在しないファイルがあります。" _
                                   & "ファイル = " & file_name
                            ' Any answer other than Abort or Ignore (that is, Retry) repeats the
                            ' existence check.
                            Select Case MsgBox(ErrMsg, _
                                               MsgBoxStyle.Critical + MsgBoxStyle.AbortRetryIgnore, _
                                               My.Application.Info.Title)
                                Case MsgBoxResult.Abort
                                    AttachFile.Focus()
                                    Return False
                                Case MsgBoxResult.Ignore
                                    Exit Do
                            End Select
                        Loop
                    Next
                Else
                    ' 単一添付ファイル指定
                    Do While pclsFS.CheckFile(AttachFile.Text) = False
                        ' Same Abort/Retry/Ignore handling for a single attachment path.
                        ErrMsg = "　指定された添付ファイルを見つけることができません。"
                        Select Case MsgBox(ErrMsg, _
                                           MsgBoxStyle.Critical + MsgBoxStyle.AbortRetryIgnore, _
                                           My.Application.Info.Title)
                            Case MsgBoxResult.Abort
                                AttachFile.Focus()
                                Return False
                            Case MsgBoxResult.Ignore
                                ' 何もしない
                                Exit Do
                        End Select
                    Loop
                End If
            End If

            ' ******************************************************************************
            ' ********    リマインダの実行日時
            ' ******************************************************************************

            If DateDOptType2.Checked = True Then
                ' The holiday flag is read here even if DateDOptType2 is disabled, unlike
                ' RefreshRunTime, which reads only enabled controls.
                intDOpt2 = 1
            Else
                intDOpt2 = 0
            End If

            ' Switches on the 0-based list index; MakeNextRunDate receives the 1-based type (index
            ' + 1).
            Select Case ProTypeOpt.SelectedIndex
                Case 0
                    dateWorkC = DTP.Value
                    ' *** 残時間不足の対応を行う
                    If 30 >= DateDiff(DateInterval.Second, Now, dateWorkC) Then
                        ' A one-time reminder needs more than 30 seconds of lead time; a run time
                        ' 25 seconds ahead is rejected.
                        ErrMsg = "　指定された日時は実行までの時間が短すぎて設定できません。" & vbCrLf
                        MsgBox(ErrMsg, MsgBoxStyle.Critical, My.Application.Info.Title)
                        ProTypeOpt.Focus()
                        Return False
                    End If
                Case 1
                    ' Weekly: today's date at DTP's time is the base, and the weekday and interval
                    ' decide the result.
                    dateBase = pclsMF.ParseDateTimeExact(Now.Year & "/" & Now.Month & "/" & _
                                                         Now.Day & " " & DTP.Value.Hour & ":" & _
                                                         DTP.Value.Minute & ":00")
                    dateWorkC = MakeNextRunDate(ProTypeOpt.SelectedIndex + 1, DateWOpt.SelectedIndex + 1, DateWOptType.SelectedIndex, dateBase, intDOpt2)
                Case 2
                    ' Monthly: the DTP day is tried first and lowered by one day per failed parse,
                    ' up to five times. A 31st in February therefore tries 31, 30, 29 and lands on
                    ' the 28th. The month is the current one for the first interval, otherwise
                    ' DTP's month.
                    On Error Resume Next

                    intCount = 0
                    ' Resume Next turns a failed parse into an Err value, which the loop uses to
                    ' decide whether to try the day before.
                    Do
                        If DateMOptType.SelectedIndex = 0 Then

                            dateBase = pclsMF.ParseDateTimeExact(Now.Year & "/" & Now.Month & "/" & _
                                                                 (DTP.Value.Day - intCount) & " " & DTP.Value.Hour & ":" & _
                                                                 DTP.Value.Minute & ":00")
                        Else
                            dateBase = pclsMF.ParseDateTimeExact(Now.Year & "/" & DTP.Value.Month & "/" & _
                                                                 (DTP.Value.Day - intCount) & " " & DTP.Value.Hour & ":" & _
                                                                 DTP.Value.Minute & ":00")
                        End If

                        If Err.Number = 0 Then
                            Exit Do
                        Else
                            Err.Clear()
                            intCount = intCount + 1
                        End If
                    Loop Until intCount > 5

                    ' Restores normal exception handling for the rest of the method.
                    On Error GoTo 0

                    ' The month-end flag goes to MakeNextRunDate as its second argument (1 = last
                    ' day of the month).
                    If DateDOptType.Checked = True Then
                        dateWorkC = MakeNextRunDate(ProTypeOpt.SelectedIndex + 1, 1, DateMOptType.SelectedIndex + 1, dateBase, intDOpt2)
                    Else
                        dateWorkC = MakeNextRunDate(ProTypeOpt.SelectedIndex + 1, 0, DateMOptType.SelectedIndex + 1, dateBase, intDOpt2)

                    End If
                Case 3
                    ' Yearly: this year's date with DTP's month and day.
                    dateBase = pclsMF.ParseDateTimeExact(Now.Year & "/" & DTP.Value.Month & "/" & _
                                                 DTP.Value.Day & " " & DTP.Value.Hour & ":" & _
                                                 DTP.Value.Minute & ":00")
                    dateWorkC = MakeNextRunDate(ProTypeOpt.SelectedIndex + 1, 0, 0, dateBase, intDOpt2)
                Case 4
                    ' Daily: today at DTP's time.
                    dateBase = pclsMF.ParseDateTimeExact(Now.Year & "/" & Now.Month & "/" & _
                                         Now.Day & " " & DTP.Value.Hour & ":" & _
                                         DTP.Value.Minute & ":00")
                    dateWorkC = MakeNextRunDate(ProTypeOpt.SelectedIndex + 1, 0, 0, dateBase, intDOpt2)
                Case Else
                    ' Any other index gets the same 30-second lead-time rule as a one-time
                    ' reminder.
                    dateWorkC = DTP.Value
                    ' *** 残時間不足の対応を行う
                    If 30 >= DateDiff(DateInterval.Second, Now, dateWorkC) Then
                        ErrMsg = "　指定された日時は実行までの時間が短すぎて設定できません。" & vbCrLf
                        MsgBox(ErrMsg, MsgBoxStyle.Critical, My.Application.Info.Title)
                        ProTypeOpt.Focus()
                        Return False
                    End If
            End Select

            ' *** 2010.11.15 追加
            If 1 = psttEnvInfo.RunDateOpt Then
                ' 実行時間の範囲オプションが選択されている？。
                If False = CheckRunDate(dateWorkC) Then
                    ' 処理対象の時間が範囲ないかを確認
                    ErrMsg = "　指定されたリマインダの実行時間に秀丸リマインダが"
                    ' With the running-hours option on, a run time that CheckRunDate rejects
                    ' produces a warning showing the configured start and end times.
                    ErrMsg = ErrMsg & "起動されていない可能性があります。" & vbCrLf & vbCrLf
                    ErrMsg = ErrMsg & "　設定されている起動時間：" & Format(psttEnvInfo.RunDateStartH, "00") & ":" & Format(psttEnvInfo.RunDateStartN, "00")
                    ErrMsg = ErrMsg & "～" & Format(psttEnvInfo.RunDateEndH, "00") & ":" & Format(psttEnvInfo.RunDateEndN, "00") & vbCrLf & vbCrLf
                    ErrMsg = ErrMsg & "　無視してリマインダを設定しますか？" & vbCrLf & vbCrLf
                    ErrMsg = ErrMsg & "　「はい」をクリックすると無視してリマインダを設定します。" & vbCrLf
                    ErrMsg = ErrMsg & "　「いいえ」をクリックするとリマインダ設定ダイアログに戻ります。" & vbCrLf

                    ' Yes keeps the date despite the warning; No returns to the dialog with
                    ' ProTypeOpt focused.
                    If MsgBoxResult.No = MsgBox(ErrMsg, MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, My.Application.Info.Title) Then
                        ProTypeOpt.Focus()
                        Return False
                    End If
                End If
            End If
            ' Only a fully validated run time is handed back to the caller.
            RunDate = dateWorkC
            Return True
        End If

    End Function

    ''' <summary>
    ''' Saves the reminder: it resolves any declined calendar change, validates through CheckValue,
    ''' builds the List record, writes the header, body and attachment entries, rewrites the address
    ''' history and closes the form.
    ''' </summary>
    Private Sub OkKey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkKey.Click
        Dim dateRunDate As Date = Nothing

        ' If the user declined a proposed date earlier, RefreshRunTime runs again in calendar
        ' mode, so the prompt appears once more before saving.
        If mbolCalendarChangeCanceled Then
            mbolCalendarChangeCanceled = False
            ' 変更許可が取れていない場合はここで同期処理を行う
            mbolCalendarChanging = True
            RefreshRunTime()
            mbolCalendarChanging = False
            ' Declining a second time aborts the save and leaves the dialog open.
            If mbolCalendarChangeCanceled Then
                Exit Sub
            End If
        End If

        Dim strBuffer As String = ""
        Dim strHeader As String = ""
        Dim strDateBuffer As String = ""
        Dim bolUnicode As Boolean = False


        ' ******************************************************************************
        ' ********    2.0で追加　記入項目に問題があれば設定をキャンセルする
        ' ******************************************************************************
        If CheckValue(dateRunDate) = False Then
            ' Validation has already shown its own message and focused the field.
            Return
        End If

        ' ******************************************************************************
        ' **** 添付ファイル名の文字コードチェック
        ' ******************************************************************************
        Dim AttachFileArray() As Byte

        ' Round-trip test: characters outside code page 932 do not survive encoding and decoding,
        ' so the decoded text differs from the original.
        If AttachFile.Text <> "" Then
            AttachFileArray = System.Text.Encoding.GetEncoding("shift_jis").GetBytes(AttachFile.Text)

            ' A mismatch blocks saving, because attachment names must be representable in
            ' Shift-JIS.
            If System.Text.Encoding.GetEncoding(932).GetString(AttachFileArray) <> AttachFile.Text Then
                MsgBox("添付ファイルのファイル名の中にShift-JIS範囲外のユニコード文字があります。秀丸リマインダの制限により、ユニコード文字を含む添付ファイルは指定できません。", _
                       MsgBoxStyle.Critical, _
                       My.Application.Info.Title)
                Exit Sub
            End If
        End If


        ' The ID is normally set by frmRemWin_Load; this covers the case where it is still empty.
        If pstrRemID = "" Then
            pstrRemID = pclsMF.Format2(Now, "yyyyMMddHHmmss")
        End If


        ' ******************************************************************************
        ' **** 基本情報
        ' ******************************************************************************
        ' *** アカウント
        strBuffer = strBuffer & pclsMF.ConvMacroEncode(AcountList.Text) & ","

        ' **** メールヘッダ / 件名
        strHeader = ""

        ' 宛先
        strHeader = "To: " & AddressList.Text & vbCrLf
        ' 件名
        strHeader = strHeader & "Subject: " & AcSubject.Text & vbCrLf
        ' The header built here is used twice: for the Unicode test below and as the content of
        ' the .hed file.
        strHeader = strHeader & "Content-Type: text/plain; charset=utf-8" & vbCrLf & vbCrLf

        ' If the header needs Unicode, address and subject are left empty in the record (",,").
        ' They are stored only in the UTF-8 .hed file written below.
        If CheckUnicode(strHeader) = True Then
            strBuffer = strBuffer & ",,"
            bolUnicode = True
        Else
            ' *** 宛先
            strBuffer = strBuffer & pclsMF.ConvMacroEncode(AddressList.Text) & ","
            ' *** 件名
            strBuffer = strBuffer & pclsMF.ConvMacroEncode(AcSubject.Text) & ","
            bolUnicode = False
        End If


        ' ******************************************************************************
        ' **** 実行時の動作
        ' ******************************************************************************
        strBuffer = strBuffer & CStr(RunTypeOpt.SelectedIndex + 1) & ","

        ' ******************************************************************************
        ' **** 実行タイプ
        ' ******************************************************************************
        strBuffer = strBuffer & CStr(ProTypeOpt.SelectedIndex + 1) & ","

        ' The record now continues with the type-specific schedule and the formatted next run
        ' time. A weekly reminder, for example, produces "<account>,<to>,<subject>,1,2,2/0
        ' 9:30,<next run>,0,0,0", followed by holiday, KeitaiOpt and PreDay fields.
        strDateBuffer = pclsMF.Format2(dateRunDate, "yyyy/MM/dd HH:mm:ss")

        Select Case ProTypeOpt.SelectedIndex
            ' A one-time schedule is stored as unpadded "y/M/d H:m" from DTP; SetDefDTP restores
            ' DTP from the next-run field instead.
            Case 0
                ' *** 実行時間の秒未満を０に置き換える
                ' **** ＤＴＰ
                strBuffer = strBuffer & DTP.Value.Year & "/" & _
                                        DTP.Value.Month & "/" & _
                                        DTP.Value.Day & " " & _
                                        DTP.Value.Hour & ":" & _
                                        DTP.Value.Minute & "," & _
                                        strDateBuffer
            ' Weekly "w/i H:M": weekday 1..7 (Sunday = 1) and the interval index. SetDefDTP reads
            ' characters 1 and 3, so a single-digit weekday and interval are assumed.
            Case 1
                ' ********************************
                ' **** 曜日実行のオプション
                strBuffer = strBuffer & CStr(DateWOpt.SelectedIndex + 1) & "/" & CStr(DateWOptType.SelectedIndex) & " " & _
                                         DTP.Value.Hour & ":" & DTP.Value.Minute & "," & _
                                        strDateBuffer
            ' Monthly "d/f/m H:M": day, month-end flag (1 or 0) and month interval (index + 1).
            ' SetDefDTP decodes the flag and interval from the slashes.
            Case 2
                ' ********************************
                ' **** 毎月実行のオプション
                '      2010.11　日付修正
                '      　実行間隔の設定が曜日強制の場合は日付データを固定１にする
                '      　毎月に指定日に実行　の場合は実行日付をそのまま使う
                If DateDOptType.Checked = True Then
                    ' The checked branch writes "1" as the flag, which SetDefDTP restores to
                    ' DateDOptType.Checked.
                    strBuffer = strBuffer & DTP.Value.Day & "/" & "1" & "/" & CStr(DateMOptType.SelectedIndex + 1) & " " & _
                                         DTP.Value.Hour & ":" & DTP.Value.Minute & "," & _
                                         strDateBuffer
                Else
                    strBuffer = strBuffer & DTP.Value.Day & "/" & "0" & "/" & CStr(DateMOptType.SelectedIndex + 1) & " " & _
                                         DTP.Value.Hour & ":" & DTP.Value.Minute & "," & _
                                         strDateBuffer
                End If

            ' Yearly "M/D H:M".
            Case 3
                ' ********************************
                ' **** 毎年フォールバック実行
                strBuffer = strBuffer & DTP.Value.Month & "/" & DTP.Value.Day & " " & _
                                         DTP.Value.Hour & ":" & DTP.Value.Minute & "," & _
                                         strDateBuffer
            ' Daily "H:M"; the date lives only in the next-run field.
            Case 4
                ' ********************************
                ' **** 毎日実行
                strBuffer = strBuffer & DTP.Value.Hour & ":" & DTP.Value.Minute & "," & _
                                        strDateBuffer
            Case Else
                ' ********************************
                ' **** その他
                strBuffer = strBuffer & DTP.Value.Year & "/" & _
                                         DTP.Value.Month & "/" & _
                                         DTP.Value.Day & " " & _
                                         DTP.Value.Hour & ":" & _
                                         DTP.Value.Minute & "," & _
                                        strDateBuffer
        End Select

        ' ********************************
        ' **** 各オプション設定項目
        If DateDOptType2.Enabled = True Then
            ' A disabled option is saved as 0 whatever its check state, matching RefreshRunTime,
            ' which also ignores disabled controls.
            If DateDOptType2.Checked = True Then
                strBuffer = strBuffer & ",1"
            Else
                strBuffer = strBuffer & ",0"
            End If
        Else
            strBuffer = strBuffer & ",0"
        End If

        If KeitaiOpt.Enabled = True Then
            If KeitaiOpt.Checked = True Then
                strBuffer = strBuffer & ",1"
            Else
                strBuffer = strBuffer & ",0"
            End If
        Else
            strBuffer = strBuffer & ",0"
        End If

        If PreDayOpt.Enabled = True Then
            If PreDayOpt.CheckState = CheckState.Checked Then

                ' The PreDay field is the index plus 1, so index 2 is stored as 3 and 0 means off;
                ' SetDefPreDayOpt reverses this.
                strBuffer = strBuffer & "," & PreDay.SelectedIndex + 1
            Else
                strBuffer = strBuffer & ",0"
            End If
        Else
            strBuffer = strBuffer & ",0"
        End If


        '******************************************************************************

        pclsREG.SetINIValue("List", pstrRemID, strBuffer, pstrRemFilename, True)

        ' ******************************************************************************
        ' **** メールヘッダの保存
        ' ******************************************************************************
        If bolUnicode = True Then

            Dim strFilename As String

            ' The header file sits in pstrDataFolder under the reminder ID; any old file is
            ' deleted before the UTF-8 text is written.
            strFilename = pstrDataFolder & "\" & pstrRemID & ".hed"

            If pclsFS.CheckFile(strFilename) Then
                pclsFS.DeleteFile(strFilename, clsFileSystem.FILEDELETEMODE.NoMessage)
            End If

            pclsFS.TextFileWrite(strFilename, strHeader, False, clsFileSystem.FILEENCODETYPE.UTF8)
        End If

        If BodyFile.Text <> "" Then
            ' Passing Nothing in the Else branch clears a body entry left from an earlier save of
            ' the same ID.
            pclsREG.SetINIValue("BodyFileList", pstrRemID, BodyFile.Text, pstrRemFilename, True)
        Else
            pclsREG.SetINIValue("BodyFileList", pstrRemID, Nothing, pstrRemFilename, True)
        End If

        If AttachFile.Text <> "" Then
            ' Same pattern for attachments; the ";"-separated list is stored as one value.
            pclsREG.SetINIValue("AttachFileList", pstrRemID, AttachFile.Text, pstrRemFilename, True)
        Else
            pclsREG.SetINIValue("AttachFileList", pstrRemID, Nothing, pstrRemFilename, True)
        End If

        ' *********************************
        ' **** 宛先の保存
        pclsREG.SetINIValue("To", Nothing, Nothing, pstrRemFilename, False)

        ' The "To" section is cleared just above, and the address history is then rebuilt as a
        ' file.
        Dim strToBuffer As String = ""
        Dim lngCount As Integer = 0
        Dim strWork As String = ""
        strToBuffer = strToBuffer & AddressList.Text
        strWork = strToBuffer & vbCrLf

        ' The chosen address goes first, followed by the other list entries that do not exactly
        ' equal it. For example, list [b, a, c] with a chosen becomes a, b, c.
        For lngCount = 0 To AddressList.Items.Count - 1
            If strToBuffer <> AddressList.Items.Item(lngCount) Then
                strWork = strWork & AddressList.Items.Item(lngCount) & vbCrLf
            End If
        Next

        ' The history file is replaced as a whole in UTF-8; GetToAddressList reads it on the next
        ' load.
        Call pclsFS.DeleteFile(pstrHistoryFilename, clsFileSystem.FILEDELETEMODE.NoMessage)
        Call pclsFS.TextFileWrite(pstrHistoryFilename, strWork, False, clsFileSystem.FILEENCODETYPE.UTF8)

        ' For a macro launch, this signals that a reminder was created; CancelKey_Click sets it
        ' False instead.
        If pbolHMMMakeReminderFlg = True Then
            pbolMakeReminderFlg = True
        End If

        ' Closing raises frmRemWin_FormClosed, which clears the one-time settings.
        Close()


    End Sub

    ''' <summary>
    ''' Selects all the text in DateWOpt.
    ''' </summary>
    Private Sub DateWOpt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        DateWOpt.Select(0, Len(DateWOpt.Text))
    End Sub

    ' *************************************************************
    ' **** 宛先入力キー(アドレス帳)をクリック時の動作
    ' *************************************************************
    Private Sub AKey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AKey.Click
        ' ******************************************************************************
        ' **** 秀丸メール起動時に引数付きでアドレス帳を参照されると、秀丸メール上に
        ' **** 同じウィンドウハンドルのウィンドウを複数開いてしまう障害があり、対策を
        ' **** 行うと仕様がやまほど変わってしまうため、Ver.6.5以前と以降で動作を分け
        ' **** るようにする・
        '****          2010/10/01
        ' ******************************************************************************

        Dim strFilename As String = ""
        ' ** 5210　が切り替えバージョン
        Dim lngVer As Integer = 0
        Dim dateHMM52 As Date = "2009/08/10 13:00:00"
        Dim dateUpdate As Date = Nothing
        ' The external program's path is built from its folder and executable name; if it is
        ' missing, the version is treated as 0 and the older dialog path is taken.
        strFilename = psttTKInfo.AppDir & "\" & pclsTK.ExecFilename
        ' Version and last-write time are read only when the file exists, because both decide
        ' which address-book path runs.
        If pclsFS.CheckFile(strFilename) Then
            lngVer = pclsTK.VersionInt()
            dateUpdate = pclsFS.GetFileInfo(strFilename,
                                         clsFileSystem.GFIII.LastWriteTime)
        Else
            lngVer = 0
            dateUpdate = Nothing
        End If
        ' 秀丸メールのバージョンを表す数字がVer.6.50以上なら
        If 5210 <= lngVer Then
            ' 秀丸のEXEファイルバージョンが、（秀丸メールVer.5.21登録5日）以降であれば

            If DateDiff(DateInterval.Minute, dateHMM52, dateUpdate) > 0 Then

                ' === Ver.6.61 秀丸メールがVer.5.21 登録5日以降（このファイルを作った日付）であれば

                AddressBuffer.Text = ""
                ' The flag is set only around the ShellEx call, so frmRemWin_Activated pushes the
                ' address-book window forward during this window of time.
                pbolShowTKAddbookFlg = True

                ' The adrbooksel command gets AddressBuffer's handle as its target. The code reads
                ' AddressBuffer right after ShellEx returns, so the chosen address must be in it
                ' by then.
                pclsMF.ShellEx(strFilename, "adrbooksel " & AddressBuffer.Handle.ToString, MyFunction.SHEX.shexWSNormal, True, 0)

                pbolShowTKAddbookFlg = False


                ' An empty buffer means nothing was chosen, and the current address stays.
                If AddressBuffer.Text <> "" Then
                    AddressList.Text = AddressBuffer.Text

                End If
                ' Focus returns to the dialog after the external address book.
                Call Me.Activate()

            Else

                ' *** ********************************************************
                ' *** Ver.6.41以前の処理動作（宛先入力のテキストボックスに宛先を入力する動作）
                pstrAddAddressTargetFormName = "frmRemWin"
                ' pstrAddAddressTargetFormName tells frmAddBookWin which form to fill; it is
                ' cleared again after the modal dialog closes.
                My.Forms.frmAddBookWin.ShowDialog()
                ' Setting the My.Forms default instance to Nothing disposes it, so the next use
                ' creates a fresh address-book form.
                My.Forms.frmAddBookWin = Nothing

                pstrAddAddressTargetFormName = ""

            End If
        Else
            ' *****************************************************************
            ' **** (旧)Ver.6.4 向け処理
            pstrAddAddressTargetFormName = "frmRemWin"
            My.Forms.frmAddBookWin.ShowDialog()
            My.Forms.frmAddBookWin = Nothing

            pstrAddAddressTargetFormName = ""


        End If
    End Sub

    ' *************************************************************
    ' **** 編集キーをクリック時の動作
    ' *************************************************************
    Private Sub EKey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles EKey.Click

        ' Opens the body file for editing. It picks a path, creates a placeholder if needed,
        ' checks that the folder can be written, converts the file's encoding and then opens the
        ' in-app editor or the associated program. An untouched placeholder is removed after an
        ' in-app edit.
        Dim strBodyFileName As String = ""
        Dim strHeader As String = ""
        Dim bolUnicode As Boolean = False
        Dim encBodyFile As System.Text.Encoding = Nothing

        Dim strData1 As String = "", strData2 As String = ""
        Dim tmpFilename As String = ""

        strHeader = ""

        ' 宛先
        strHeader = "To: " & AddressList.Text & vbCrLf
        ' 件名
        strHeader = strHeader & "Subject: " & AcSubject.Text & vbCrLf

        ' Only To and Subject decide whether the body is kept as UTF-8 or Shift-JIS.
        bolUnicode = CheckUnicode(strHeader)

        ' *** 本文ファイルが指定されていない場合は、標準ファイル名をセットする
        If BodyFile.Text = "" Then
            ' Without a named file, the body goes to pstrDataFolder under the reminder ID with a
            ' .TXT extension.
            strBodyFileName = pstrDataFolder & "\" & pstrRemID & ".TXT"
        Else
            strBodyFileName = BodyFile.Text
        End If

        ' *** 一時作成ファイル
        tmpFilename = pstrTmpFolder & "\" & pstrRemID & ".tmp"

        ' *** 本文ファイルがまだ、作成されていない場合は仮作成する
        If pclsFS.CheckFile(strBodyFileName) = False Then
            ' The placeholder holds only a line break, written in the encoding chosen from the
            ' header.
            If bolUnicode = True Then
                pclsFS.TextFileWrite(strBodyFileName, vbCrLf, False, clsFileSystem.FILEENCODETYPE.UTF8)
            Else
                pclsFS.TextFileWrite(strBodyFileName, vbCrLf, False, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
            End If

            ' *** 本文ファイルの作成余地があるかを調べる
            If pclsFS.CheckFile(strBodyFileName) = False Then
                ' If the file still does not exist after writing, the path is unusable and editing
                ' stops.
                MsgBox("　指定のファイルは、" & My.Application.Info.Title & "では、" & _
                       "編集できないファイルです。", _
                       MsgBoxStyle.Information, _
                       My.Application.Info.Title)
                Exit Sub
            Else
                ' *** 仮作成したファイルの内容と日付を保持する
                mbolMakeBodyFileFlg = True
                ' The name, content and timestamp of the placeholder are recorded, so the cleanup
                ' below and CancelKey_Click can recognise it.
                mstrBodyFileName = strBodyFileName
                If bolUnicode = True Then
                    mstrBodyFileBuffer = pclsFS.TextFileReadAll(mstrBodyFileName, clsFileSystem.FILEENCODETYPE.UTF8)
                Else
                    mstrBodyFileBuffer = pclsFS.TextFileReadAll(mstrBodyFileName, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
                End If
                ' The timestamp complements the content check: a file saved with the same text
                ' still counts as edited.
                mdateBodyFileDate = pclsFS.GetFileInfo(mstrBodyFileName,
                                                      clsFileSystem.GFIII.LastWriteTime)
            End If
        Else
            ' For an existing file, writing hmreminder.tmp in its folder tests whether it can be
            ' written; the probe is deleted afterwards.
            Dim strFolder As String = ""
            strFolder = pclsFS.GetFileInfo(strBodyFileName, clsFileSystem.GFIII.FolderName)
            pclsFS.DeleteFile(strFolder & "\hmreminder.tmp", clsFileSystem.FILEDELETEMODE.NoMessage)

            pclsFS.TextFileWrite(strFolder & "\hmreminder.tmp", vbCrLf, False, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
            If pclsFS.CheckFile(strFolder & "\hmreminder.tmp") = False Then
                MsgBox("　指定のファイルは、" & My.Application.Info.Title & "では、" & _
                       "編集できないファイルです。", _
                       MsgBoxStyle.Information, _
                       My.Application.Info.Title)
                Exit Sub
            End If
            pclsFS.DeleteFile(strFolder & "\hmreminder.tmp", clsFileSystem.FILEDELETEMODE.NoMessage)
        End If

        ' *** 本文ファイルの文字コードを変換する
        encBodyFile = pclsFS.CheckFileCode(strBodyFileName)

        ' CheckFileCode returns Nothing when it cannot tell the encoding, and the file is then
        ' left untouched.
        If encBodyFile IsNot Nothing Then
            strData1 = My.Computer.FileSystem.ReadAllText(strBodyFileName, encBodyFile)
            If bolUnicode = True Then
                pclsFS.TextFileWrite(strBodyFileName, strData1, False, clsFileSystem.FILEENCODETYPE.UTF8)
            Else
                ' For Shift-JIS, the text goes through a temp file first. The body is rewritten
                ' only if the text survives the round trip unchanged, so files with characters
                ' outside Shift-JIS keep their original encoding.
                pclsFS.DeleteFile(tmpFilename, clsFileSystem.FILEDELETEMODE.NoMessage)
                pclsFS.TextFileWrite(tmpFilename, strData1, False, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
                strData2 = pclsFS.TextFileReadAll(tmpFilename, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
                ' Equal text means conversion loses nothing, so the body file is rewritten in
                ' Shift-JIS.
                If strData1 = strData2 Then
                    pclsFS.TextFileWrite(strBodyFileName, strData1, False, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
                End If
            End If
        End If

        ' The field now shows the path actually used, including the default .TXT path, which also
        ' switches EKey's caption through BodyFile_TextChanged.
        BodyFile.Text = strBodyFileName

        ' EditMode 0 edits modally inside the application. EditMode 1 hands the file to the
        ' associated program and returns at once, so the placeholder check below is skipped in
        ' that mode.
        Select Case psttEnvInfo.EditMode
            Case 0
                '** フォームは、ShowDialog()　が速い
                ' *** フォーム内にて作成
                frmEditWin.mbolUnicodeFlg = bolUnicode
                ' The editor receives the encoding choice and the file path through its fields
                ' before it is shown.
                frmEditWin.mstrEditFilename = BodyFile.Text

                ' 親フォームをアクティブ状態にしても制御が返ってこない問題の修正
                '   Ver6.53まではShow表示で行っていたが、Ver6.6よりShowDialogに変更
                '   ShowDialogでは、解放部分は書き込み終了時、解放後フォームは閉じます
                '   制御の復帰は画面変更時になります
                frmEditWin.ShowDialog()
            Case 1
                ' *** 関連付けられたエディタで本文ファイルを開く

                pclsMF.ShellEx(strBodyFileName, "", MyFunction.SHEX.shexWSNormal, False, 0)

                ' The associated program runs on its own, so a placeholder created here is left to
                ' CancelKey_Click or kept on OK.
                Exit Sub

        End Select


        ' 仮作成した本文ファイルが編集されなかった場合は削除する
        If mbolMakeBodyFileFlg = True Then
            ' After the modal edit, the placeholder is compared with its snapshot; the encoding
            ' used matches the one it was created with.
            Dim strBuffer As String = ""
            If bolUnicode = True Then
                strBuffer = pclsFS.TextFileReadAll(mstrBodyFileName, clsFileSystem.FILEENCODETYPE.UTF8)
            Else
                strBuffer = pclsFS.TextFileReadAll(mstrBodyFileName, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
            End If
            '
            If mstrBodyFileBuffer = strBuffer _
               AndAlso mdateBodyFileDate = pclsFS.GetFileInfo(mstrBodyFileName,
                                                         clsFileSystem.GFIII.LastWriteTime) Then
                ' Unchanged content and timestamp mean the user did not edit; the file is deleted
                ' and the field cleared, while mbolMakeBodyFileFlg stays True.
                pclsFS.DeleteFile(mstrBodyFileName, clsFileSystem.FILEDELETEMODE.NoMessage)
                BodyFile.Text = ""
            End If
        End If
    End Sub


    ' ************************************************************
    ' **** カレンダーの日付が変えられた時のイベント
    ' ************************************************************
    Private Sub MC_DateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.DateRangeEventArgs) Handles MC.DateChanged

        ' A failed parse leaves DTP unchanged instead of raising.
        On Error Resume Next

        ' The time of day is taken from DTP before it is overwritten, so a calendar pick changes
        ' only the date.
        Dim dateWorkC As Date = DTP.Value
        ' カレンダーからの変更中であることを示す
        mbolCalendarChanging = True
        ' Setting DTP raises DTP_ValueChanged and thus RefreshRunTime with mbolCalendarChanging
        ' True, which may ask the user to accept a different date.
        DTP.Value = pclsMF.ParseDateTimeExact(eventArgs.Start.Year & "/" & _
                               eventArgs.Start.Month & "/" & _
                               eventArgs.Start.Day & " " & _
                               dateWorkC.Hour & ":" & dateWorkC.Minute & ":00")

        mbolCalendarChanging = False

    End Sub

    ' *******************************************************
    ' **** プルダウンリストの選択肢が変わった時
    ' *******************************************************
    Private Sub ProTypeOpt_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProTypeOpt.DropDownClosed
        ' Closing the drop-down reapplies the enabling even when the selection did not change.
        Call ProTypeOpt_SelectionChangeCommitted(sender, e)
    End Sub

    ' *******************************************************
    ' **** プルダウンリストの選択肢が変わった時
    ' *******************************************************
    Private Sub ProTypeOpt_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProTypeOpt.SelectionChangeCommitted
        ' *****************************************************************************
        ' **** セレクトリストボックスの選択タイプによって
        ' **** オプションを切り替える
        ' *****************************************************************************


        DateDOptType.Enabled = True
        ' Every date control is first enabled and then disabled per type below. RefreshRunTime
        ' reads only enabled controls, so this decides which options affect the run date. PreDay
        ' is not re-enabled here; PreDayOpt_CheckedChanged handles that.
        Label1.Enabled = True

        DateWOpt.Enabled = True
        DateWOpt.BackColor = SystemColors.Window
        DateWOptType.Enabled = True
        MC.Enabled = True
        DateMOptTypeLabel.Enabled = True
        DateMOptType.Enabled = True
        DTP.Enabled = True
        PreDayOpt.Enabled = True


        ' These indices are one less than the type numbers used by RefreshRunTime, CheckValue and
        ' the saved record.
        Select Case ProTypeOpt.SelectedIndex

            ' MC and DTP stay enabled so the one-time date can be picked; all recurring options
            ' are disabled.
            Case 0
                ' **** 一度だけの実行
                ' *********************************************************
                ' **** 2.11 一度だけ実行設定は月一～年一の機能を選択不能にする
                ' *********************************************************

                Label1.Enabled = False
                DateWOpt.Enabled = False
                DateWOptType.Enabled = False
                DateWOpt.BackColor = SystemColors.Control
                DateDOptType.Enabled = False
                DateDOptType2.Enabled = False
                DateMOptTypeLabel.Enabled = False
                DateMOptType.Enabled = False


            ' DateDOptType2 is enabled here, but DateWOpt_TextChanged disables it again when a
            ' weekend day is shown.
            Case 1
                ' **** 週毎実行
                DateDOptType.Enabled = False
                ' Month-specific controls stay off for weekly runs.
                DateDOptType2.Enabled = True
                DateMOptTypeLabel.Enabled = False
                DateMOptType.Enabled = False


            Case 2
                ' **** 月毎実行
                Label1.Enabled = False
                DateWOpt.Enabled = False
                DateWOpt.BackColor = SystemColors.Control
                DateWOptType.Enabled = False
                DateDOptType2.Enabled = True

                DateMOptTypeLabel.Enabled = True
                DateMOptType.Enabled = True

            Case 3
                ' **** 年毎実行（フォールバック対応）
                Label1.Enabled = False
                DateWOpt.Enabled = False
                DateWOpt.BackColor = SystemColors.Control
                DateWOptType.Enabled = False
                DateDOptType.Enabled = False
                DateDOptType2.Enabled = True

                DateMOptTypeLabel.Enabled = False
                DateMOptType.Enabled = False

            ' Daily runs use neither weekday nor month options, and no pre-run either.
            Case 4
                ' **** 毎日実行
                Label1.Enabled = False
                DateWOpt.Enabled = False
                DateWOpt.BackColor = SystemColors.Control
                DateWOptType.Enabled = False
                DateDOptType.Enabled = False
                DateDOptType2.Enabled = True

                DateMOptTypeLabel.Enabled = False
                DateMOptType.Enabled = False

                ' *********************************************************
                ' **** 2.11 毎日実行では、プレ実行を不能とする
                ' **** v 2.11で旧実行方法は廃止
                ' *********************************************************
                PreDayOpt.Enabled = False
                ' PreDay is disabled directly, because unchecking PreDayOpt is not done here.
                PreDay.Enabled = False

            ' An unknown index disables every recurring option.
            Case Else
                DateDOptType.Enabled = False

                Label1.Enabled = False
                DateWOpt.Enabled = False
                DateWOpt.BackColor = SystemColors.Control
                DateWOptType.Enabled = False
                DateDOptType2.Enabled = False
                DateMOptTypeLabel.Enabled = False
                DateMOptType.Enabled = False
        End Select

    End Sub

    ' **************************************************************
    ' ****     本文ファイルに変更
    ' **************************************************************
    Private Sub BodyFile_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BodyFile.TextChanged
        ' *****************************************************************************
        ' **** ボタンの名称を切り替える
        If BodyFile.Text = "" Then
            ' Keeps KeitaiOpt's enabled state in line with SetDefKeitaiOpt; OkKey_Click saves 0
            ' while it is disabled.
            EKey.Text = "作成(&E)"
            KeitaiOpt.Enabled = False

        Else
            EKey.Text = "編集(&E)"
            KeitaiOpt.Enabled = True
        End If

    End Sub

    ' *************************************************************
    ' **** 本文ファイルキーをクリック時の動作
    ' *************************************************************
    Private Sub CKey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CKey.Click
        ' Only configures and opens OFD; the chosen file is handled in OFD_FileOk, which tells
        ' body and attachment selections apart by Title. The titles here must match its Case
        ' labels exactly.
        Dim strFilename As String = "", strFolder As String = "", strName As String = ""

        ' The current body path decides the starting folder and file name.
        strFilename = BodyFile.Text
        If strFilename <> "" Then
            ' *** 指定がある場合
            strFolder = pclsFS.GetFileInfo(strFilename, clsFileSystem.GFIII.FolderName)
            strName = pclsFS.GetFileInfo(strFilename, clsFileSystem.GFIII.Name)
            With OFD
                .Title = "本文ファイルの選択"
                .InitialDirectory = strFolder
                .FileName = strName
                .DefaultExt = "txt"
                .Filter = "Text files (*.txt)|*.txt"
                ' *** .CheckFileExists = TRUEの場合は、存在しないファイルは選択できない。
                .CheckFileExists = False
                .Multiselect = False

                .RestoreDirectory = True
                .ShowReadOnly = False

                ' Nonexistent names are allowed, so a new body file can be named; OFD_FileOk
                ' creates it.
                .ShowDialog()
            End With
        Else
            ' *** 指定がない場合
            With OFD
                .Title = "本文ファイルの選択"
                ' Without a current body file, browsing starts in pstrDataFolder.
                .InitialDirectory = pstrDataFolder
                .FileName = ""
                .DefaultExt = "txt"
                .Filter = "Text files (*.txt)|*.txt"
                ' *** .CheckFileExists = TRUEの場合は、存在しないファイルは選択できない。
                .CheckFileExists = False
                .Multiselect = False
                .RestoreDirectory = True
                .ShowReadOnly = False

                .ShowDialog()
            End With
        End If
    End Sub

    ' *************************************************************
    ' **** 添付ファイルキーをクリック時の動作
    ' *************************************************************
    Private Sub Ckey2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ckey2.Click

        ' Reset to Yes so an empty attachment field always uses the replace path in OFD_FileOk.
        mintAttachFileReplace = MsgBoxResult.Yes

        ' 既に添付ファイルが指定されている場合
        If AttachFile.Text <> "" Then
            ' Yes replaces the list, No appends to it, and Cancel ends without opening the dialog.
            mintAttachFileReplace = MsgBox("既に指定されてる添付ファイルを置き換えますか？" & vbCrLf & "[はい] = 置き換え" & vbCrLf & "[いいえ] = 追加", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, My.Application.Info.Title)

            If mintAttachFileReplace = MsgBoxResult.Cancel Then
                'キャンセル
                Exit Sub
            End If
        End If

        With OFD
            .Title = "添付ファイルの選択"
            .InitialDirectory = ""
            .FileName = ""

            ' Attachments can be of any type, and several may be picked at once.
            .Filter = "All files (*.*)|*.*"

            .Multiselect = True

            .RestoreDirectory = True
            .ShowReadOnly = False

            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' One handler serves both dialogs, distinguished by Title.
    ''' </summary>
    Private Sub OFD_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OFD.FileOk

        '処理内容：サブルーチン　ファイルＯＫ
        '関連項目：なし
        '抜けた条件：なし
        '備考：なし

        Dim strWork As String = ""
        Dim strAttach As String = ""

        ' Title is the only thing that tells the body selection from the attachment selection.
        Select Case OFD.Title
            Case "本文ファイルの選択"
                strWork = OFD.FileName
                ' A chosen body file that does not exist is created with one line break in
                ' Shift-JIS. This file is not tracked by mbolMakeBodyFileFlg, so CancelKey_Click
                ' does not delete it.
                If strWork <> "" Then
                    ' *** 1.65 ファイルが存在しない場合にファイルを仮作成する

                    If pclsFS.CheckFile(strWork) = False Then

                        ' **** 1.70 注意　ファイルのコピーを行うと、merの内容も含んだ状態でコピーされてしまう
                        '             ワーク領域無しで直接ファイルはコピーしないこと

                        pclsFS.TextFileWrite(strWork, vbCrLf, False, clsFileSystem.FILEENCODETYPE.SHIFTJIS)

                    End If
                End If
                ' Setting the field raises BodyFile_TextChanged, which updates EKey's caption and
                ' KeitaiOpt.
                BodyFile.Text = OFD.FileName
            Case "添付ファイルの選択"

                ' *** ファイルを追加操作している場合は、元のデータを保持
                If mintAttachFileReplace = MsgBoxResult.No And AttachFile.Text <> "" Then
                    ' In append mode the existing list is kept with a trailing ";", so names can
                    ' be matched as whole entries below.
                    strAttach = AttachFile.Text & ";"
                End If

                '複数ファイル選択時
                If OFD.FileNames.Length > 1 Then
                    ' For several picks, each name is searched case-insensitively. It is skipped
                    ' when found at position 1 or right after a ";". With strAttach "ab.txt;",
                    ' picking "b.txt" finds it at position 2 after "a", so it is still added.
                    Dim rval As Integer
                    '既に指定されているファイルは追加しない
                    For Each File_Name As String In OFD.FileNames
                        ' 検索
                        rval = InStr(strAttach, File_Name, Microsoft.VisualBasic.CompareMethod.Text)
                        ' InStr returns 0 for no match. Together with the check below, only names
                        ' that do not already start an entry are appended.
                        If rval <> 1 Then
                            ' 今回の添付ファイル中になく、途中でもないので、追加
                            If rval <= 1 OrElse Mid(strAttach, rval - 1, 1) <> ";" Then
                                ' 今回の追加添付リストの最後に追加
                                If strWork <> "" Then
                                    strWork = strWork + ";"
                                End If
                                strWork = strWork + File_Name
                            End If
                        End If
                    Next
                    strAttach = strAttach & strWork
                Else

                    Dim rval As Integer
                    ' A single pick searches for the name followed by ";", so an entry must end
                    ' where the name ends. In replace mode strAttach is empty, InStr returns 0,
                    ' and the file is added.
                    rval = InStr(strAttach, OFD.FileName & ";", Microsoft.VisualBasic.CompareMethod.Text)
                    If rval <> 1 Then
                        If rval <= 1 OrElse Mid(strAttach, rval - 1, 1) <> ";" Then
                            strAttach = strAttach & OFD.FileName
                        Else
                            ' The name is already an entry, and AttachFile stays as it was.
                            Exit Sub ' すでに含まれている
                        End If
                    Else
                        ' A match at position 1 means the first entry is this file, so nothing
                        ' changes.
                        Exit Sub '同じような名前が既にある→ファイルが同じではないか
                    End If

                End If
                ' Appended or replaced, the result becomes the new ";"-separated list.
                AttachFile.Text = strAttach
        End Select

    End Sub

    ' *************************************************************
    ' **** カレンダーコンポーネントが選択された時の動作
    ' *************************************************************
    Private Sub MC_GotFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MC.GotFocus
        ' The panel colour shows in the 4-pixel strip MCPanel has beyond MC, marking MC as
        ' focused.
        MCPanel.BackColor = System.Drawing.SystemColors.ActiveCaption
    End Sub

    ' *************************************************************
    ' **** カレンダーコンポーネントがフォーカスを失った時
    ' *************************************************************
    Private Sub MC_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MC.LostFocus
        ' Restores the normal panel colour when focus leaves MC.
        MCPanel.BackColor = System.Drawing.SystemColors.Control
    End Sub


    ' *************************************************************
    ' **** 毎月の間隔オプションが選択された時は、
    ' **** 実行時間の再計算を行う （★追記）
    ' *************************************************************
    Private Sub DateDOptType_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DateDOptType.CheckedChanged
        ' The enabling is reapplied before recalculating, because RefreshRunTime reads only
        ' enabled controls.
        Call ProTypeOpt_SelectionChangeCommitted(eventSender, eventArgs)
        ' **** 再計算
        Call RefreshRunTime()
    End Sub

    ' *************************************************************
    ' **** 毎週の曜日が選択された時は、
    ' **** 実行時間の再計算を行う （★追記）
    ' *************************************************************
    Private Sub DateWOpt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DateWOpt.TextChanged
        ' Compares the displayed weekday text with the Sunday and Saturday names; for those days
        ' DateDOptType2 is disabled, and RefreshRunTime then treats it as 0.
        Dim strBuffer As String = DateWOpt.Text
        Select Case strBuffer
            Case "日曜日", "土曜日"
                DateDOptType2.Enabled = False
            Case Else
                DateDOptType2.Enabled = True
        End Select

        ' Recalculates after the enabling change, so a newly disabled holiday flag no longer
        ' affects the date.
        Call RefreshRunTime()
    End Sub

    ' ******************************************************************
    ' **** キャンセルボタンがクリックされた時
    ' ******************************************************************
    Private Sub CancelKey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelKey.Click

        ' *** １.4になって、秀丸マクロから起動されたかどうかで
        ' *** テンポラリファイルの取扱が変わる
        If pbolHMMMakeReminderFlg = True Then
            '   ***  Makeを停止かのような宣言を行う
            pbolMakeReminderFlg = False
        End If

        ' *** テンポラリファイルを削除
        ' *** テンポラリファイル書き込み用フラグがTRUEの場合はテンポラリを削除する
        If mbolMakeBodyFileFlg = True Then
            ' Only a placeholder created by EKey_Click is deleted; a body file created through
            ' OFD_FileOk is left in place.
            mbolMakeBodyFileFlg = False
            ' The file may already be gone after EKey_Click removed an untouched placeholder; the
            ' name is cleared only when a file was deleted here.
            If pclsFS.CheckFile(mstrBodyFileName) Then
                pclsFS.DeleteFile(mstrBodyFileName, clsFileSystem.FILEDELETEMODE.NoMessage)
                mstrBodyFileName = ""
            End If
        End If

    End Sub

    ' *************************************************************
    ' **** プレ実行オプションの切り替え
    ' *************************************************************
    Private Sub PreDayOpt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreDayOpt.CheckedChanged
        ' PreDay can be changed only while PreDayOpt is checked; OkKey_Click also checks PreDayOpt
        ' before saving the PreDay value.
        If PreDayOpt.CheckState = CheckState.Checked Then
            PreDay.Enabled = True
        Else
            PreDay.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs for every DTP change, including those from SetDefDTP, MC_DateChanged and RefreshRunTime
    ''' itself. That nesting is why RefreshRunTime needs mbolCalendarRefreshing.
    ''' </summary>
    Private Sub DTP_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DTP.ValueChanged
        ' *** 1.20 DTPチェンジ再宣言

        ' 1.44オプション復活
        '       ＤＴＰにも再計算を行う
        Call RefreshRunTime()

        ' 1.20 DTPに変更があった場合、MCの日付を更新する
        MC.SetDate(DTP.Value)


    End Sub

    ' ********************************************************************************
    ' ********************************************************************************
    ' **** タイマー
    ' ********************************************************************************
    ' ********************************************************************************

    Private Sub CloseTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseTimer.Tick
        ' Disabled first, so the auto-close happens at most once.
        CloseTimer.Enabled = False

        ' Runs the full OK path; if validation fails, the dialog stays open with the error shown.
        Call OkKey_Click(Me, New System.EventArgs)

    End Sub

    ' **********************************************************
    ' **** 隔週実行選択後の時間再計算
    ' **********************************************************
    Private Sub DateWOptType_SelectedValueChanged(sender As Object, e As EventArgs) Handles DateWOptType.SelectedValueChanged
        ' A new interval can move the next weekly run date.
        Call RefreshRunTime()
    End Sub

    Private Sub DateDOptType2_CheckStateChanged(sender As Object, e As EventArgs) Handles DateDOptType2.CheckStateChanged
        ' Toggling the holiday option can move the next run date, so it is recalculated.
        Call RefreshRunTime()
    End Sub

    ''' <summary>
    ''' Opens the same MAKE topic in pstrHelpFilename that RequestPopupHelp uses as its fallback.
    ''' </summary>
    Private Sub HelpKey_Click(sender As Object, e As EventArgs) Handles HelpKey.Click
        System.Windows.Forms.Help.ShowHelp(sender, _
                                         pstrHelpFilename, _
                                         HelpNavigator.Topic, _
                                         "/html/MAKE.html")

    End Sub
End Class
