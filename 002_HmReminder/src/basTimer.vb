' Arms a named Win32 waitable timer that fires a given number of seconds from now. The call that
' arms it passes a non-zero resume flag, so the timer can wake the machine from suspend. Wait
' creates or opens the timer, resets it, converts the seconds into a relative 64-bit due time
' split across the two FILETIME halves, and stores the handle in phTimer. CloseTimer must be
' called later to release that handle. CheckTimerResult compares the time the timer was set for
' with the time the machine resumed, to tell a timer wake-up from a normal start.
Option Strict Off
Option Explicit On

Module basTimer
    Private Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure

    ''' <summary>
    ''' Win32 timer and wait functions. Passing a non-zero bManualReset creates a manual-reset
    ''' timer.
    ''' </summary>
    Private Declare Function CreateWaitableTimer Lib "kernel32" Alias "CreateWaitableTimerA" (ByVal lpSemaphoreAttributes As Integer, ByVal bManualReset As Integer, ByVal lpName As String) As IntPtr
    Private Declare Function SetWaitableTimer Lib "kernel32" (ByVal hTimer As IntPtr, ByRef lpDueTime As FILETIME, ByVal lPeriod As Integer, ByVal pfnCompletionRoutine As Integer, ByVal lpArgToCompletionRoutine As Integer, ByVal fResume As Integer) As Integer
    Private Declare Function MsgWaitForMultipleObjects Lib "user32" (ByVal nCount As Integer, ByRef pHandles As IntPtr, ByVal fWaitAll As Integer, ByVal dwMilliseconds As Integer, ByVal dwWakeMask As Integer) As Integer
    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Integer
    Private Declare Function CancelWaitableTimer Lib "kernel32" (ByVal hTimer As IntPtr) As Integer
    Private Const ERROR_ALREADY_EXISTS As Short = 183
    Private Const INFINITE As Short = -1          '無限待機
    Private Const QS_HOTKEY As Integer = &H80
    Private Const QS_KEY As Integer = &H1
    Private Const QS_MOUSEBUTTON As Integer = &H4
    Private Const QS_MOUSEMOVE As Integer = &H2
    Private Const QS_PAINT As Integer = &H20
    Private Const QS_POSTMESSAGE As Integer = &H8
    Private Const QS_SENDMESSAGE As Integer = &H40
    Private Const QS_TIMER As Integer = &H10
    Private Const QS_MOUSE As Integer = (QS_MOUSEMOVE Or QS_MOUSEBUTTON)
    Private Const QS_INPUT As Integer = (QS_MOUSE Or QS_KEY)
    Private Const QS_ALLEVENTS As Integer = (QS_INPUT Or QS_POSTMESSAGE Or QS_TIMER Or QS_PAINT Or QS_HOTKEY)
    Private Const QS_ALLINPUT As Integer = (QS_SENDMESSAGE Or QS_PAINT Or QS_TIMER Or QS_POSTMESSAGE Or QS_MOUSEBUTTON Or QS_MOUSEMOVE Or QS_HOTKEY Or QS_KEY)
    Private Const WAIT_ABANDONED As Integer = 128
    Private Const WAIT_ABANDONED_0 As Integer = 128
    Private Const WAIT_FAILED As Integer = -1
    Private Const WAIT_IO_COMPLETION As Integer = 192
    Private Const WAIT_OBJECT_0 As Integer = 0
    Private Const WAIT_OBJECT_1 As Integer = 1
    Private Const WAIT_TIMEOUT As Integer = 258

    ''' <summary>
    ''' Handle of the current timer. Zero means no handle is open, which is the state CloseTimer
    ''' restores.
    ''' </summary>
    Public phTimer As IntPtr = CType(0, IntPtr)
    Public pbolTimerResult As Boolean = False

    '========================================================================================
    ' 機能      : サスペンドされた時刻と再開された時刻が規定の時間より短ければ
    '             タイマー割り込みと判断する
    ' 返り値    : True:タイマー割り込み  False:通常起動
    '========================================================================================
    Public Function CheckTimerResult(SetTime As Date, ResumeTime As Date) As Boolean
        Dim lMargin As Integer
        lMargin = 0
        ' A Date equal to Nothing is Date.MinValue, which this code treats as "not recorded", so
        ' the result is False.
        If SetTime = Nothing Then
            CheckTimerResult = False
            Exit Function
        End If
        If ResumeTime = Nothing Then
            CheckTimerResult = False
            Exit Function
        End If
        ' The margin is SetTime minus ResumeTime, in seconds. It counts as a timer wake when the
        ' resume falls between 120 seconds before the set time and 30 seconds after it. For
        ' example, set 10:00:00 and resumed 09:59:00 gives 60, so True; resumed 10:01:00 gives
        ' -60, so False.
        lMargin = CInt(DateDiff(DateInterval.Second, ResumeTime, SetTime))
        If (-1 * (60 / 2) <= lMargin) And (lMargin <= 60 * 2) Then
            CheckTimerResult = True
        Else
            CheckTimerResult = False
        End If
    End Function

    Public Sub CloseTimer()
        ' The handle is closed only when one is open, and phTimer is zeroed either way, so calling
        ' CloseTimer again does nothing.
        If phTimer <> CType(0, IntPtr) Then
            CloseHandle(phTimer)
        End If
        phTimer = CType(0, IntPtr)
    End Sub


    '========================================================================================
    ' 機能      : タイマー待機
    ' 返り値    : なし
    '========================================================================================
    Public Sub Wait(ByRef lNumberOfSeconds As Integer)
        Dim flt As FILETIME

        phTimer = CType(0, IntPtr)    'IntPtrは仮の型なのでここでポインタを初期化
        pbolTimerResult = False
        '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
        '＊ｎ秒後に発火するタイマー設定処理
        '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
        Dim dblRemainder As Double
        Dim dblScale As Double
        ' The name comes from the assembly, so each process running this program opens the same
        ' timer object.
        phTimer = CreateWaitableTimer(0, -1, My.Application.Info.AssemblyName & "Timer")
        ' Only a newly created timer gets the reset step; an existing timer is re-armed directly
        ' below.
        If Err.LastDllError <> ERROR_ALREADY_EXISTS Then
            '初期化
            flt.dwLowDateTime = -1
            flt.dwHighDateTime = -1
            SetWaitableTimer(phTimer, flt, 0, 0, 0, 0)  '一度破棄しないとタイマーが発火しない場合がある
        End If
        '======================================
        '32bit数値のオーバーフロー対策
        '======================================
        '定数
        dblScale = 4294967296.0# '=2^32=1+Int(&HFFFFFFFF)
        'オーバーフロー回避のための修正
        Dim dblLocalDelay As Double = lNumberOfSeconds * 1000.0# * 10000.0#
        ' For 60 s the ratio to 2^32 is about 0.14, so CInt gives 0 and the high half is -1. The
        ' low half then becomes -600,000,000, and the two halves read together as the 64-bit value
        ' -600,000,000.
        flt.dwHighDateTime = 0 - CInt(dblLocalDelay / dblScale) - 1  '上位32bit
        'dwHighDateTimeが正値だと勝手に時刻になってしまう
        dblRemainder = -dblScale * (dblLocalDelay / dblScale - Fix(dblLocalDelay / dblScale))

        '下位32bit
        If dblRemainder < -2147483648.0# Then 'vbInt32Min
            dblRemainder = dblScale + dblRemainder '負の数となる(下位32bit)
            flt.dwHighDateTime = flt.dwHighDateTime + 1
        End If

        flt.dwLowDateTime = CInt(dblRemainder) '下位32bit
        '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
        '＊タイマー設定
        '＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝＝
        SetWaitableTimer(phTimer, flt, 0, 0, 0, -1)
    End Sub
End Module
