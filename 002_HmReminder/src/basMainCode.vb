' Starts the reminder program and holds the state and helpers its forms share. Main checks through
' pclsTK that the mail client and its home folder exist, picks the data folder, calls
' BackupINIFile, loads the Conf settings of hmreminder.ini into psttEnvInfo and then calls
' CheckRemInfo to validate the reminder list, so every path and option is set before any form
' runs. The other routines read or write that ini through pclsREG: GetRemList and SetRemData fill
' RemInfo arrays, CheckRemState and GetRemRunDate add per-reminder keys, and MakeNextRunDate,
' CheckRunDate and CheckSkip decide timing from psttEnvInfo and CheckHoliday.
Option Explicit On

Imports HmReminder.clsControl
Imports HmReminder.clsFileSystem
Imports HmReminder.RegistryHelper
Imports HmReminder.MyFunction
Imports FILEDELETEMODE = HmReminder.clsFileSystem.FILEDELETEMODE
Imports REGTOPKEY = HmReminder.RegistryHelper.REGTOPKEY

Module basMainCode

    ''' <summary>
    ''' Log lines waiting to be written. InfoLog adds each message here first and clears it only
    ''' after a successful append, so lines logged with an empty file name, or during a failed
    ''' write, go out with the next call that has a file.
    ''' </summary>
    Private pstrListBuf As String
    ''' <summary>
    ''' False until the first InfoLog call with a file name has removed the numbered log files; it
    ''' is set once and never reset in this module.
    ''' </summary>
    Private pbolLogInitFlg As Boolean

    ''' <summary>
    ''' Win32 entry points used across the program; window handles are passed as 32-bit Integer, and
    ''' the aliases ending in A call the ANSI versions, so GetWindowText fills an ANSI string
    ''' buffer.
    ''' </summary>
    Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function GetTickCount Lib "kernel32" Alias "GetTickCount" () As Integer
    Public Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
    Public Declare Function GetLastActivePopup Lib "user32" (ByVal hwndOwner As Integer) As Integer
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Public Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Public Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function ApiSetFocus Lib "user32" Alias "SetFocus" (ByVal hwnd As Integer) As Integer
    Public Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Public Declare Function GetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As Integer
    Public Declare Function GetNextWindow Lib "user32" Alias "GetWindow" (ByVal hwnd As Integer, ByVal wFlag As Integer) As Integer
    Public Declare Function GetDesktopWindow Lib "user32" () As Integer
    Public Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function FindWindowEx Lib "user32.dll" Alias "FindWindowExA" (ByVal hwndParent As Integer, ByVal hwndChildAfter As Integer, ByVal lpClassName As String, ByVal lpWindowName As String) As Integer
    Public Declare Function GetClassName Lib "user32.dll" Alias "GetClassNameA" (ByVal hWnd As Integer, ByVal lpClassName As Byte(), ByVal nMaxCount As Integer) As Integer
    ''' <summary>
    ''' EnumChildWindows calls the EnumChildProc delegate once for each child window of hWndParent
    ''' until the callback returns False.
    ''' </summary>
    Public Declare Function EnumChildWindows Lib "User32.dll" (ByVal hWndParent As Integer, ByVal Proc As EnumChildProc, ByVal lParam As Integer) As Boolean

    ''' <summary>
    ''' Shared helper instances created when the module is first used; Main and the routines below
    ''' call through them instead of creating their own.
    ''' </summary>
    Public pclsMF As New MyFunction                 'MyFunctionのインスタンス
    Public pclsCONTROL As New clsControl
    Public pclsREG As New RegistryHelper
    Public pclsFS As New clsFileSystem
    Public pclsTK As New clsTuruKame
    Public pclsSYS As New clsSystem

    Public Delegate Function EnumChildProc(ByVal hwnd As IntPtr, ByVal lParam As Integer) As Boolean

    'ユーザ定義型の宣言
    Public Structure TKInfo
        ''' <summary>
        ''' Mail client details gathered once in Main: AppDir without a trailing backslash, the home
        ''' folder, the account names (Main sizes AccountList to index 1000, so 1001 slots, before
        ''' GetAccountList is called) and the default account.
        ''' </summary>
        Dim AppDir As String                '秀丸メールのAppDirをセット
        Dim HomeDir As String               '秀丸メールのHomeDirをセット
        Dim AccountList() As String         '秀丸メールのアカウント一覧を配列にセット
        Dim DefAccount As String            '秀丸メールのデフォルトアカウントをセット
    End Structure
    ''' <summary>
    ''' Settings read from the Conf section in Main, already normalised there: OverDate is never
    ''' positive, IntervalTimer is in milliseconds between 10000 and 3600000, each Def* field is -1
    ''' or False when its stored value is missing or out of range, and font sizes end up between 5
    ''' and 50. In this module ExtraSkipOpt starts at 0 and only CheckRemInfo sets it to 1.
    ''' </summary>
    Public Structure EnvInfo
        Dim HotKeyOpt As Boolean              'ホットキー登録オプション 0=使わない 1=使う
        Dim MaskKeyCode As Integer          'マスクキー
        Dim KeyCode As Integer              'キーコード
        Dim MaskKeyCode2 As Integer         'スキップキーマスクキー
        Dim KeyCode2 As Integer             'スキップキーコード
        Dim OverDate As Integer             '実行時刻オーバフラグ
        Dim IntervalTimer As Integer        '実行チェック間隔
        Dim EditMode As Integer             '編集モードオプション 0=入れる 1=入れない
        Dim SkipOpt As Integer              '実行時刻を過ぎてリマインダオプション 0=まとめて実行 1=たまった情報を無視して実行
        Dim ExtraSkipOpt As Integer         '一時的に設定を変更
        Dim RunDateOpt As Integer           '実行する日時 0=常に実行 1=時間指定
        Dim RunDateStartH As Integer        '実行する日時（開始時刻）時
        Dim RunDateStartN As Integer        '実行する日時（開始時刻）分
        Dim RunDateEndH As Integer          '実行する日時（終了時刻）時
        Dim RunDateEndN As Integer          '実行する日時（終了時刻）分
        Dim PowerOpt As Boolean             'パワーモード有効フラグ
        Dim PowerModeOpt As Integer         'パワーモード選択肢（0=休止 1=スリープ）
        Dim ResumeTimeOpt As Integer        '回復後秀丸メール起動までの時間 秒単位
        Dim RetryTimeOpt As Integer         '秀丸メール実行中だったときのリトライまでの時間
        Dim DefAddressOpt As Boolean        '宛先省略時に使うデフォルト宛先
        Dim DefAddress As String            '宛先省略時に使うデフォルト宛先
        Dim SkipUnsentMail As Boolean       '送信エラーでサスペンドにはいるか
        Dim SendModeOpt As Boolean          '秀丸メール側が送信モードに対応しているか Ver5.36以降ならTrue
        Dim HMMOpt As Boolean               '秀丸マクロ連携が行われているか
        Dim ProType As Integer
        Dim RunType As Integer
        Dim DayType As Integer
        Dim TimeType As Integer
        Dim PreDay As Integer
        Dim DateDOptType2 As Boolean
        Dim KeitaiOpt As Boolean
        '50TK1000 メール追加ダイアログのフォント
        Dim RLFontName As String
        Dim RLFontSize As Integer
        Dim LOGFontName As String
        Dim LOGFontSize As Integer
        Dim BPFontName As String
        Dim BPFontSize As Integer
    End Structure
    ''' <summary>
    ''' Selects which header line GetUniHeader returns from a reminder's .hed file.
    ''' </summary>
    Public Enum HEADERID
        Address = 0
        Subject
    End Enum
    ''' <summary>
    ''' One reminder as parsed from a [List] entry of the form
    ''' ID=account,to,subject,runtype,datetype,rundate,nextrundate with up to three optional fields
    ''' after it. Options and dates stay the strings stored in the ini; Account, ToAddress and
    ''' Subject are decoded with ConvMacroDecode. BodyFile, AttachFile, PreRunDay and RemState come
    ''' from the BodyFileList, AttachFileList, RemRunDate and RemState sections, so one reminder
    ''' spans several sections keyed by RemID.
    ''' </summary>
    Public Structure RemInfo
        Dim RemID As String                 'リマインダID
        Dim Account As String                'アカウント
        Dim ToAddress As String             '宛先
        Dim Subject As String               '件名
        Dim RunType As String               '実行タイプ 1=送信 2=メール作成のみ 3=メール内容編集
        Dim DateType As String              '日付種類 1=一度だけ 2=毎週 3=毎月 4=毎年 5=毎日
        Dim RunDate As String               '日付オプション 実行日
        Dim NextRunDate As String           '次回実行日
        Dim BodyFile As String              '本文ファイルパス
        Dim AttachFile As String            '添付するファイル
        Dim DateType2 As String             '土日祝日オプション 0=そのまま実行 1=次の平日に繰り下げる
        Dim KeitaiOpt As String             '自動折り返しオプション 0=しない 1=する
        Dim PreDayOpt As String             '事前通知オプション
        Dim PreRunDay As DateTime           '事前通知を行った日時
        Dim RemState As Boolean             '状態
    End Structure
    ''' <summary>
    ''' The same fields as RemInfo without PreRunDay and RemState, the two values that come from
    ''' sections other than [List] and the file lists.
    ''' </summary>
    Public Structure TempRemInfo
        Dim RemID As String                 'リマインダID
        Dim Account As String                'アカウント
        Dim ToAddress As String             '宛先
        Dim Subject As String               '件名
        Dim RunType As String               '実行タイプ 1=送信 2=メール作成のみ 3=メール内容編集
        Dim DateType As String              '日付種類 1=一度だけ 2=毎週 3=毎月 4=毎年 5=毎日
        Dim RunDate As String               '日付オプション 実行日
        Dim NextRunDate As String           '次回実行日
        Dim BodyFile As String              '本文ファイルパス
        Dim AttachFile As String            '添付するファイル
        Dim DateType2 As String             '土日祝日オプション 0=そのまま実行 1=次の平日に繰り下げる
        Dim KeitaiOpt As String             '自動折り返しオプション 0=しない 1=する
        Dim PreDayOpt As String             '事前通知オプション
    End Structure
    Public psttTKInfo As TKInfo
    Public psttEnvInfo As EnvInfo
    Public psttTempRemInfo As TempRemInfo
    ''' <summary>
    ''' Loaded reminders, indexed 0 to ALLREMCOUNT (2001 slots); the first slot whose RemID is empty
    ''' marks the end of the list, as CheckRemInfo leaves it.
    ''' </summary>
    Public psttRemInfo(ALLREMCOUNT) As RemInfo
    Public pintHotKeyID As Integer = 0
    Public pintHotKeyID2 As Integer = 0
    Public pstrRemID As String
    Public pstrRemFilename As String
    Public pintNetworkInfo As Integer = -1
    Public pdateRunRem As Date = Nothing
    Public pstrRunRemID As String = ""
    Public pdateSetTimeDate As Date = Nothing
    Public pdateResumeTimeDate As Date = Nothing
    Public pdateRemFileDate As Date
    Public pbolSuspendFlg As Boolean = False
    Public pbolEndInfoDialogResult As Boolean = False
    Public pstrEndInfoDialogMessage As String = ""
    Public pstrAddAddressTargetFormName As String = ""

    Public Const HMM_MAKEREMINDER As Integer = 1044
    Public Const HMM_GETVERSION As Integer = 1045

    Public pstrLogFilename As String
    Public pintActiveWindowHandle As Integer = 0
    Public pbolHMMMakeReminderFlg As Boolean = False
    Public pbolMakeReminderFlg As Boolean = False
    Public pstrHMMBodyFilename As String = ""
    Public pintHMMHandle As Integer = 0
    Public pintHMMMsgNo As Integer = 0
    Public pintRemWinShowMode As Integer = 0
    Public pintFGWHandle As Integer = 0
    Public pbolShowMenuFlg As Boolean = False
    Public pintFGWHandlePre As Integer = 0
    Public pstrBLWFilename As String = ""
    Public pbolLeftButtonFlg As Boolean = False
    Public pbolDataFileChangesFlg As Boolean = False
    Public pobjMutex As Threading.Mutex = Nothing
    Public pbolShowTKAddbookFlg As Boolean = False
    ''' <summary>
    ''' Upper bound for every reminder list in this module: arrays are declared with it as their
    ''' last index and the scans stop no later than index ALLREMCOUNT - 1.
    ''' </summary>
    Public Const ALLREMCOUNT As Integer = 2000
    ''' <summary>
    ''' Registry paths under HKEY_CURRENT_USER; Main keeps the DataFolder value under
    ''' REGKEY_HMREMINDER_CONF.
    ''' </summary>
    Public Const REGKEY_SOFTWARE As String = "Software"
    Public Const REGKEY_EVDEZA As String = REGKEY_SOFTWARE & "\Evdeza"
    Public Const REGKEY_TURUKAME As String = REGKEY_EVDEZA & "\TuruKame"
    Public Const REGKEY_TURUKAME_CONF As String = REGKEY_TURUKAME & "\Config"
    Public Const REGKEY_HMREMINDER As String = REGKEY_EVDEZA & "\HmReminder"
    Public Const REGKEY_HMREMINDER_CONF As String = REGKEY_HMREMINDER & "\Conf"

    Public pbolDebugFlg As Boolean                    'デバッグフラグ
    Public pbolBetaFlg As Boolean                     'ベータ版フラグ
    Public pstrBetaString As String                   'ベータ版用文字列

    ''' <summary>
    ''' Standard Win32 message numbers: WM_HOTKEY arrives for a registered hot key, WM_CLOSE asks a
    ''' window to close and WM_USER is the first number free for private messages.
    ''' </summary>
    Public Const WM_HOTKEY As Integer = &H312

    Public Const WM_CLOSE As Integer = &H10
    Public Const WM_USER As Integer = &H400

    ''' <summary>
    ''' WM_POWERBROADCAST carries one of the PBT_ codes in wParam; BROADCAST_QUERY_DENY is the
    ''' standard reply that refuses a suspend query.
    ''' </summary>
    Public Const WM_POWERBROADCAST As Integer = &H218
    Public Const PBT_APMQUERYSUSPEND As Integer = &H0
    Public Const BROADCAST_QUERY_DENY As Integer = &H424D5144
    Public Const PBT_APMSUSPEND As Integer = &H4

    Public Const PBT_APMSTANDBY As Integer = &H5

    Public Const PBT_APMRESUMEAUTOMATIC As Integer = &H12

    Public Const PBT_APMRESUMESUSPEND As Integer = &H7

    Public pstrTKRemID As String
    Public pintDefMargin As Integer
    Public pintDefMarginH As Integer
    Public pintDefMarginW As Integer
    Public pintDefButtonHeight As Integer
    Public pintMinButtonWidth As Integer
    Public pintSTime As Integer

    Public pstrHelpFilename As String
    Public pstrDataFolder As String
    Public Const WM_LBUTTONDOWN As Integer = &H201
    Public pbolIconMouseFlg As Boolean
    Public pbolShowDlgFlg As Boolean

    Public pstrTmpFolder As String

    Public pstrHistoryFilename As String            '宛先情報を記録するファイル名
    Public pstrErrorFilename As String
    Public pstrHolidayFilename As String            '休日情報ファイル名
    Public pbolLoadFormFlg As Boolean

    ''' <summary>
    ''' Startup sequence. Each missing prerequisite (install path, executable name, home folder or
    ''' its folder on disk) shows a message and ends the program with End, so nothing below runs
    ''' without them. The remaining steps keep a fixed order: data folder and file names, ini
    ''' backup, first log line, accounts, layout metrics, then the Conf values and the reminder
    ''' check.
    ''' </summary>
    Sub Main()
        Dim lngBuf As Integer
        Dim strBuf As String
        ReDim psttTKInfo.AccountList(1000)

        '-------------------------------------------------------------'
        '------------- 秀丸メール本体に関する情報の取得 --------------'
        '-------------------------------------------------------------'
        psttTKInfo.AppDir = pclsTK.AppPath()
        If "" = psttTKInfo.AppDir Then
            MsgBox("　秀丸メールがインストールされていません。" & vbNewLine & vbNewLine & "　秀丸リマインダの動作には、Ver5.08以上の秀丸メールが必要です。", vbInformation + vbOKOnly, My.Application.Info.Title)
            End
        End If
        ' AppDir is kept without a trailing backslash because names such as Holiday.txt are
        ' appended below with their own backslash.
        If "\" = Right(psttTKInfo.AppDir, 1) Then
            psttTKInfo.AppDir = Left(psttTKInfo.AppDir, Len(psttTKInfo.AppDir) - 1)
        End If
        If "" = pclsTK.ExecFilename Then
            MsgBox("　秀丸メールがインストールされていません。" & vbNewLine & vbNewLine & "　秀丸リマインダの動作には、Ver5.08以上の秀丸メールが必要です。", vbInformation + vbOKOnly, My.Application.Info.Title)
            End
        End If
        psttTKInfo.HomeDir = pclsTK.HomeDir
        If psttTKInfo.HomeDir = "" Then
            MsgBox("　秀丸メールのホームディレクトリが取得できませんでした。" & vbNewLine & vbNewLine & "　秀丸リマインダの動作には、Ver5.08以上の秀丸メールが必要です。", vbInformation + vbOKOnly, My.Application.Info.Title)
            End
        ElseIf Not (pclsFS.CheckFolder(psttTKInfo.HomeDir)) Then
            MsgBox("" & _
                "　秀丸メールのホームディレクトリとして指定されている" & vbNewLine & vbNewLine & _
                "「" & psttTKInfo.HomeDir & "」" & vbNewLine & vbNewLine & _
                "を見つけることができませんでした。" & vbNewLine & vbNewLine & _
                "　秀丸リマインダの動作には、Ver5.08以上の秀丸メールが必要です。" & _
                "", vbInformation + vbOKOnly, My.Application.Info.Title)
            End
        End If

        '-------------------------------------------------------------'
        '------------------- INIファイルの取得 -----------------------'
        '-------------------------------------------------------------'
        '#####'データファイルの保存場所の確認'#####'
        strBuf = ""
        ' The DataFolder value decides where every data file lives. When it is empty, the folder
        ' beside the executable is used if it already holds hmreminder.ini, otherwise the per-user
        ' application data folder; the choice is written back, so later runs read it directly and
        ' skip this test.
        pclsREG.HKEY = REGTOPKEY.HKEY_CURRENT_USER
        pclsREG.SubKey = REGKEY_HMREMINDER_CONF
        pclsREG.GetValue("DataFolder", "", strBuf)
        If strBuf = "" Then
            '値がないなら、hmreminder.iniが存在しているほうにする
            If pclsFS.CheckFile(My.Application.Info.DirectoryPath & "\hmreminder.ini") Then
                strBuf = My.Application.Info.DirectoryPath
            Else
                strBuf = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Evdeza\HmReminder"
            End If
            pclsREG.HKEY = REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_HMREMINDER_CONF
            pclsREG.SetValue("DataFolder", strBuf)
        End If
        ' Creates the folder on first use so the ini, log, history and error files below can be
        ' written there.
        If pclsFS.CheckFolder(strBuf) = False Then
            pclsFS.CreateFolder(strBuf)
        End If
        ' Every data file name derives from pstrDataFolder; the holiday list is the only file
        ' taken from the mail client's AppDir.
        pstrDataFolder = strBuf
        pstrRemFilename = pstrDataFolder & "\hmreminder.ini"
        pstrLogFilename = pstrDataFolder & "\hmreminder.log"
        pstrHistoryFilename = pstrDataFolder & "\hmreminder.dat"
        pstrErrorFilename = pstrDataFolder & "\hmreminder.err"
        pstrHolidayFilename = psttTKInfo.AppDir & "\Holiday.txt"
        ' The backup is taken before CheckRemInfo further down can rewrite or delete entries, so
        ' it holds the ini as this run found it.
        BackupINIFile()
        pclsMF.ErrorFileName = pstrErrorFilename
        ' This first InfoLog call with a file name also deletes the numbered files hmreminder.000
        ' to hmreminder.999 beside the log.
        InfoLog("秀丸リマインダが起動されました。", pstrLogFilename)
        pclsTK.GetAccountList(psttTKInfo.AccountList)
        psttTKInfo.DefAccount = pclsTK.DefaultUser

        pstrHelpFilename = My.Application.Info.DirectoryPath & "\HmReminder.chm"
        pstrTmpFolder = pclsMF.GetTempPath(True)

        pintDefMargin = pclsCONTROL.FORMMARGIN
        pintDefMarginH = pclsCONTROL.FORMMARGIN_H
        pintDefMarginW = pclsCONTROL.FORMMARGIN_W

        pintDefButtonHeight = pclsCONTROL.BUTTONHEIGHT
        pintMinButtonWidth = pclsCONTROL.BUTTONWIDTH

        '#####'ホットキーモードの取得'#####'
        strBuf = ""
        ' HotKeyOpt stays False when the stored value is neither "0" nor "1", since the Select has
        ' no other branch and the structure field starts False.
        pclsREG.GetINIValue("Conf", "HotKeyOpt", "0", strBuf, pstrRemFilename)
        Select Case strBuf
            Case "0"
                psttEnvInfo.HotKeyOpt = False
            Case "1"
                psttEnvInfo.HotKeyOpt = True
        End Select
        '#####'マスクキーの取得'#####'
        strBuf = ""
        ' The defaults are mask 5 with Keys.R for the first hot key and mask 5 with Keys.N for the
        ' second; the stored values are taken as numbers with CInt.
        pclsREG.GetINIValue("Conf", "HotKeyMaskKeyCode", "5", strBuf, pstrRemFilename)
        psttEnvInfo.MaskKeyCode = CInt(strBuf)
        '#####'キーコードの取得'#####'
        strBuf = ""
        pclsREG.GetINIValue("Conf", "HotKeyKeyCode", CStr(Keys.R), strBuf, pstrRemFilename)
        psttEnvInfo.KeyCode = CInt(strBuf)
        '#####'マスクキーの取得'#####'
        strBuf = ""
        pclsREG.GetINIValue("Conf", "HotKeyMaskKeyCode2", "5", strBuf, pstrRemFilename)
        psttEnvInfo.MaskKeyCode2 = CInt(strBuf)
        '#####'キーコードの取得'#####'
        strBuf = ""
        pclsREG.GetINIValue("Conf", "HotKeyKeyCode2", CStr(Keys.N), strBuf, pstrRemFilename)
        psttEnvInfo.KeyCode2 = CInt(strBuf)
        '#####'実行時間オーバフラグの取得'#####'
        strBuf = ""
        ' OverDate is kept as a negative minute count for CheckSkip: a stored "15" becomes -15,
        ' "0" becomes the default -10, and "-5" stays -5.
        pclsREG.GetINIValue("Conf", "Minute", "-10", strBuf, pstrRemFilename)
        lngBuf = CInt(strBuf)
        If lngBuf = 0 Then
            lngBuf = -10
        ElseIf lngBuf > 0 Then
            lngBuf = 0 - lngBuf
        End If
        psttEnvInfo.OverDate = lngBuf


        '#####'Timerインターバルの取得'#####'
        pclsREG.GetINIValue("Conf", "Interval", "10", strBuf, pstrRemFilename)
        lngBuf = CInt(strBuf) * 1000
        If lngBuf < 10000 Then
            lngBuf = 10000
        ElseIf lngBuf > 3600000 Then
            lngBuf = 3600000
        End If
        psttEnvInfo.IntervalTimer = lngBuf
        psttEnvInfo.RunDateStartH = 0
        psttEnvInfo.RunDateStartN = 0
        psttEnvInfo.RunDateEndH = 0
        psttEnvInfo.RunDateEndN = 0
        ' The daily time window only applies when RunDateOpt is 1. Start and end are H:M strings
        ' split at the colon, so "9:30" gives hour 9 and minute 30. A start without a colon turns
        ' the option off; an end without one turns it off and also resets the start to 0:00.
        pclsREG.GetINIValue("Conf", "RunDateOpt", 0, psttEnvInfo.RunDateOpt, pstrRemFilename)
        If psttEnvInfo.RunDateOpt = 1 Then
            '#####'実行する時間帯の開始時刻の取得'#####'
            strBuf = ""
            pclsREG.GetINIValue("Conf", "RunDateStart", "0:0", strBuf, pstrRemFilename)
            lngBuf = InStr(1, strBuf, ":", CompareMethod.Text)
            If lngBuf <> 0 Then
                psttEnvInfo.RunDateStartH = CInt(Mid(strBuf, 1, lngBuf - 1))
                psttEnvInfo.RunDateStartN = CInt(Mid(strBuf, lngBuf + 1))

                '#####'実行する時間帯の終了時刻の取得'#####'
                strBuf = ""
                pclsREG.GetINIValue("Conf", "RunDateEnd", "0:0", strBuf, pstrRemFilename)
                lngBuf = InStr(1, strBuf, ":", CompareMethod.Text)
                If lngBuf <> 0 Then
                    psttEnvInfo.RunDateEndH = CInt(Mid(strBuf, 1, lngBuf - 1))
                    psttEnvInfo.RunDateEndN = CInt(Mid(strBuf, lngBuf + 1))
                Else
                    psttEnvInfo.RunDateOpt = 0
                    psttEnvInfo.RunDateStartH = 0
                    psttEnvInfo.RunDateStartN = 0
                End If
            Else
                psttEnvInfo.RunDateOpt = 0
            End If

        End If
        '#####'編集モードの取得'#####'
        strBuf = ""
        ' EditOpt, SkipOpt and PowerModeOpt are taken as numbers with CInt; SkipOpt 1 makes
        ' CheckSkip drop runs that are too far overdue.
        pclsREG.GetINIValue("Conf", "EditOpt", 0, strBuf, pstrRemFilename)
        psttEnvInfo.EditMode = CInt(strBuf)

        '#####'送信モードの取得'#####'
        strBuf = ""
        ' Send mode is on only when the ini holds "1" and the client's VersionInt is either 0 or
        ' at least 5360; any other version forces it off regardless of the ini.
        pclsREG.GetINIValue("Conf", "SendModeOpt", 0, strBuf, pstrRemFilename)
        If strBuf = "1" Then
            Dim lngVer As Integer = pclsTK.VersionInt
            If lngVer = 0 Then
                psttEnvInfo.SendModeOpt = True
            Else
                If 5360 <= lngVer Then
                    psttEnvInfo.SendModeOpt = True
                Else
                    psttEnvInfo.SendModeOpt = False
                End If
            End If
        Else
            psttEnvInfo.SendModeOpt = False
        End If

        '#####'実行時間を過ぎたときのリマインダのオプションの取得'#####'
        strBuf = ""
        pclsREG.GetINIValue("Conf", "SkipOpt", 0, strBuf, pstrRemFilename)
        psttEnvInfo.SkipOpt = CInt(strBuf)
        ' ExtraSkipOpt is reset before CheckRemInfo runs below, because that call may set it to 1
        ' from the user's answer; a reset placed after the call would discard that answer.
        psttEnvInfo.ExtraSkipOpt = 0
        '#####'未送信メールが残っている場合、以降の送信をチェックしないモードの取得'#####'
        strBuf = ""
        pclsREG.GetINIValue("Conf", "SkipUnsentMail", 0, strBuf, pstrRemFilename)
        If strBuf = "1" Then
            psttEnvInfo.SkipUnsentMail = True
        Else
            psttEnvInfo.SkipUnsentMail = False
        End If
        '#####'パワーモードオプションの取得'#####'
        strBuf = ""
        ' PowerOpt goes through CInt before CBool, so "0" is False and any other number, such as
        ' "1" or "2", is True.
        pclsREG.GetINIValue("Conf", "PowerOpt", 0, strBuf, pstrRemFilename)
        psttEnvInfo.PowerOpt = CBool(CInt(strBuf))

        strBuf = ""
        pclsREG.GetINIValue("Conf", "PowerModeOpt", 1, strBuf, pstrRemFilename)
        psttEnvInfo.PowerModeOpt = CInt(strBuf)

        strBuf = ""
        pclsREG.GetINIValue("Conf", "ResumeTimeOpt", 60, strBuf, pstrRemFilename)
        psttEnvInfo.ResumeTimeOpt = CInt(strBuf)
        ' RetryTimeOpt is fixed at 60 here and is not read from the ini.
        psttEnvInfo.RetryTimeOpt = 60
        '#####'デフォルト宛先の取得'#####'
        strBuf = ""
        pclsREG.GetINIValue("Conf", "DefAddressOpt", 0, strBuf, pstrRemFilename)
        If strBuf = "1" Then
            psttEnvInfo.DefAddressOpt = True
        Else
            psttEnvInfo.DefAddressOpt = False
        End If
        strBuf = ""
        pclsREG.GetINIValue("Conf", "DefAddress", "", strBuf, pstrRemFilename)
        psttEnvInfo.DefAddress = strBuf

        Dim strBuf3 As String
        Dim lngBuf3 As Integer
        '50TK1000 リマインダの設定内容を秀丸側の保存履歴に反映させる
        CheckRemInfo()
        strBuf3 = "Conf"
        strBuf = ""
        psttEnvInfo.HMMOpt = False
        If pclsREG.GetINIValue(strBuf3, "DefHMMOpt", "0", strBuf, pstrRemFilename) = True Then
            If strBuf = "1" Then
                psttEnvInfo.HMMOpt = True
            End If
        End If

        strBuf = ""
        ' Each Def* value falls back to -1, or False, and is accepted only inside its range:
        ' ProType 0 to 5, RunType 0 to 2, DayType 1 to 1000, TimeType 0 to 23, PreDay 0 to 3. Val
        ' reads leading digits, so "12abc" counts as 12 and "abc" as 0, which DayType then
        ' rejects.
        psttEnvInfo.ProType = -1
        If pclsREG.GetINIValue(strBuf3, "DefProType", "-1", strBuf, pstrRemFilename) = True Then
            lngBuf3 = CInt(Val(strBuf))
            Select Case lngBuf3
                Case 0 To 5
                    psttEnvInfo.ProType = lngBuf3
            End Select
        End If

        strBuf = ""
        psttEnvInfo.RunType = -1
        If pclsREG.GetINIValue(strBuf3, "DefRunType", "-1", strBuf, pstrRemFilename) = True Then
            lngBuf3 = CInt(Val(strBuf))
            Select Case lngBuf3
                Case 0 To 2
                    psttEnvInfo.RunType = lngBuf3
            End Select
        End If

        strBuf = ""
        psttEnvInfo.DayType = -1
        If pclsREG.GetINIValue(strBuf3, "DefDayType", "-1", strBuf, pstrRemFilename) = True Then
            lngBuf3 = CInt(Val(strBuf))
            Select Case lngBuf3
                Case 1 To 1000
                    psttEnvInfo.DayType = lngBuf3
            End Select
        End If

        strBuf = ""
        psttEnvInfo.TimeType = -1
        If pclsREG.GetINIValue(strBuf3, "DefTimeType", "-1", strBuf, pstrRemFilename) = True Then
            lngBuf3 = CInt(Val(strBuf))
            Select Case lngBuf3
                Case 0 To 23
                    psttEnvInfo.TimeType = lngBuf3
            End Select
        End If

        strBuf = ""
        psttEnvInfo.PreDay = -1
        If pclsREG.GetINIValue(strBuf3, "DefPreDay", "-1", strBuf, pstrRemFilename) = True Then
            lngBuf3 = CInt(Val(strBuf))
            Select Case lngBuf3
                Case 0 To 3
                    psttEnvInfo.PreDay = lngBuf3
            End Select
        End If

        strBuf = ""
        psttEnvInfo.DateDOptType2 = False
        If pclsREG.GetINIValue(strBuf3, "DefDateDOptType2", "0", strBuf, pstrRemFilename) = True Then
            If strBuf = "1" Then
                psttEnvInfo.DateDOptType2 = True
            End If
        End If

        strBuf = ""
        psttEnvInfo.KeitaiOpt = False
        If pclsREG.GetINIValue(strBuf3, "DefKeitaiOpt", "0", strBuf, pstrRemFilename) = True Then
            If strBuf = "1" Then
                psttEnvInfo.KeitaiOpt = True
            End If
        End If
        '50TK1000 メール追加ダイアログのフォント
        strBuf = ""
        ' Font names fall back to the MainWin font when the key is missing or stored empty. Sizes
        ' are clamped: a stored 3 becomes 6 and 60 becomes 49, while 5 and 50 are kept as they
        ' are.
        psttEnvInfo.RLFontName = MainWin.Font.Name
        If pclsREG.GetINIValue(strBuf3, "RLFontName", MainWin.Font.Name, strBuf, pstrRemFilename) = True Then
            psttEnvInfo.RLFontName = strBuf
            If psttEnvInfo.RLFontName = "" Then
                psttEnvInfo.RLFontName = MainWin.Font.Name
            End If
        End If
        strBuf = ""
        psttEnvInfo.RLFontSize = CInt(MainWin.Font.Size)
        If pclsREG.GetINIValue(strBuf3, "RLFontSize", MainWin.Font.Size, strBuf, pstrRemFilename) = True Then
            psttEnvInfo.RLFontSize = CInt(Val(strBuf))
            If psttEnvInfo.RLFontSize < 5 Then
                psttEnvInfo.RLFontSize = 6
            End If
            If psttEnvInfo.RLFontSize > 50 Then
                psttEnvInfo.RLFontSize = 49
            End If
        End If
        strBuf = ""
        psttEnvInfo.LOGFontName = MainWin.Font.Name
        If pclsREG.GetINIValue(strBuf3, "LogFontName", MainWin.Font.Name, strBuf, pstrRemFilename) = True Then
            psttEnvInfo.LOGFontName = strBuf
            If psttEnvInfo.LOGFontName = "" Then
                psttEnvInfo.LOGFontName = MainWin.Font.Name
            End If
        End If
        strBuf = ""
        psttEnvInfo.LOGFontSize = CInt(MainWin.Font.Size)
        If pclsREG.GetINIValue(strBuf3, "LOGFontSize", MainWin.Font.Size, strBuf, pstrRemFilename) = True Then
            psttEnvInfo.LOGFontSize = CInt(Val(strBuf))
            If psttEnvInfo.LOGFontSize < 5 Then
                psttEnvInfo.LOGFontSize = 6
            End If
            If psttEnvInfo.LOGFontSize > 50 Then
                psttEnvInfo.LOGFontSize = 49
            End If
        End If
        strBuf = ""
        psttEnvInfo.BPFontName = MainWin.Font.Name
        If pclsREG.GetINIValue(strBuf3, "BPFontName", MainWin.Font.Name, strBuf, pstrRemFilename) = True Then
            psttEnvInfo.BPFontName = strBuf
            If psttEnvInfo.BPFontName = "" Then
                psttEnvInfo.BPFontName = MainWin.Font.Name
            End If
        End If
        strBuf = ""
        psttEnvInfo.BPFontSize = CInt(MainWin.Font.Size)
        If pclsREG.GetINIValue(strBuf3, "BPFontSize", MainWin.Font.Size, strBuf, pstrRemFilename) = True Then
            psttEnvInfo.BPFontSize = CInt(Val(strBuf))
            If psttEnvInfo.BPFontSize < 5 Then
                psttEnvInfo.BPFontSize = 6
            End If
            If psttEnvInfo.BPFontSize > 50 Then
                psttEnvInfo.BPFontSize = 49
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps dated copies of hmreminder.ini named with the ini's last write time as a 14-digit
    ''' yyyyMMddHHmmss stamp, hmreminder&lt;stamp&gt;.ini, and prunes copies older than 30 days. On
    ''' Error Resume Next lets each failing step be passed over, so a missing ini or an unreadable
    ''' backup does not stop startup.
    ''' </summary>
    Public Sub BackupINIFile()
        On Error Resume Next
        Dim dateBuf As Date
        Dim strB As String
        Dim lngB As Integer
        Dim strnew As String
        Dim firstfilename As String
        dateBuf = CDate(pclsFS.GetFileInfo(pstrRemFilename, GFIII.LastWriteTime))
        strB = pclsMF.Format2(dateBuf, "yyyyMMddHHmmss")
        lngB = InStrRev(pstrRemFilename, ".")
        ' Mid up to the last dot drops the ini's extension, and the stamp is placed before a fresh
        ' ".ini", so the copy sits beside the original in the same folder.
        strnew = Mid(pstrRemFilename, 1, lngB - 1) & strB & ".ini"

        '秀丸メール7がインストールされると同時刻の更新時刻の
        'リマインダファイルバックアップが作成されるので、日付の比較を行う
        Dim strList() As String = Nothing
        Dim strF As String = ""
        Dim strF2 As String = ""
        Dim strFR As String
        Dim strER As String
        '最新の内容
        'バックアップファイルのタイムスタンプが変わった場合の対応
        If pclsFS.CheckFile(strnew) = False Then
            firstfilename = ""
            strFR = ""
            strER = ""
            strList = Nothing
            strList = pclsFS.GetFileList(pstrDataFolder, "hmreminder*.ini")

            For lngB = 0 To strList.Length - 1
                If strList(lngB) Is Nothing Then
                    Exit For
                ElseIf strList(lngB) = "" Then
                    Exit For
                End If
                strF = CStr(pclsFS.GetFileInfo(strList(lngB), GFIII.Name))
                ' Backups are recognised by name: the stamp begins at character 11, right after
                ' the ten letters of "hmreminder", and is 14 characters long, and the Like pattern
                ' requires it to start with "20". Stamps are compared as numbers, so the largest
                ' one is the newest backup.
                If strF Like "hmreminder20[0-9][0-9]*.ini" Then
                    strF2 = Mid(strF, 11, 14)
                    If strFR = "" Then
                        strFR = strF2
                        firstfilename = strList(lngB)
                    Else
                        If CLng(strFR) < CLng(strF2) Then
                            strFR = strF2
                            firstfilename = strList(lngB)
                        End If
                    End If
                End If
            Next
            ' With no stamped backup yet, or when the newest one no longer exists, the ini is
            ' copied without comparing contents.
            If firstfilename <> "" Then
                '一番新しいバックアップファイルと現在のファイルを比較する
                If pclsFS.CheckFile(firstfilename) Then
                    If pclsFS.CheckFile(pstrRemFilename) Then
                        strFR = pclsFS.TextFileReadAll(pstrRemFilename, FILEENCODETYPE.SHIFTJIS)
                    End If
                    strER = pclsFS.TextFileReadAll(firstfilename, FILEENCODETYPE.SHIFTJIS)
                    If strFR <> strER Then
                        My.Computer.FileSystem.CopyFile(pstrRemFilename, strnew, True)
                    End If
                Else
                    My.Computer.FileSystem.CopyFile(pstrRemFilename, strnew, True)
                End If
            Else
                My.Computer.FileSystem.CopyFile(pstrRemFilename, strnew, True)
            End If
        End If

        strList = Nothing
        strList = pclsFS.GetFileList(pstrDataFolder, "hmreminder*.ini")
        '古すぎる（とりあえず日）ファイルは削除する
        strB = pclsMF.Format2(DateAdd(DateInterval.Day, -30, Now), "yyyyMMddHHmmss")
        For lngB = 0 To strList.Length - 1
            If strList(lngB) Is Nothing Then
                Exit For
            ElseIf strList(lngB) = "" Then
                Exit For
            End If
            strF = CStr(pclsFS.GetFileInfo(strList(lngB), GFIII.Name))
            If strF Like "hmreminder20[0-9][0-9]*.ini" Then
                strF2 = Mid(strF, 11, 14)
                If CLng(strB) > CLng(strF2) Then
                    pclsFS.DeleteFile(strList(lngB), FILEDELETEMODE.NoMessage)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Tells whether a due run should be dropped instead of executed. It applies only when SkipOpt
    ''' or the one-off ExtraSkipOpt is 1; then a run date further in the past than OverDate minutes
    ''' is skipped. With OverDate -10, a run date 25 minutes ago gives -25 &lt; -10 and returns
    ''' True, one 5 minutes ago gives -5 and returns False.
    ''' </summary>
    Public Function CheckSkip(ByVal RunDate As Date) As Boolean
        If psttEnvInfo.SkipOpt = 1 Or psttEnvInfo.ExtraSkipOpt = 1 Then
            If CInt(DateDiff(DateInterval.Minute, Now, RunDate)) < psttEnvInfo.OverDate Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Parses the ID=fields strings produced by GetRemList into ArrRemList in order, without the
    ''' repairs CheckRemInfo makes. Entries with fewer than seven comma fields are left out and the
    ''' next valid one takes their slot. The first empty string stops the scan and writes an empty
    ''' RemID and NextRunDate as end marker; the scan also stops when lngCount reaches ALLREMCOUNT -
    ''' 1, and then no marker is written.
    ''' </summary>
    Public Function SetRemData(ByVal ArrBuf() As String, ByRef ArrRemList() As RemInfo, ByVal DlgFlg As Boolean) As Integer
        Dim lngCount As Integer
        Dim strBuf() As String
        Dim strTempID As String
        Dim lngFirst As Integer
        Dim lngRemCount As Integer

        lngCount = 0
        Dim strTemp As String
        lngFirst = 0
        lngRemCount = 0
        Do
            If lngCount = ALLREMCOUNT - 1 Then Exit Do
            If ArrBuf(lngCount) = "" Then
                ArrRemList(lngRemCount).RemID = ""
                ArrRemList(lngRemCount).NextRunDate = ""
                Exit Do
            End If

            strBuf = Nothing
            strTempID = ArrBuf(lngCount)
            ' The ID is the text before the first "=" and the rest is split on commas, so an entry
            ' "X=a,b,c,1,2,r,n" gives RemID "X" and seven fields beginning with "a".
            lngFirst = InStr(1, strTempID, "=")
            ArrRemList(lngRemCount).RemID = Mid(strTempID, 1, lngFirst - 1)
            strTempID = Mid(strTempID, lngFirst + 1)
            lngFirst = 0
            strBuf = Split(strTempID, ",")
            If strBuf.Length >= 7 Then
                With ArrRemList(lngRemCount)
                    .Account = pclsMF.ConvMacroDecode(strBuf(0))
                    .ToAddress = pclsMF.ConvMacroDecode(strBuf(1))
                    .Subject = pclsMF.ConvMacroDecode(strBuf(2))
                    .RunType = strBuf(3)
                    .DateType = strBuf(4)
                    .RunDate = strBuf(5)
                    .NextRunDate = strBuf(6)
                    ' Fields 8 to 10 are optional and default to "0", so a seven-field entry loads
                    ' with DateType2, KeitaiOpt and PreDayOpt all "0"; a PreDayOpt above 4 is
                    ' capped at 4.
                    If strBuf.Length > 7 Then
                        .DateType2 = strBuf(7)
                    Else
                        .DateType2 = "0"
                    End If
                    If strBuf.Length > 8 Then
                        .KeitaiOpt = strBuf(8)
                    Else
                        .KeitaiOpt = "0"
                    End If
                    '事前通知方法追加
                    If strBuf.Length > 9 Then
                        .PreDayOpt = strBuf(9)
                    Else
                        .PreDayOpt = "0"
                    End If
                    '前の事前通知場所から移動してきました。
                    If CInt(.PreDayOpt) > 4 Then
                        .PreDayOpt = "4"
                    End If
                    strTempID = ""
                    pclsREG.GetINIValue("BodyFileList", .RemID, "", strTempID, pstrRemFilename)
                    .BodyFile = strTempID
                    strTempID = ""
                    pclsREG.GetINIValue("AttachFileList", .RemID, "", strTempID, pstrRemFilename)
                    .AttachFile = strTempID
                    ' PreRunDay and RemState are read per ID from their own sections; a missing
                    ' RemRunDate gives the empty Date and a missing RemState counts as enabled.
                    .PreRunDay = GetRemRunDate(.RemID)
                    .RemState = CheckRemState(.RemID)
                    lngRemCount = lngRemCount + 1
                End With
            End If
            lngCount = lngCount + 1
        Loop

        ' Outside dialogs, data files named 20*.TXT, 20*.tmp or 20*.hed whose base name has no
        ' [List] key are deleted together with their companions of the other extensions. Each
        ' extension is listed on its own, so a reminder with only one leftover file is still
        ' found. Each list holds at most ALLREMCOUNT - 1 names.
        If DlgFlg = False Then
            Dim strListTemp(ALLREMCOUNT) As String
            Dim lngBuf As Integer
            lngFirst = 0
            For Each stritem As String In My.Computer.FileSystem.GetFiles(pstrDataFolder, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "20*.TXT")
                strListTemp(lngFirst) = CStr(pclsFS.GetFileInfo(stritem, GFIII.Name))
                ' InStrRev with text comparison finds ".txt" in any letter case, so both "20x.TXT"
                ' and "20x.txt" yield the base name "20x".
                lngBuf = InStrRev(strListTemp(lngFirst), ".txt", -1, CompareMethod.Text)
                strListTemp(lngFirst) = Mid(strListTemp(lngFirst), 1, lngBuf - 1)
                lngFirst = lngFirst + 1
                If lngFirst >= ALLREMCOUNT - 1 Then
                    Exit For
                End If
            Next
            lngFirst = 0
            Do
                ' The name list is filled from index 0 without gaps, so the first empty slot ends
                ' the check; a base name with no value under [List] belongs to no reminder and its
                ' files are removed.
                If strListTemp(lngFirst) = "" Then Exit Do
                pclsREG.GetINIValue("List", strListTemp(lngFirst), "", StrTemp, pstrRemFilename)
                If StrTemp = "" Then
                    '削除処理
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".txt", FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".tmp", FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".hed", FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".tmphed", FILEDELETEMODE.NoMessage)
                End If
                lngFirst = lngFirst + 1
            Loop While lngFirst <= ALLREMCOUNT - 1

            lngFirst = 0
            ReDim strListTemp(ALLREMCOUNT)
            For Each stritem As String In My.Computer.FileSystem.GetFiles(pstrDataFolder, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "20*.tmp")
                strListTemp(lngFirst) = CStr(pclsFS.GetFileInfo(stritem, GFIII.Name))
                lngBuf = InStrRev(strListTemp(lngFirst), ".tmp", -1, CompareMethod.Text)
                If lngBuf Then
                    strListTemp(lngFirst) = Mid(strListTemp(lngFirst), 1, lngBuf - 1)
                End If

                lngFirst = lngFirst + 1
                If lngFirst >= ALLREMCOUNT - 1 Then
                    Exit For
                End If
            Next
            lngFirst = 0
            Do
                If strListTemp(lngFirst) = "" Then Exit Do
                pclsREG.GetINIValue("List", strListTemp(lngFirst), "", StrTemp, pstrRemFilename)
                If StrTemp = "" Then
                    '削除処理
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".txt", FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".tmp", FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".hed", FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".tmphed", FILEDELETEMODE.NoMessage)
                End If
                lngFirst = lngFirst + 1
            Loop While lngFirst <= ALLREMCOUNT - 1

            lngFirst = 0
            ReDim strListTemp(ALLREMCOUNT)
            For Each stritem As String In My.Computer.FileSystem.GetFiles(pstrDataFolder, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "20*.hed")
                strListTemp(lngFirst) = CStr(pclsFS.GetFileInfo(stritem, GFIII.Name))
                lngBuf = InStrRev(strListTemp(lngFirst), ".hed", -1, CompareMethod.Text)
                If lngBuf Then
                    strListTemp(lngFirst) = Mid(strListTemp(lngFirst), 1, lngBuf - 1)
                End If

                lngFirst = lngFirst + 1
                If lngFirst >= ALLREMCOUNT - 1 Then
                    Exit For
                End If
            Next

            lngFirst = 0
            Do
                If strListTemp(lngFirst) = "" Then Exit Do
                pclsREG.GetINIValue("List", strListTemp(lngFirst), "", StrTemp, pstrRemFilename)
                If StrTemp = "" Then
                    '削除処理
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".txt", FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".tmp", FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".hed", FILEDELETEMODE.NoMessage)
                    pclsFS.DeleteFile(pstrDataFolder & "\" & strListTemp(lngFirst) & ".tmphed", FILEDELETEMODE.NoMessage)
                End If
                lngFirst = lngFirst + 1
            Loop While lngFirst <= ALLREMCOUNT - 1
            ' Attachment folders that no reminder refers to are removed after the data files.
            DeleteAttachGarbage()
        End If
    End Function

    ''' <summary>
    ''' Copies the raw ID=value lines of the [List] section into ArrBuf, with quotes removed by
    ''' CutQuote, and returns how many were copied, or 0 when the section cannot be enumerated. The
    ''' enumerated text is split on null characters and the first empty piece ends the copy. Slots
    ''' after the last copied one are left as they were, and ArrBuf needs at least as many slots as
    ''' entries copied.
    ''' </summary>
    Public Function GetRemList(ByRef ArrBuf() As String) As Integer
        Dim lngCount As Integer
        Dim strBuf() As String
        Dim strTempID As String
        ReDim strBuf(ALLREMCOUNT)
        strTempID = ""

        If (pclsREG.GetINIEnumSection("List", strTempID, pstrRemFilename)) Then
            strBuf = Split(strTempID, vbNullChar)
            strTempID = ""
            lngCount = 0
            Do
                If strBuf(lngCount) = "" Then Exit Do
                strTempID = CutQuote(strBuf(lngCount))
                ArrBuf(lngCount) = strTempID
                lngCount = lngCount + 1
            Loop While lngCount <= ALLREMCOUNT - 1
        End If
        Return lngCount
    End Function

    ''' <summary>
    ''' Estimates whether the mail client is running and busy sending on its own: True only when its
    ''' main window of the class given here exists, its last active popup is a window other than
    ''' itself, and no dialog with the receive-notice title is open. No main window, no popup, or
    ''' that notice dialog each give False.
    ''' </summary>
    Public Function CheckTKRun() As Boolean
        Dim lngBuf As Integer
        Dim lngPopup As Integer
        lngBuf = FindWindow("TurukameFrame", Nothing)
        If lngBuf Then
            '秀丸メールが起動している
            lngPopup = GetLastActivePopup(lngBuf)
            If lngPopup = 0 Then
                CheckTKRun = False
            ElseIf lngPopup = lngBuf Then
                CheckTKRun = False
            Else
                lngBuf = FindWindow("#32770", "秀丸メール - 受信の通知")
                If lngBuf Then
                    '秀丸メールが起動している  (なにかダイアログ表示中）
                    '送信中ではないと予測
                    CheckTKRun = False
                Else
                    '秀丸メール起動中かつ自動送信中
                    CheckTKRun = True
                End If
            End If
        Else
            '秀丸メール非起動
            CheckTKRun = False
        End If
    End Function

    ''' <summary>
    ''' Tells whether RunDate's time of day lies inside the daily window from RunDateStart to
    ''' RunDateEnd, both ends included. All three times are placed on today's date, so only hours
    ''' and minutes count. lngD1 and lngD2 are the minutes from the start and from the end to the
    ''' run time; equal signs mean outside a normal window and inside one that crosses midnight.
    ''' </summary>
    Public Function CheckRunDate(ByVal RunDate As Date) As Boolean
        '実行すべき時間かどうかを調べる
        'True = 実行
        'False = 実行せず
        Dim dateTemp As Date
        Dim dateE1 As Date
        Dim dateE2 As Date

        dateTemp = pclsMF.ParseDateTimeExact(CStr(Now.Year) & "/" & CStr(Now.Month) & "/" & CStr(Now.Day) & " " & CStr(CDate(CStr(psttEnvInfo.RunDateStartH) & ":" & CStr(psttEnvInfo.RunDateStartN) & ":00")))
        dateE1 = pclsMF.ParseDateTimeExact(CStr(Now.Year) & "/" & CStr(Now.Month) & "/" & CStr(Now.Day) & " " & CStr(CDate(CStr(psttEnvInfo.RunDateEndH) & ":" & CStr(psttEnvInfo.RunDateEndN) & ":00")))
        dateE2 = pclsMF.ParseDateTimeExact(CStr(Now.Year) & "/" & CStr(Now.Month) & "/" & CStr(Now.Day) & " " & CStr(CDate(CStr(RunDate.Hour) & ":" & CStr(RunDate.Minute) & ":00")))
        Dim lngD1 As Integer
        Dim lngD2 As Integer
        lngD1 = CInt(DateDiff(DateInterval.Minute, dateTemp, dateE2))
        lngD2 = CInt(DateDiff(DateInterval.Minute, dateE1, dateE2))
        ' An end before the start means the window wraps past midnight. With start 22:00, end 6:00
        ' and a run at 23:30, lngD1 is 90 and lngD2 is 1050, both positive, so the run is inside;
        ' at 12:00 they are -600 and 360 and the run is outside.
        If CInt(DateDiff(DateInterval.Minute, dateTemp, dateE1)) < 0 Then
            If lngD1 = 0 Or lngD2 = 0 Then
                Return True
            ElseIf lngD1 < 0 And lngD2 < 0 Then
                Return True
            ElseIf lngD1 > 0 And lngD2 > 0 Then
                Return True
            Else
                Return False
            End If
        Else
            ' In a same-day window such as 9:00 to 17:00, a run at 12:00 gives 180 and -300,
            ' opposite signs, so it is inside. A start equal to the end also takes this branch,
            ' and then only a run at exactly that minute passes.
            If lngD1 = 0 Or lngD2 = 0 Then
                Return True
            ElseIf lngD1 < 0 And lngD2 < 0 Then
                Return False
            ElseIf lngD1 > 0 And lngD2 > 0 Then
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns the next start of the daily window: today at RunDateStart, or the same time tomorrow
    ''' when today's start already lies in an earlier minute than now.
    ''' </summary>
    Public Function GetNextRunDate() As Date
        Dim dateRunDate As Date
        dateRunDate = pclsMF.ParseDateTimeExact(CStr(Now.Year) & "/" & CStr(Now.Month) & "/" & CStr(Now.Day) & " " & CStr(CDate(CStr(psttEnvInfo.RunDateStartH) & ":" & CStr(psttEnvInfo.RunDateStartN) & ":00")))
        If 0 > DateDiff(DateInterval.Minute, Now, dateRunDate) Then
            dateRunDate = DateAdd(DateInterval.Day, 1, dateRunDate)
        End If
        Return dateRunDate
    End Function
    ''' <summary>
    ''' Validates every [List] entry at startup and loads it into psttRemInfo. A bad RunType,
    ''' DateType, DateType2 or KeitaiOpt is replaced by a default, reported and written back. An
    ''' empty account, address or subject, a malformed weekly or monthly date option, a missing body
    ''' file, too few fields or a runtime error go to ERR_TRAP, which offers to delete the entry and
    ''' otherwise ends the program. Overdue enabled entries are counted for the skip question at the
    ''' end.
    ''' </summary>
    Public Sub CheckRemInfo()
' ERR_TRAP comes back here after deleting an entry, so the scan starts over from the first entry
' of the shortened list; the declarations with initial values run again, so the overdue counters
' start from zero.
TRYNEXT:
        On Error GoTo ERR_TRAP
        Dim strListC(ALLREMCOUNT) As String
        Dim lngC As Integer = 0
        Dim strBuf() As String
        Dim strBuf2 As String = ""
        Dim bolC1 As Boolean = False
        Dim lngC1 As Integer = 0
        Dim strREM As String = ""
        Dim bolErrFlg As Boolean = False
        Dim lngChk As Integer = 0
        Dim strErrMsg As String = ""
        Dim strTitle As String = ""
        Dim strID As String = ""
        Dim dateTemp As Date = Nothing
        Dim strHEDFilename As String = ""
        Dim bolUniHeader As Boolean = False
        Dim lngC2 As Integer
        Dim intTemp As Integer
        Dim strListTemp() As String
        Dim strFN As String
        Dim i As Integer

        ' Without an ini there is nothing to check, and psttRemInfo is left as it is.
        If pclsFS.CheckFile(pstrRemFilename) = False Then
            Exit Sub
        End If
        ' lngChk first takes the entry count from GetRemList and is then reused as the position of
        ' "=" in each entry.
        lngChk = GetRemList(strListC)
        lngC = 0
        Do
            ' An empty list slot ends the scan and leaves an empty RemID and NextRunDate in
            ' psttRemInfo as the end marker, as SetRemData does.
            If strListC(lngC) = "" Then
                psttRemInfo(lngC).RemID = ""
                psttRemInfo(lngC).NextRunDate = ""
                Exit Do
            End If
            strBuf = Nothing
            strBuf2 = strListC(lngC)
            strREM = strBuf2
            lngChk = InStr(1, strBuf2, "=")
            psttRemInfo(lngC).RemID = Mid(strBuf2, 1, lngChk - 1)
            ' Until the subject is read, the raw ID serves as the title, and it is the key to
            ' delete, also for a runtime error in the fields below.
            strTitle = psttRemInfo(lngC).RemID
            strID = psttRemInfo(lngC).RemID
            strBuf2 = Mid(strBuf2, lngChk + 1)
            strBuf = Split(strBuf2, ",")
            ' Fewer than the seven required fields cannot be repaired.
            If strBuf.Length < 7 Then
                GoTo ERR_TRAP
            End If
            With psttRemInfo(lngC)
                .Account = pclsMF.ConvMacroDecode(strBuf(0))
                .ToAddress = pclsMF.ConvMacroDecode(strBuf(1))
                ' When the stored address or subject is empty, the value comes from the To or
                ' Subject line of the reminder's .hed file, and bolUniHeader records this so a
                ' repair write-back keeps those two fields empty in the ini.
                bolUniHeader = False
                '関数で対応しているなら空なことはない
                If .ToAddress = "" Then
                    .ToAddress = GetUniHeader(.RemID, HEADERID.Address)
                    bolUniHeader = True
                End If

                .Subject = pclsMF.ConvMacroDecode(strBuf(2))
                If .Subject = "" Then
                    .Subject = GetUniHeader(.RemID, HEADERID.Subject)
                    bolUniHeader = True
                End If
                .RunType = strBuf(3)
                .DateType = strBuf(4)
                .RunDate = strBuf(5)
                .NextRunDate = strBuf(6)
                If strBuf.Length > 7 Then
                    .DateType2 = strBuf(7)
                Else
                    .DateType2 = "0"
                End If
                If strBuf.Length > 8 Then
                    .KeitaiOpt = strBuf(8)
                Else
                    .KeitaiOpt = "0"
                End If
                '事前通知方法追加
                If strBuf.Length > 9 Then
                    .PreDayOpt = strBuf(9)
                Else
                    .PreDayOpt = "0"
                End If
                '前の事前通知場所から移動してきました。
                If CInt(.PreDayOpt) > 4 Then
                    .PreDayOpt = "4"
                End If

                '本文ファイルリストに記録されているIDとのチェックは廃止
                '50TK1000 変更点
                strBuf2 = ""
                pclsREG.GetINIValue("BodyFileList", .RemID, "", strBuf2, pstrRemFilename)
                .BodyFile = strBuf2
                strBuf2 = ""
                pclsREG.GetINIValue("AttachFileList", .RemID, "", strBuf2, pstrRemFilename)
                .AttachFile = strBuf2
                .PreRunDay = GetRemRunDate(.RemID)
                .RemState = CheckRemState(.RemID)

                strTitle = .Subject
                strID = .RemID
                bolErrFlg = False
            End With
            With psttRemInfo(lngC)
                strErrMsg = ""
                If .Account = "" Then
                    strErrMsg = "アカウント"
                    GoTo ERR_TRAP
                End If
                If .ToAddress = "" Then
                    strErrMsg = "宛先"
                    GoTo ERR_TRAP
                End If
                If .Subject = "" Then
                    strErrMsg = "件名"
                    GoTo ERR_TRAP
                End If
                ' RunType must be 1, 2 or 3; any other number becomes "1" and is reported rather
                ' than deleted. A non-numeric value makes CInt raise an error, which the active
                ' handler sends to ERR_TRAP instead.
                Select Case CInt(.RunType)
                    Case 1, 2, 3
                    Case Else
                        .RunType = "1"
                        If strErrMsg = "" Then
                            strErrMsg = "「動作タイプ」"
                        Else
                            strErrMsg = strErrMsg & "「動作タイプ」"
                        End If
                        bolErrFlg = True
                End Select

                Select Case CInt(.DateType)
                    Case 1, 4, 5
                    ' Weekly entries: the first character of RunDate must be a weekday number from
                    ' 1 to 7 and the third a week rule from 0 to 5; either failing is not repaired
                    ' and leads to ERR_TRAP.
                    Case 2
                        lngC2 = CInt(Mid(.RunDate, 1, 1))
                        Select Case lngC2
                            Case 1, 2, 3, 4, 5, 6, 7
                            Case Else
                                strErrMsg = "日付オプション"
                                GoTo ERR_TRAP
                        End Select
                        lngC2 = CInt(Mid(.RunDate, 3, 1))
                        Select Case lngC2
                            Case 0, 1, 2, 3, 4, 5
                            Case Else
                                strErrMsg = "日付オプション"
                                GoTo ERR_TRAP
                        End Select
                    ' Monthly entries need a "/" whose next character is "0" or "1". A second "/"
                    ' is optional; when present, the up to two characters after it, trimmed and
                    ' read with Val, must give 1 to 11, so "a/1/3" passes while "a/0/12" and
                    ' "a/1/0" go to ERR_TRAP.
                    Case 3
                        lngC2 = 0
                        lngC2 = InStr(1, .RunDate, "/")
                        If lngC2 = 0 Then
                            strErrMsg = "日付オプション"
                            GoTo ERR_TRAP
                        End If
                        strBuf2 = Mid(.RunDate, lngC2 + 1, 1)
                        If strBuf2 <> "0" And strBuf2 <> "1" Then
                            strErrMsg = "日付オプション"
                            GoTo ERR_TRAP
                        End If
                        lngC2 = InStr(lngC2 + 1, .RunDate, "/")
                        If lngC2 = 0 Then
                            Exit Select
                        End If
                        strBuf2 = Trim(Mid(.RunDate, lngC2 + 1, 2))
                        intTemp = CInt(Val(strBuf2))
                        Select Case intTemp
                            Case 1
                            Case 2
                            Case 3
                            Case 4
                            Case 5
                            Case 6
                            Case 7
                            Case 8
                            Case 9
                            Case 10
                            Case 11
                            Case Else
                                strErrMsg = "日付オプション"
                                GoTo ERR_TRAP
                        End Select
                    ' Any DateType outside 1 to 5 is changed to "3", monthly, and reported under
                    ' the label 「実行タイプ」.
                    Case Else
                        .DateType = CStr(3) '毎月にしておく
                        If strErrMsg = "" Then
                            strErrMsg = "「実行タイプ」"
                        Else
                            strErrMsg = strErrMsg & "「実行タイプ」"
                        End If
                        bolErrFlg = True
                End Select
                ' An entry counts as overdue when NextRunDate parses to a real date on a day
                ' before today and CheckRemState reports it enabled; an unparsable date gives the
                ' empty Date and is not counted.
                dateTemp = CDate(Nothing)
                dateTemp = pclsMF.ParseDateTimeExact(.NextRunDate)
                If Not (dateTemp = CDate(Nothing)) Then
                    If 0 > DateDiff(DateInterval.Day, Now, dateTemp) Then
                        If CheckRemState(.RemID) Then
                            bolC1 = True
                            lngC1 = lngC1 + 1
                        End If
                    End If
                End If


                Select Case CInt(.DateType2)
                    Case 0, 1
                    Case Else
                        .DateType2 = CStr(0)
                        If strErrMsg = "" Then
                            strErrMsg = "「土日祝日オプション」"
                        Else
                            strErrMsg = strErrMsg & "「土日祝日オプション」"
                        End If
                        bolErrFlg = True
                End Select
                Select Case CInt(.KeitaiOpt)
                    Case 0, 1
                    Case Else
                        .KeitaiOpt = "0"
                        If strErrMsg = "" Then
                            strErrMsg = "「自動折り返しオプション」"
                        Else
                            strErrMsg = strErrMsg & "「自動折り返しオプション」"
                        End If
                        bolErrFlg = True
                End Select
                ' A body file that is named but not found cannot be repaired; strREM carries the
                ' message that ERR_TRAP shows and logs.
                If .BodyFile <> "" Then
                    If pclsFS.CheckFile(.BodyFile) = False Then
                        strREM = "指定されている本文ファイルが見つかりません。(" & .BodyFile & ")"
                        GoTo ERR_TRAP
                    End If
                End If
                ' Missing attachments only raise a question: Yes keeps the entry as it is, No ends
                ' the program at once. A list separated by ";" is checked file by file with one
                ' question per missing file, and empty pieces are ignored.
                If .AttachFile <> "" Then
                    If .AttachFile.Contains(";") Then
                        strListTemp = Split(.AttachFile, ";")
                        For i = 0 To strListTemp.Length - 1
                            strFN = strListTemp(i)
                            If strFN <> "" And pclsFS.CheckFile(strFN) = False Then
                                If MsgBox("指定されている複数の添付ファイルの中に存在しないファイルがあります。かまわずに続行しますか？" & vbNewLine & _
                                          "見つからない添付ファイル = " & strFN & vbNewLine, _
                                          MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, My.Application.Info.Title) _
                                <> MsgBoxResult.Yes Then
                                    End
                                End If
                            End If
                        Next
                    Else
                        If pclsFS.CheckFile(.AttachFile) = False Then
                            If MsgBox("指定されている添付ファイルが見つかりませんが、かまわずに続行しますか？" & vbNewLine & _
                                      "見つからない添付ファイル = " & .AttachFile & vbNewLine, _
                                              MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation, My.Application.Info.Title) _
                            <> MsgBoxResult.Yes Then
                                End
                            End If
                        End If
                    End If
                End If

                ' Repaired fields are written back in the order they were parsed. Account, To and
                ' Subject are re-encoded by ConvMacroEncode to match the ConvMacroDecode used on
                ' reading.
                If bolErrFlg = True Then
                    pclsMF.InfoErrorLog("MC:CRI(" & CStr(Err.Number) & ":" & Err.Description & strREM & ")")
                    strBuf2 = ""
                    strBuf2 = "　リマインダ情報のチェック中に登録情報がおかしいリマインダが見つかりました。" & vbNewLine & vbNewLine
                    strBuf2 = strBuf2 & "　発生したエラーの内容をエラーログ" & vbNewLine
                    strBuf2 = strBuf2 & "「" & pclsMF.ErrorFileName & "」" & vbNewLine
                    strBuf2 = strBuf2 & "に記録しました。" & vbNewLine & vbNewLine
                    strBuf2 = strBuf2 & "　誤動作防止のためエラーが発生している" & vbNewLine & vbNewLine
                    strBuf2 = strBuf2 & "「" & strTitle & "」" & vbNewLine & vbNewLine
                    strBuf2 = strBuf2 & "の" & strErrMsg & "の部分にデフォルトの値を設定しなおしました。" & vbNewLine
                    strBuf2 = strBuf2 & "　秀丸リマインダ起動後に再設定を行ってくださいますようお願いします。" & vbNewLine & vbNewLine
                    strBuf2 = strBuf2 & "　何度もこのメッセージが表示される場合は、秀丸リマインダの不具合の可能性がございますので、"
                    strBuf2 = strBuf2 & "エラーログの内容を「support@mail-reminder.example」宛まで電子メールにてご連絡いただければと思います。"
                    MsgBox(strBuf2, MsgBoxStyle.Information, My.Application.Info.Title)
                    ' Only the [List] value is rewritten; the BodyFileList, AttachFileList and
                    ' other sections keep their entries for this ID.
                    If bolUniHeader = True Then
                        strBuf2 = "" & _
                            pclsMF.ConvMacroEncode(.Account) & "," & _
                            "," & _
                            "," & _
                            .RunType & "," & _
                            .DateType & "," & _
                            .RunDate & "," & _
                            .NextRunDate & "," & _
                            .DateType2 & "," & _
                            .KeitaiOpt & "," & _
                            .PreDayOpt & _
                            ""
                    Else
                        strBuf2 = "" & _
                            pclsMF.ConvMacroEncode(.Account) & "," & _
                            pclsMF.ConvMacroEncode(.ToAddress) & "," & _
                            pclsMF.ConvMacroEncode(.Subject) & "," & _
                            .RunType & "," & _
                            .DateType & "," & _
                            .RunDate & "," & _
                            .NextRunDate & "," & _
                            .DateType2 & "," & _
                            .KeitaiOpt & "," & _
                            .PreDayOpt & _
                            ""
                    End If

                    pclsREG.SetINIValue("List", .RemID, strBuf2, pstrRemFilename, True)
                    bolErrFlg = False
                    strBuf2 = ""
                End If
            End With
            lngC = lngC + 1
        Loop While lngC <= ALLREMCOUNT - 1
        ' The overdue question appears once after the scan and only when SkipOpt is 0. Yes leaves
        ' the overdue runs to be executed together; No sets ExtraSkipOpt to 1, so CheckSkip drops
        ' them without changing the stored SkipOpt.
        If bolC1 = True Then
            If psttEnvInfo.SkipOpt Then

            Else
                strBuf2 = ""
                strBuf2 = "　リマインダの実行予定日が過去の日付になっているリマインダ設定があります。" & vbNewLine & vbNewLine
                strBuf2 = strBuf2 & "　対象リマインダ：" & CStr(lngC1) & "件" & vbNewLine & vbNewLine
                strBuf2 = strBuf2 & "　スキップ処理が無効になっていますので、このまま秀丸リマインダを"
                strBuf2 = strBuf2 & "実行しますとまとめて実行されますがよろしいですか？" & vbNewLine & vbNewLine
                strBuf2 = strBuf2 & "　「はい」を選択すると、まとめて実行されます。" & vbNewLine
                strBuf2 = strBuf2 & "　「いいえ」を選択すると、一時的にスキップ処理を有効にしてスキップ処理を行います。" & vbNewLine
                Select Case MsgBox(strBuf2, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, My.Application.Info.Title)
                    Case MsgBoxResult.Yes
                    Case MsgBoxResult.No
                        psttEnvInfo.ExtraSkipOpt = 1
                End Select
            End If
        End If

        Exit Sub
ERR_TRAP:
        If Err.Number Then
            pclsMF.InfoErrorLog("MC:CRI(" & CStr(Err.Number) & ":" & Err.Description & strREM & ")")
            Err.Clear()
            pclsMF.InfoErrorLog(vbTab & strTitle & " : " & strREM)
        Else
            pclsMF.InfoErrorLog(strTitle & " : " & strREM)
        End If


        strBuf2 = ""
        strBuf2 = strBuf2 & "　リマインダ情報のチェック中に登録情報がおかしいリマインダが見つかりました。" & vbNewLine
        strBuf2 = strBuf2 & "　発生したエラーの内容をエラーログに記録しました。" & vbNewLine & vbNewLine
        strBuf2 = strBuf2 & "リマインダタイトル：" & strTitle & vbNewLine
        strBuf2 = strBuf2 & "エラー内容：" & strREM & vbNewLine & vbNewLine
        strBuf2 = strBuf2 & "　誤動作防止のためエラーが発生しているリマインダ情報を削除してもよろしいですか？" & vbNewLine & vbNewLine
        strBuf2 = strBuf2 & "　削除した場合、秀丸リマインダ起動後に再登録を行っていただく必要がございます。" & vbNewLine
        strBuf2 = strBuf2 & "　削除しない場合は、誤作動防止のため秀丸リマインダの起動を中止しますので、"
        strBuf2 = strBuf2 & "リマインダ情報ファイルをテキストエディタ等で開いてエラーが発生している部分"
        strBuf2 = strBuf2 & "の修正を行ってください。" & vbNewLine
        ' Yes removes the entry from the List, BodyFileList and AttachFileList sections by writing
        ' Nothing under strID, deletes a leftover .hed file and restarts the scan; No shows where
        ' the ini and the error log are and ends the program, so startup never continues with the
        ' broken entry.
        If MsgBox(strBuf2, MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1 + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
            pclsREG.SetINIValue("List", strID, Nothing, pstrRemFilename, False)
            pclsREG.SetINIValue("BodyFileList", strID, Nothing, pstrRemFilename, False)
            pclsREG.SetINIValue("AttachFileList", strID, Nothing, pstrRemFilename, False)
            strHEDFilename = pstrDataFolder & "\" & strID & ".hed"
            If pclsFS.CheckFile(strHEDFilename) Then
                '古い形式のアカウントファイルが残っている場合
                pclsFS.DeleteFile(strHEDFilename, FILEDELETEMODE.NoMessage)
            End If
        Else
            strBuf2 = "エラーログとリマインダ情報ファイルは、「" & pstrDataFolder & "」に保存されています。" & vbNewLine
            strBuf2 = strBuf2 & "エラーログファイル名：hmreminder.err" & vbNewLine
            strBuf2 = strBuf2 & "リマインダ情報ファイル名：hmreminder.ini" & vbNewLine
            MsgBox(strBuf2, MsgBoxStyle.Information, My.Application.Info.Title)
            End
        End If
        ' The handled error is reset, so ERR_TRAP traps the errors of the restarted scan too.
        On Error GoTo -1
        GoTo TRYNEXT

    End Sub

    ''' <summary>
    ''' True for Saturday and Sunday; another day is a holiday only when the holiday file's text
    ''' contains its date as yyyy/MM/dd or yyyy/M/d followed by a space, so the 5th of March is
    ''' looked for with "/03/05 " and "/3/5 " after the year. The trailing space keeps day 1 from
    ''' matching days 10 to 19 in the unpadded form. The file is read again on every call, and a
    ''' missing file means no holidays.
    ''' </summary>
    Public Function CheckHoliday(ByVal DateX As Date) As Boolean
        Dim strBuf As String = ""
        Dim strBuf2 As String
        Dim strDateY As String

        strBuf = pclsMF.Format2(DateX, "yyyy/MM/dd") & " "
        strBuf2 = pclsMF.Format2(DateX, "yyyy/M/d") & " "
        Select Case DateX.DayOfWeek
            Case [DayOfWeek].Saturday, [DayOfWeek].Sunday
                CheckHoliday = True
            Case Else
                If pclsFS.CheckFile(pstrHolidayFilename) Then
                    strDateY = pclsFS.TextFileReadAll(pstrHolidayFilename, FILEENCODETYPE.SHIFTJIS)
                    If InStr(1, strDateY, strBuf, CompareMethod.Text) Then
                        CheckHoliday = True
                    Else
                        If InStr(1, strDateY, strBuf2, CompareMethod.Text) Then
                            CheckHoliday = True
                        Else
                            CheckHoliday = False
                        End If
                    End If
                Else
                    CheckHoliday = False
                End If
        End Select
    End Function


    ''' <summary>
    ''' Computes the next run after the current minute for Mode 2 weekly, 3 monthly, 4 yearly and 5
    ''' daily, with SubOption3 1 asking CheckHoliday to avoid holidays. Weekly moves a holiday turn
    ''' forward day by day, the month-end rule moves it back inside its month, and the other
    ''' monthly, yearly and daily rules skip to the next turn that is not a holiday. SubOption and
    ''' SubOption2 are weekday and week rule for weekly, month-end flag and month step for monthly.
    ''' </summary>
    Public Function MakeNextRunDate(ByVal Mode As Integer, ByVal SubOption As Integer, ByVal SubOption2 As Integer, _
                                    ByVal BaseDate As Date, ByVal SubOption3 As Integer) As Date
        Dim dateTemp As Date = CDate(Nothing)
        Dim dateTemp2 As Date = CDate(Nothing)
        Dim dateTemp3 As Date = CDate(Nothing)
        Dim dateNow As Date = Now
        ' BaseDate loses its seconds, so the comparisons below work on whole minutes, and a turn
        ' counts only when it lies in a later minute than now.
        BaseDate = pclsMF.ParseDateTimeExact(CStr(BaseDate.Year) & "/" & CStr(BaseDate.Month) & "/" & CStr(BaseDate.Day) & " " & CStr(BaseDate.Hour) & ":" & CStr(BaseDate.Minute) & ":00")
        dateTemp = BaseDate

        Select Case Mode
            Case 2
                '毎週
                dateTemp2 = BaseDate
                ' Weekly reminders on weekday 1 or 7 (Sunday or Saturday, counting from Sunday)
                ' turn the holiday check off. CheckHoliday is always True for those days, so every
                ' turn would move off its day.
                If SubOption3 = 1 Then
                    Select Case SubOption
                        Case 1, 7
                            SubOption3 = 0
                    End Select
                End If
                ' Walks forward one day per pass from BaseDate until a date on weekday SubOption
                ' passes the rule in SubOption2. The rules are: 0 every week, 1 to 4 the nth such
                ' weekday of its month by GetMWeekIndex, 5 the last one in the month. When the
                ' check is on, a turn that falls on a holiday moves to the next weekday (DateType2
                ' 1: 次の平日に繰り下げる) after the walk.
                Do
                    If SubOption = Weekday(dateTemp2, FirstDayOfWeek.Sunday) Then
                        Select Case SubOption2
                            Case 0
                                If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp2) Then
                                    If SubOption3 = 1 Then
                                        '休日スキップオプション チェックする
                                        '1 = スキップ
                                        dateTemp3 = dateTemp2
                                    Else
                                        dateTemp3 = dateTemp2
                                    End If
                                    Exit Do
                                End If
                            Case 1
                                If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp2) Then
                                    If 1 = pclsMF.GetMWeekIndex(dateTemp2) Then
                                        If SubOption3 = 1 Then
                                            '休日スキップオプション チェックする
                                            '1 = スキップ
                                            dateTemp3 = dateTemp2
                                        Else
                                            dateTemp3 = dateTemp2
                                        End If
                                        Exit Do
                                    End If
                                End If
                            Case 2
                                If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp2) Then
                                    If 2 = pclsMF.GetMWeekIndex(dateTemp2) Then
                                        If SubOption3 = 1 Then
                                            '休日スキップオプション チェックする
                                            '1 = スキップ
                                            dateTemp3 = dateTemp2
                                        Else
                                            dateTemp3 = dateTemp2
                                        End If
                                        Exit Do
                                    End If
                                End If
                            Case 3
                                If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp2) Then
                                    If 3 = pclsMF.GetMWeekIndex(dateTemp2) Then
                                        If SubOption3 = 1 Then
                                            '休日スキップオプション チェックする
                                            '1 = スキップ
                                            dateTemp3 = dateTemp2
                                        Else
                                            dateTemp3 = dateTemp2
                                        End If
                                        Exit Do
                                    End If
                                End If
                            Case 4
                                If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp2) Then
                                    If 4 = pclsMF.GetMWeekIndex(dateTemp2) Then
                                        If SubOption3 = 1 Then
                                            '休日スキップオプション チェックする
                                            '1 = スキップ
                                            dateTemp3 = dateTemp2
                                        Else
                                            dateTemp3 = dateTemp2
                                        End If
                                        Exit Do
                                    End If
                                End If
                            ' Last such weekday of the month: the candidate is accepted when the
                            ' date seven days later falls in the next month, with December checked
                            ' against January separately because Month + 1 would give 13 there.
                            Case 5
                                If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp2) Then
                                    dateTemp = DateAdd(DateInterval.Day, 7, dateTemp2)
                                    If 12 = dateTemp2.Month Then
                                        If 1 = dateTemp.Month Then
                                            '年末の場合
                                            If SubOption3 = 1 Then
                                                '休日スキップオプション チェックする
                                                '1 = スキップ
                                                dateTemp3 = dateTemp2
                                            Else
                                                dateTemp3 = dateTemp2
                                            End If
                                            Exit Do
                                        Else
                                            Exit Select
                                        End If
                                    Else
                                        If dateTemp2.Month + 1 = dateTemp.Month Then
                                            If SubOption3 = 1 Then
                                                '休日スキップオプション チェックする
                                                '1 = スキップ
                                                dateTemp3 = dateTemp2
                                            Else
                                                dateTemp3 = dateTemp2
                                            End If

                                            Exit Do
                                        End If
                                    End If
                                End If
                            Case Else
                                'エラー処理がないのでここを通ることは有り得ない
                        End Select
                    End If
                    dateTemp2 = DateAdd(DateInterval.Day, 1, dateTemp2)
                Loop
                Do While SubOption3 = 1 AndAlso CheckHoliday(dateTemp3)
                    dateTemp3 = DateAdd(DateInterval.Day, 1, dateTemp3)
                Loop

                MakeNextRunDate = dateTemp3

                Exit Function

            Case 3
                '毎月
                '国家理月も表記できるようにする

                dateTemp = BaseDate
                ' A month step of 0 or less is treated as 1, so each pass of the loops below moves
                ' the date forward.
                If SubOption2 <= 0 Then
                    SubOption2 = 1
                End If
                ' SubOption 1 targets a month end. dateTemp starts on the 1st of the month after
                ' the base and each pass moves it by SubOption2 months, so dateTemp2, the day
                ' before it, is the last day of the base month, then of every SubOption2-th month.
                If SubOption = 1 Then
                    dateTemp = DateAdd(DateInterval.Month, 1, DateAdd(DateInterval.Day, 1 - dateTemp.Day, dateTemp))
                    Do
                        dateTemp2 = DateAdd(DateInterval.Day, -1, dateTemp)
                        dateTemp = DateAdd(DateInterval.Month, SubOption2, dateTemp)
                        ' Adding months to a 1st always lands on a 1st, so this test holds on
                        ' every pass. With a base in March and step 1, dateTemp starts at 1 April,
                        ' dateTemp2 is 31 March, and dateTemp moves on to 1 May for the next pass.
                        If 1 = dateTemp.Day Then
                            If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp2) Then
                                If SubOption3 = 1 Then
                                    ' The holiday walk steps back one day while the date is a
                                    ' holiday and later than the 1st, so a month end on a Sunday
                                    ' moves to Friday when Friday is a working day; if the result
                                    ' is no longer after now, the next month end is tried.
                                    Do
                                        '休日スキップオプション チェックする
                                        If CheckHoliday(dateTemp2) = True And dateTemp2.Day > 1 Then
                                            dateTemp2 = DateAdd(DateInterval.Day, -1, dateTemp2)
                                            Continue Do
                                        End If
                                        Exit Do
                                    Loop
                                    If dateTemp2 > dateNow Then
                                        Exit Do
                                    Else
                                        GoTo LOOPCONTINUE2
                                    End If
                                Else
                                    Exit Do
                                End If
                            End If
                        End If
LOOPCONTINUE2:
                    Loop
                    dateTemp3 = dateTemp2
                    GoTo JUMP
                End If
                ' Other monthly reminders keep the base day of month. A base in the past advances
                ' by SubOption2 months until it is after now, passing over holiday turns when the
                ' check is on; a future base is used as it is or, with the check, advanced the
                ' same way until it is not a holiday.
                dateTemp2 = dateTemp

                If 0 >= DateDiff(DateInterval.Minute, dateNow, dateTemp2) Then
                    Do
                        dateTemp = DateAdd(DateInterval.Month, SubOption2, dateTemp)
                        If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp) Then
                            '休日スキップオプション チェックする
                            If SubOption3 = 1 Then
                                If CheckHoliday(dateTemp) Then Continue Do
                                dateTemp3 = dateTemp
                                Exit Do
                            Else
                                Exit Do
                            End If
                        End If
                    Loop
                    dateTemp3 = dateTemp
                Else
                    If SubOption3 = 1 Then
                        Do
                            If CheckHoliday(dateTemp2) = False Then
                                dateTemp3 = dateTemp2
                                Exit Do
                            End If
                            dateTemp2 = DateAdd(DateInterval.Month, SubOption2, dateTemp2)
                        Loop
                    Else
                        dateTemp3 = dateTemp2
                    End If
                End If
JUMP:

                MakeNextRunDate = dateTemp3

                Exit Function

            ' Yearly reminders follow the same scheme as the monthly day rule with a step of one
            ' year.
            Case 4
                '毎年
                '国家理月も表記できるようにする

                dateTemp = BaseDate
                If 0 >= DateDiff(DateInterval.Minute, dateNow, dateTemp) Then
                    Do
                        dateTemp = DateAdd(DateInterval.Year, 1, dateTemp)
                        If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp) Then
                            '休日スキップオプション チェックする
                            If SubOption3 = 1 Then
                                If CheckHoliday(dateTemp) Then Continue Do
                                dateTemp3 = dateTemp
                                Exit Do
                            Else
                                Exit Do
                            End If
                        End If
                    Loop
                    dateTemp3 = dateTemp
                Else
                    If SubOption3 = 1 Then
                        Do
                            If CheckHoliday(dateTemp) = False Then
                                dateTemp3 = dateTemp
                                Exit Do
                            End If
                            dateTemp = DateAdd(DateInterval.Year, 1, dateTemp)
                        Loop
                    Else
                        dateTemp3 = dateTemp
                    End If
                End If

                MakeNextRunDate = dateTemp3

                Exit Function

            ' Daily reminders follow the same scheme with a step of one day, so with the holiday
            ' check on, a past base advances to the first working day after now.
            Case 5
                '毎日
                '国家理月も表記できるようにする
                dateTemp = BaseDate
                If 0 >= DateDiff(DateInterval.Minute, dateNow, dateTemp) Then
                    Do
                        dateTemp = DateAdd(DateInterval.Day, 1, dateTemp)
                        If 0 < DateDiff(DateInterval.Minute, dateNow, dateTemp) Then
                            '休日スキップオプション チェックする
                            If SubOption3 = 1 Then
                                If CheckHoliday(dateTemp) Then Continue Do
                                dateTemp3 = dateTemp
                                Exit Do
                            Else
                                Exit Do
                            End If
                        End If
                    Loop
                    dateTemp3 = dateTemp
                Else
                    If SubOption3 = 1 Then
                        Do
                            If CheckHoliday(dateTemp) = False Then
                                dateTemp3 = dateTemp
                                Exit Do
                            End If
                            dateTemp = DateAdd(DateInterval.Day, 1, dateTemp)
                        Loop
                    Else
                        dateTemp3 = dateTemp
                    End If
                End If

                MakeNextRunDate = dateTemp3

                Exit Function

            Case 1
        End Select
        dateTemp = BaseDate
        If 30 >= DateDiff(DateInterval.Second, BaseDate, dateTemp) Then
            MakeNextRunDate = CDate(Nothing)
            Exit Function
        Else
            dateTemp3 = dateTemp
            MakeNextRunDate = dateTemp3
        End If

    End Function

    ''' <summary>
    ''' Reads &lt;RemID&gt;.hed from the data folder as UTF-8 and returns the trimmed text after the
    ''' first colon of the first line starting with "to" or "subject" in any letter case. A missing
    ''' file, no such line, or a matching line without a colon gives an empty string. For example
    ''' "Subject:  Weekly report " returns "Weekly report".
    ''' </summary>
    Public Function GetUniHeader(ByVal RemID As String, ByVal Header As HEADERID) As String
        Dim strHEDFilename As String
        Dim strData() As String
        Dim lngCounter As Integer
        Dim lngCounter2 As Integer
        Dim strBuf As String

        strHEDFilename = pstrDataFolder & "\" & RemID & ".hed"
        ReDim strData(-1)
        lngCounter = 0
        lngCounter2 = 0
        strBuf = ""
        If pclsFS.CheckFile(strHEDFilename) = False Then
            Return ""
        End If
        strData = Split(pclsFS.TextFileReadAll(strHEDFilename, FILEENCODETYPE.UTF8), vbNewLine)
        Select Case Header
            Case HEADERID.Address
                For lngCounter = 0 To strData.Length - 1
                    If LCase(strData(lngCounter)) Like "to*" Then
                        strBuf = strData(lngCounter)
                        lngCounter2 = InStr(1, strBuf, ":")
                        If lngCounter2 = 0 Then
                            Return ""
                        End If
                        strBuf = Mid(strBuf, lngCounter2 + 1)
                        Return Trim(strBuf)
                    End If
                Next
            Case HEADERID.Subject
                For lngCounter = 0 To strData.Length - 1
                    If LCase(strData(lngCounter)) Like "subject*" Then
                        strBuf = strData(lngCounter)
                        lngCounter2 = InStr(1, strBuf, ":")
                        If lngCounter2 = 0 Then
                            Return ""
                        End If
                        strBuf = Mid(strBuf, lngCounter2 + 1)
                        Return Trim(strBuf)
                    End If
                Next
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Tells whether the text needs more than Shift-JIS by a round trip through a temporary file in
    ''' pstrTmpFolder: it returns False when writing and reading the text as Shift-JIS gives the
    ''' same string, and True when only the UTF-8 round trip does.
    ''' </summary>
    Public Function CheckUnicode(ByVal BaseString As String) As Boolean
        Dim strF As String
        Dim lngB As Integer
        Dim InString As String = ""
        strF = pstrTmpFolder & "\hmreminder.tmp"

        lngB = 0
        Do
            If pclsFS.CheckFile(strF) Then
                pclsFS.DeleteFile(strF, FILEDELETEMODE.NoMessage)
                Exit Do
            Else
                lngB = lngB + 1
            End If
        Loop While lngB <= 10
        ' Characters that Shift-JIS cannot hold come back changed after this round trip, so an
        ' exact match means the text fits Shift-JIS.
        pclsFS.TextFileWrite(strF, BaseString, False, FILEENCODETYPE.SHIFTJIS)
        InString = pclsFS.TextFileReadAll(strF, FILEENCODETYPE.SHIFTJIS)
        If BaseString = InString Then
            Return 0
        End If
        pclsFS.TextFileWrite(strF, BaseString, False, FILEENCODETYPE.UTF8)
        InString = pclsFS.TextFileReadAll(strF, FILEENCODETYPE.UTF8)
        lngB = 0
        Do
            If pclsFS.CheckFile(strF) Then
                pclsFS.DeleteFile(strF, FILEDELETEMODE.NoMessage)
                Exit Do
            Else
                lngB = lngB + 1
            End If
        Loop While lngB <= 10

        If BaseString = InString Then
            Return 1
        Else
            lngB = 0
            Do
                If pclsFS.CheckFile(strF) Then
                    pclsFS.DeleteFile(strF, FILEDELETEMODE.NoMessage)
                    Exit Do
                Else
                    lngB = lngB + 1
                End If
            Loop While lngB <= 10
        End If
    End Function

    ''' <summary>
    ''' Reads the UTF-8 history file and copies the text after the first "=" of each line into
    ''' ArrBuf, stopping at the first empty line or after 100 entries, and returns the count. A line
    ''' without "=" is copied whole, because InStr then gives 0 and Mid starts at character 1.
    ''' </summary>
    Public Function GetToAddressList(ByRef ArrBuf() As String) As Integer
        Dim strBuf(100) As String
        Dim strTempID As String
        Dim lngCount As Integer

        strTempID = ""

        strBuf = Split(pclsFS.TextFileReadAll(pstrHistoryFilename, FILEENCODETYPE.UTF8), vbNewLine)
        strTempID = ""
        lngCount = 0
        Do
            If strBuf(lngCount) = "" Then Exit Do

            strTempID = Mid(strBuf(lngCount), InStr(1, strBuf(lngCount), "=", CompareMethod.Text) + 1)
            ArrBuf(lngCount) = strTempID
            lngCount = lngCount + 1
        Loop While lngCount <= 99

        Return lngCount
    End Function

    ''' <summary>
    ''' Passes the form's window handle to pclsMF.SetHotKey together with the ID, mask and key code,
    ''' and returns its result.
    ''' </summary>
    Public Function SetHotKey(ByVal AForm As Form, ByVal HotKeyID As Integer, ByVal MaskKeyCode As Integer, ByVal KeyCode As Integer) As Boolean
        Return pclsMF.SetHotKey(AForm.Handle, HotKeyID, MaskKeyCode, KeyCode)
    End Function

    ''' <summary>
    ''' Prefixes the message with the current time, buffers it in pstrListBuf and appends the buffer
    ''' to LogFilename. When the log exceeds 3 MB it is first shortened by its oldest fifth of lines
    ''' and rewritten in the encoding CheckFileCode reports. Any error ends the call quietly and
    ''' leaves the buffer for the next call.
    ''' </summary>
    Public Sub InfoLog(ByVal Message As String, ByVal LogFilename As String)
        Dim strBuf As String
        Dim lngFileSize As Integer
        Dim lngFirst As Integer
        Dim strFN As String
        On Error GoTo ERR_TRAP

        strBuf = pclsMF.Format2(Now, "yyyy/MM/dd HH:mm:ss")
        pstrListBuf = pstrListBuf & strBuf & " " & Message & vbNewLine
        If LogFilename = "" Then Exit Sub

        lngFileSize = pclsFS.GetFileInfo(LogFilename, GFIII.Length)
        '初回処理
        If pbolLogInitFlg = False Then
            ' For a log named hmreminder.log, strFN is the path up to and including the dot, so
            ' the files tried are hmreminder.000 up to hmreminder.999.
            lngFirst = InStrRev(LogFilename, ".")
            strFN = Mid(LogFilename, 1, lngFirst)
            lngFirst = 0
            Do
                If pclsFS.CheckFile(strFN & Format(lngFirst, "000")) Then
                    pclsFS.DeleteFile(strFN & Format(lngFirst, "000"), FILEDELETEMODE.NoMessage)
                End If
                lngFirst = lngFirst + 1
            Loop While lngFirst <= 999
            pbolLogInitFlg = True
        End If
        If lngFileSize > 3 * 1024 * 1024 Then
            '3MB
            Dim enc As System.Text.Encoding = Nothing
            enc = pclsFS.CheckFileCode(LogFilename)
            strFN = pclsFS.TextFileReadAll(LogFilename, CType(enc.CodePage, clsFileSystem.FILEENCODETYPE))
            Dim strErrorLine() As String = Split(strFN, vbNewLine)
            Dim errorline As Integer = CInt(strErrorLine.Length * 0.2)
            lngFirst = 0
            Do While lngFirst <= errorline
                strErrorLine(lngFirst) = vbNullChar
                lngFirst += 1
            Loop
            strFN = Join(strErrorLine, vbNewLine)
            strFN = strFN.Replace(vbNullChar & vbNewLine, "")
            pclsFS.TextFileWrite(LogFilename, strFN, False, CType(enc.CodePage, FILEENCODETYPE))
        End If
        ' The buffer is cleared only after this append succeeds, so a failed write keeps the lines
        ' for the next call.
        My.Computer.FileSystem.WriteAllText(LogFilename, pstrListBuf, True)
        pstrListBuf = ""
        Exit Sub
ERR_TRAP:
        Exit Sub
    End Sub

    ''' <summary>
    ''' Reads the window's title into a buffer of 256 null characters and returns the text before
    ''' the first null; a window without a title gives an empty string.
    ''' </summary>
    Public Function GetWindowTitle(ByVal WindowHandle As Integer) As String
        Dim strBuf As String = ""
        Dim lngBuf As Integer = 0
        strBuf = New String(ChrW(0), 256)
        lngBuf = GetWindowText(WindowHandle, strBuf, Len(strBuf))
        lngBuf = InStr(1, strBuf, vbNullChar, CompareMethod.Text)
        If lngBuf Then
            Return Left(strBuf, lngBuf - 1)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' True means enabled: only a RemState value of "1" for the ID disables the reminder, while a
    ''' missing key or a failed read also gives True.
    ''' </summary>
    Public Function CheckRemState(ByVal RemID As String) As Boolean
        Dim strBuf As String = ""

        If pclsREG.GetINIValue("RemState", RemID, "0", strBuf, pstrRemFilename) Then
            If strBuf = "1" Then
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the stored RemRunDate for the ID parsed with ParseDateTimeExact, or the empty Date
    ''' when nothing is stored.
    ''' </summary>
    Public Function GetRemRunDate(ByVal RemID As String) As Date
        Dim strBuf As String = ""

        If pclsREG.GetINIValue("RemRunDate", RemID, "", strBuf, pstrRemFilename) Then
            If strBuf <> "" Then
                Return pclsMF.ParseDateTimeExact(strBuf)
            Else
                Return CDate(Nothing)
            End If
        Else
            Return CDate(Nothing)
        End If
    End Function

    ''' <summary>
    ''' PFlg True records today's date without a time as yyyy/MM/dd; False writes an empty value,
    ''' clearing the stored date.
    ''' </summary>
    Public Sub SetRemRunDate(ByVal RemID As String, ByVal PFlg As Boolean)
        If PFlg = True Then
            pclsREG.SetINIValue("RemRunDate", RemID, pclsMF.Format2(Now, "yyyy/MM/dd"), pstrRemFilename, True)
        Else
            pclsREG.SetINIValue("RemRunDate", RemID, "", pstrRemFilename, False)
        End If
    End Sub

    ''' <summary>
    ''' Deletes, with their contents, folders in the data folder named $$$Tk2ReminderAttach$$$_
    ''' followed by anything that no AttachFileList value points into. Every value is wrapped as
    ''' ;value; so each path, also inside a ";"-separated list, is preceded by ";". A folder is kept
    ''' when ";" plus its full path plus "\" occurs in that text, compared without letter case, so
    ''' an attachment &lt;data&gt;\$$$Tk2ReminderAttach$$$_7\a.pdf keeps the folder ending in _7.
    ''' </summary>
    Public Sub DeleteAttachGarbage()
        Dim strList() As String

        ' No matching folder means nothing to clean, and the ini is then not read at all.
        strList = System.IO.Directory.GetDirectories(pstrDataFolder, "$$$Tk2ReminderAttach$$$_*", IO.SearchOption.TopDirectoryOnly)
        If strList.Length = 0 Then Exit Sub

        Dim lngFirst As Integer
        Dim strTemp As String
        Dim strTemp2 As String
        lngFirst = 0
        strTemp2 = ""
        strTemp = ""
        Dim strBuf() As String
        If pclsREG.GetINIEnumSection("AttachFileList", strTemp, pstrRemFilename) Then
            strBuf = Split(strTemp, vbNullChar)
            strTemp = ""
            lngFirst = 0
            Do
                If strBuf(lngFirst) = "" Then Exit Do
                ' Each section line is ID=value; the value after the first "=" is unquoted with
                ' CutQuote before being added to the search text.
                strTemp = CutQuote(Mid(strBuf(lngFirst), InStr(1, strBuf(lngFirst), "=", CompareMethod.Text) + 1))
                strTemp2 = strTemp2 & ";" & strTemp & ";"
                lngFirst = lngFirst + 1
            Loop While lngFirst <= ALLREMCOUNT - 1
        End If

        Dim strTemp3 As String
        For Each strTemp In strList
            If InStr(strTemp, "$$$Tk2ReminderAttach$$$_") > 0 Then
                strTemp3 = ";" & strTemp & "\"
                If InStr(strTemp2, strTemp3, CompareMethod.Text) <= 0 Then
                    '削除する
                    System.IO.Directory.Delete(strTemp, True)
                End If
            End If
        Next
    End Sub
End Module
