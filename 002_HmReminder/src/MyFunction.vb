' A Windows Forms helper class that wraps Win32 window, taskbar, hotkey and atom calls along with
' process start, file and folder handling, registry-backed settings, form position persistence,
' text-encoding detection, color and key-name conversion, and error logging. The registry methods
' all read two shared fields, the root key and the section path. RegTopKey and RegSection set
' them, and so do SaveFormStyle and SetFormStyle, so whichever call ran last decides which key a
' later RegistryGet or RegistrySave touches. The file, folder, form and help methods send failures
' to InfoErrorLog, which holds messages in memory until ErrorFileName is set. SetHotKey and
' ConvKeyCodeToText read the same 1-7 modifier code.
Option Explicit On
Option Strict Off
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports Microsoft.Win32
Imports System.IO


''' <summary>
''' The registry and log state lives in instance fields, so settings made on one instance are not
''' seen by another. GetCode and CutQuote are Shared and use none of that state.
''' </summary>
Public Class MyFunction
    ''' <summary>
    ''' The error log path. While it is unset (Nothing compares equal to "" in VB), InfoErrorLog
    ''' buffers messages in memory instead of writing them.
    ''' </summary>
    Private mstrErrorFileName As String                             'エラーログファイル名

    ''' <summary>
    ''' Chooses which encoding LenB counts bytes in.
    ''' </summary>
    Public Enum LENBENCOTYPE
        lenb_SHIFTJIS
        lenb_UNICODE
    End Enum

    ''' <summary>
    ''' Chooses how FileDelete removes a file. NoMessage clears the attributes and uses Kill, so no
    ''' dialog is shown.
    ''' </summary>
    Public Enum FILEDELETEMODE
        DeletePermanently
        SendToRecycleBin
        NoMessage
    End Enum

    ''' <summary>
    ''' The values are the signed Integer forms of the predefined Win32 registry root handles.
    ''' RegistryGet and RegistrySave build a path only for HKEY_CURRENT_USER and HKEY_LOCAL_MACHINE.
    ''' </summary>
    Public Enum REGHKEY
        HKEY_CLASSES_ROOT = -2147483648
        HKEY_CURRENT_USER = -2147483647
        HKEY_LOCAL_MACHINE = -2147483646
        HKEY_USERS = -2147483645
        HKEY_PERFORMANCE_DATA = -2147483644
        HKEY_CURRENT_CONFIG = -2147483643
        HKEY_DYN_DATA = -2147483642
    End Enum

    ''' <summary>
    ''' Four sequential Integers in the same order as the Win32 RECT, so GetWindowRect and
    ''' GetClientRect can fill it ByRef.
    ''' </summary>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' 0 means no root has been chosen, and RegistryGet and RegistrySave then do nothing.
    ''' </summary>
    Private mhkeyRegTopKey As REGHKEY = 0
    ''' <summary>
    ''' The subkey path below the root. It is shared by every registry call on this instance and is
    ''' overwritten by SaveFormStyle and SetFormStyle.
    ''' </summary>
    Private mstrRegSection As String = ""



    Const HKEY_CLASSES_ROOT As Integer = -2147483648
    Const HKEY_CURRENT_USER = -2147483647
    Const HKEY_LOCAL_MACHINE = -2147483646
    Const HKEY_USERS = -2147483645
    Const HKEY_PERFORMANCE_DATA = -2147483644
    Const HKEY_CURRENT_CONFIG = -2147483643
    Const HKEY_DYN_DATA = -2147483642

    ''' <summary>
    ''' GetWindow commands. GetWindowHwnd starts with GW_CHILD to get the first child, then steps
    ''' through siblings with GW_HWNDNEXT.
    ''' </summary>
    Const GW_HWNDFIRST As Short = 0
    Const GW_HWNDLAST As Short = 1
    Const GW_HWNDNEXT As Short = 2
    Const GW_HWNDPREV As Short = 3
    Const GW_OWNER As Short = 4
    Const GW_CHILD As Short = 5

    ''' <summary>
    ''' RegisterHotKey modifier bits. Each is a separate bit, so SetHotKey can combine them by
    ''' addition, for example MOD_ALT + MOD_CONTROL = 3.
    ''' </summary>
    Const MOD_ALT = 1
    Const MOD_CONTROL = 2
    Const MOD_SHIFT = 4
    Const MOD_WIN = 8

    'プロセスアクセスタイプ
    Private Const PROCESS_ALL_ACCESS = &H1F0FFF

    'メモリ割り当て時の追加オプション
    Private Const MEM_COMMIT As Long = &H1000&

    Private Const PAGE_READWRITE As Long = &H4&

    'WM　ﾒｯｾｰｼﾞの種類
    Const WM_USER = &H400
    Const TB_BUTTONCOUNT = WM_USER + 24

    'SetPosの順序指定パラメタ（hWndInsertAfterに指定する）
    Const HWND_TOP = 0
    Const HWND_BOTTOM = 1
    ''' <summary>
    ''' The z-order targets SetTopMost passes to SetWindowPos: -1 moves the window into the topmost
    ''' band and -2 moves it out.
    ''' </summary>
    Const HWND_TOPMOST = -1
    Const HWND_NOTOPMOST = -2

    'ウインドウの表示、位置、サイズ
    Const SWP_SHOWWINDOW = &H40                         '表示
    ''' <summary>
    ''' With both flags set, SetWindowPos ignores the X, Y, cx and cy arguments, so only the z-order
    ''' changes.
    ''' </summary>
    Const SWP_NOSIZE = &H1
    Const SWP_NOMOVE = &H2

    'ウインドウスタイル（インデックス）
    Const GWL_EXSTYLE = (-20)

    '最前面表示スタイル
    Const WS_EX_TOPMOST = &H8&

    Private Declare Function GetWindow Lib "user32.dll" Alias "GetWindow" (ByVal hwnd As Integer, ByVal uCmd As Integer) As Integer
    ''' <summary>
    ''' The ANSI version. cch is the buffer size in characters, including the terminating null, so
    ''' at most cch - 1 characters are copied.
    ''' </summary>
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpstring As String, ByVal cch As Integer) As Integer
    Private Declare Function GetForegroundWindow Lib "user32" Alias "GetForegroundWindow" () As Integer
    Private Declare Function RegisterHotKey Lib "user32" Alias "RegisterHotKey" (ByVal hwnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Keys) As Integer
    Private Declare Function UnregisterHotKey Lib "user32" Alias "UnregisterHotKey" (ByVal hwnd As IntPtr, ByVal id As Integer) As Integer
    Private Declare Function GlobalAddAtom Lib "kernel32" Alias "GlobalAddAtomA" (ByVal lpString As String) As Integer
    Private Declare Function GlobalDeleteAtom Lib "kernel32" Alias "GlobalDeleteAtom" (ByVal nAtom As Integer) As Integer
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer  '複数の親として検索
    ''' <summary>
    ''' Returns the thread ID; the process ID comes back through the ByRef argument and is 0 when
    ''' the handle is not a valid window.
    ''' </summary>
    Private Declare Function GetWindowThreadProcessId Lib "user32.dll" (ByVal hWnd As Integer, ByRef lpdwProcessID As Integer) As Integer   'ウインドウのプロセスＩＤ取得
    Private Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal lngProcessId As Integer) As Integer     'プロセスアクセスハンドル取得
    Private Declare Function VirtualAllocEx Lib "kernel32.dll" (ByVal lngProcessH As Integer, ByVal lpAddress As Integer, ByVal dwSize As Integer, ByVal flAllocationType As Integer, ByVal flProtect As Integer) As Integer   '仮想メモリ空間取得
    Private Declare Function GetWindowRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Private Declare Function GetClientRect Lib "user32" (ByVal hwnd As Integer, ByRef lpRect As RECT) As Integer
    Public Declare Function EnumChildWindows Lib "User32.dll" (ByVal hWndParent As Integer, ByVal Proc As EnumChildProc, ByVal lParam As Integer) As Boolean
    ''' <summary>
    ''' Callback for EnumChildWindows. It is called once per child window, and returning False stops
    ''' the enumeration early.
    ''' </summary>
    Public Delegate Function EnumChildProc(ByVal hwnd As IntPtr, ByVal lParam As Integer) As Boolean
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    ''' <summary>
    ''' The values 0 to 3 equal ProcessWindowStyle Normal, Hidden, Minimized and Maximized, which is
    ''' why ShellEx and ShellEx2 can assign a SHEX straight to StartInfo.WindowStyle.
    ''' </summary>
    Enum SHEX
        shexWSNormal
        shexWSHidden
        shexWSMinimized
        shexWSMaximized
    End Enum

    ''' <summary>
    ''' Selects the field GetMyFileInfo returns. The two full-version entries are numbered 10 and
    ''' 11, so they sit apart from the ordinal fields.
    ''' </summary>
    Enum GMFI
        gmfiVerMajor
        gmfiVerMinor
        gmfiVerBuild
        gmfiFileDescription
        gmfiLegalCopyright
        gmfiFileName
        gmfiPath
        gmfiFullVersion = 10
        gmfiFullVersion2 = 11
    End Enum
    ''' <summary>
    ''' AllSet makes SetFormStyle restore size, position and window state. PointSet restores only
    ''' Left and Top.
    ''' </summary>
    Enum SFSSETTYPE
        AllSet
        PointSet
    End Enum
    ''' <summary>
    ''' Asks GetWindowThreadProcessId for the owning process ID up to five times and returns the
    ''' first nonzero result. A return of 0 means every attempt gave no ID.
    ''' </summary>
    Public Function GetProcessID(ByVal Handle As Integer) As Integer
        ' Handleのウインドウのプロセスハンドル取得
        Dim lngpid As Integer
        Dim intLoop As Integer

        For intLoop = 0 To 4
            lngpid = 0
            GetWindowThreadProcessId(Handle, lngpid)
            If lngpid <> 0 Then
                Return lngpid
            End If
        Next

        Return 0
    End Function
    ''' <summary>
    ''' Starts Filename with CLine as its arguments and returns the Process only if it is still
    ''' running right after the start. If it has already exited, the code falls through to L1 and
    ''' returns Nothing. Nothing is also returned when Process.Start raises an error, or returns
    ''' Nothing so that the HasExited test raises one.
    ''' </summary>
    Public Function ShellEx2(ByVal Filename As String, ByVal CLine As String, ByVal WindowStyle As SHEX) As Process
        Dim P As New Process

        With P.StartInfo
            .FileName = Filename
            .Arguments = CLine
            .CreateNoWindow = False
            .ErrorDialog = True
            .WindowStyle = WindowStyle
        End With
        On Error GoTo L1

        P = Process.Start(P.StartInfo)

        If P.HasExited = False Then
            Return P
        End If

L1:
        Return Nothing
    End Function
    ''' <summary>
    ''' True when the framework reports any network interface as up, excluding loopback and tunnel
    ''' interfaces. It says nothing about reaching a particular host.
    ''' </summary>
    Public Function IsNetworkAvailable() As Boolean
        If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The handle of the window currently in the foreground, or 0 when there is none, for example
    ''' while focus is changing.
    ''' </summary>
    Public Function GetActiveWindowHandle() As Integer
        Return GetForegroundWindow()
    End Function

    '文字コード判定.vb
    Public Shared Function GetCode(ByVal byts() As Byte) As Encoding
        ' Guesses the encoding of a byte array in stages: control bytes first, then ISO-2022-JP
        ' escape sequences, then counts of valid Shift-JIS, EUC-JP and UTF-8 multibyte sequences.
        ' A Nothing array raises a NullReferenceException, because there is no error handler here.
        Dim Len As Integer = byts.Length  'byts.Lengthはbytsの大きさ

        Dim countB_ZERO As Integer        'ジャッジ用
        Dim countB_ZERO_k As Integer      'ジャッジ用
        Dim count_sjis As Integer = 0     'ジャッジ用
        Dim count_euc As Integer = 0      'ジャッジ用
        Dim count_utf8 As Integer = 0     'ジャッジ用

        Dim b, bb As Byte               '文字調査用
        Dim i As Integer
        '基本
        '制御文字[00-06][7F][FF]
        For i = 0 To Len - 1    'byts.Lengthはbytsの大きさ
            ' Bytes 0-6, 127 and 255 are treated as control bytes. A single one anywhere sends the
            ' array to the UTF-16 or binary decision below.
            If (byts(i) <= 6) OrElse (byts(i) = 127) OrElse (byts(i) = 255) Then
                countB_ZERO += 1
                ' A zero counts as a possible UTF-16 half only when it is not the last byte and
                ' follows a byte of 127 or less. For 41 00 42 00, the zero at index 1 counts but
                ' the one at index 3 does not, so countB_ZERO_k becomes 1.
                If (Len - 1 > i) AndAlso (byts(i) = 0) AndAlso (i > 0) AndAlso (byts(i - 1) <= 127) Then   'Len=256(0~255のため)byts.Length-1はbytsの大きさ-1
                    countB_ZERO_k += 1
                End If
            End If
        Next

        'バイナリ
        If countB_ZERO > 0 Then
            ' Control bytes with at least one counted zero give little-endian UTF-16
            ' (Encoding.Unicode). Otherwise the data is treated as binary and Nothing is returned,
            ' so callers must allow for Nothing.
            If countB_ZERO_k > 0 Then                      '2015/04/20追加
                Return Encoding.Unicode
            Else
                Return Nothing
            End If
        Else
            'JISX0201	ISO2022-JP	転送用
            For i = 0 To Len - 2    'byts.Lengthはbytsの大きさ
                b = byts(i)
                bb = byts(i + 1)
                If b = &H1B Then
                    ' ESC followed by a byte of 128 or more returns ASCII at once and ends the
                    ' detection.
                    If 128 <= bb Then
                        '2015/04/20追加
                        Return System.Text.Encoding.ASCII
                    ElseIf (Len - 2 > i) AndAlso (bb = &H24 AndAlso byts(i + 2) = &H40) Then      'Len=256(0~255のため)byts.Length-2はbytsの大きさ-2
                        '2015/04/20追加
                        Return System.Text.Encoding.GetEncoding(50220)
                    ElseIf (Len - 2 > i) AndAlso (bb = &H24 AndAlso byts(i + 2) = &H42) _
                      OrElse (Len - 5 > i) AndAlso (bb = &H26 AndAlso byts(i + 2) = &H40 AndAlso byts(i + 3) = &H1B AndAlso byts(i + 4) = &H24 AndAlso byts(i + 5) = &H42) Then     'Len=256(0~255のため)byts.Length-2,byts.Length-5はbytsの大きさ-2,bytsの大きさ-5
                        '2015/04/20追加
                        Return System.Text.Encoding.GetEncoding(50220)
                    ElseIf (Len - 3 > i) AndAlso (bb = &H24 AndAlso byts(i + 2) = &H28 AndAlso byts(i + 3) = &H44) Then             'Len=256(0~255のため)byts.Length-3はbytsの大きさ-3
                        '2015/04/20追加
                        Return System.Text.Encoding.GetEncoding(50220)
                    ElseIf (Len - 2 > i) AndAlso (bb = &H28) _
                         AndAlso (byts(i + 2) = &H42 OrElse byts(i + 2) = &H4A) Then                                       'Len=256(0~255のため)byts.Length-2はbytsの大きさ-2
                        '2015/04/20追加
                        Return System.Text.Encoding.GetEncoding(50220)
                    ElseIf (Len - 2 > i) AndAlso (bb = &H28 AndAlso byts(i + 2) = &H49) Then                                  'Len=256(0~255のため)byts.Length-2はbytsの大きさ-2
                        '2015/04/20追加
                        Return System.Text.Encoding.GetEncoding(50220)
                    End If
                End If
            Next i


            'シフトＪＩＳ
            For i = 0 To Len - 2    'byts.Lengthはbytsの大きさ
                ' Counts bytes in valid Shift-JIS pairs: a lead byte of 81-9F or E0-FC followed by
                ' a trail byte of 40-7E or 80-FC. The i += 1 inside the loop, plus the loop's own
                ' step, skips the trail byte so it is not read again as a lead. The last byte is
                ' never read as a lead.
                b = byts(i)
                bb = byts(i + 1)
                If (b >= &H81) AndAlso (b <= &H9F) OrElse (b >= &HE0) AndAlso (b <= &HFC) Then
                    If (bb >= &H40) AndAlso (bb <= &H7E) OrElse (bb >= &H80) AndAlso (bb <= &HFC) Then
                        count_sjis += 2
                        i += 1
                    End If
                End If
            Next i

            'EUC
            For i = 0 To Len - 2    'byts.Lengthはbytsの大きさ
                ' Counts EUC-JP sequences: two bytes both in A1-FE, 8E followed by A1-DF, or 8F
                ' followed by two bytes in A1-FE. A matched sequence is skipped whole so that none
                ' of its bytes is counted twice.
                b = byts(i)
                bb = byts(i + 1)

                If (b >= &HA1) AndAlso (b <= &HFE) AndAlso (bb >= &HA1) AndAlso (bb <= &HFE) _
                OrElse (b = &H8E) AndAlso (bb >= &HA1) AndAlso (bb <= &HDF) Then
                    count_euc += 2
                    i += 1
                ElseIf (Len - 2 > i) AndAlso (b = &H8F) AndAlso (bb >= &HA1) AndAlso (bb <= &HFE) _
                 AndAlso (byts(i + 2) >= &HA1) AndAlso (byts(i + 2) <= &HFE) Then
                    count_euc += 3
                    i += 2
                End If
            Next i

            'UTF8
            For i = 0 To Len - 2    'byts.Lengthはbytsの大きさ
                ' Counts two-byte (C0-DF then 80-BF) and three-byte (E0-EF then two of 80-BF)
                ' UTF-8 sequences. For E3 81 82, the Shift-JIS count gets 2 from E3 81, EUC gets 0
                ' and UTF-8 gets 3, so UTF-8 wins.
                b = byts(i)
                bb = byts(i + 1)

                If (b >= &HC0) AndAlso (b <= &HDF) AndAlso (bb >= &H80) AndAlso (bb <= &HBF) Then
                    count_utf8 += 2
                    i += 1
                ElseIf (Len - 2 > i) AndAlso (b >= &HE0) AndAlso (b <= &HEF) AndAlso (bb >= &H80) AndAlso (bb <= &HBF) _
                        AndAlso (byts(i + 2) >= &H80) AndAlso (byts(i + 2) <= &HBF) Then
                    count_utf8 += 3
                    i += 2
                End If
            Next i


            'それぞれの文字数を比較する
            If count_euc > count_sjis AndAlso count_euc > count_utf8 Then
                ' The single largest count wins. The comparisons are strict, so any tie falls
                ' through to the final branch.
                Return System.Text.Encoding.GetEncoding(51932)
            ElseIf count_sjis > count_euc AndAlso count_sjis > count_utf8 Then
                Return System.Text.Encoding.GetEncoding(932)
            ElseIf count_utf8 > count_euc AndAlso count_utf8 > count_sjis Then
                Return System.Text.Encoding.UTF8
            Else
                ' Reached on any tie. This includes plain ASCII and an empty array, where all
                ' three counts are 0, so those inputs come back as code page 932 (Shift-JIS).
                Return System.Text.Encoding.GetEncoding(932)
            End If
        End If
    End Function

    ''' <summary>
    ''' Reports a 64-bit Windows by checking whether a SysWOW64 folder exists inside the Windows
    ''' folder. If GetWindowsFolder fails, the path built from it will not exist, so the result is
    ''' False.
    ''' </summary>
    Public Function IsX64() As Boolean
        On Error Resume Next
        Dim WinFolder As String 'WINDOWSフォルダ
        Dim SysFolder As String 'SysWOW64フォルダ
        WinFolder = GetWindowsFolder()
        SysFolder = WinFolder & "\SysWOW64"
        If CheckFolder(SysFolder) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function CheckTaskBarTopMost(ByVal TBHwnd As Integer) As Boolean
        Dim WindowExStyle As Long
        Dim TopMostBit As Long
        ' Reads the window's extended style (GWL_EXSTYLE) and tests the WS_EX_TOPMOST bit (8); any
        ' nonzero result means the window is topmost.
        WindowExStyle = GetWindowLong(TBHwnd, GWL_EXSTYLE)
        TopMostBit = WindowExStyle And WS_EX_TOPMOST
        If TopMostBit = 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Looks up the top-level window whose class is Shell_TrayWnd, the Windows taskbar. Returns 0
    ''' if it is not found.
    ''' </summary>
    Public Function GetTaskBarHwnd() As Integer
        Dim Hwnd As Integer

        Hwnd = FindWindowEx(0, 0, "Shell_TrayWnd", vbNullString)
        Return Hwnd
    End Function
    ''' <summary>
    ''' Changes only the z-order of WHwnd. A nonzero SetWindowPos result is reported as True.
    ''' </summary>
    Public Function SetTopMost(ByVal WHwnd As Long, ByVal SetMode As Boolean) As Boolean
        Select Case SetMode
            Case True
                Return SetWindowPos(WHwnd, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE) <> 0
            Case False
                Return SetWindowPos(WHwnd, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE) <> 0
        End Select
    End Function
    ''' <summary>
    ''' Returns False without touching IPoint or ISize when the taskbar window is not found.
    ''' </summary>
    Public Function GetTaskBarSize(ByRef IPoint As Point, ByRef ISize As Size) As Boolean
        Dim Hwnd As Integer

        Hwnd = FindWindowEx(0, 0, "Shell_TrayWnd", vbNullString)
        If Hwnd = 0 Then
            Return (False)
        End If

        Dim RT As New RECT
        GetWindowRect(Hwnd, RT)

        IPoint.X = RT.Left
        IPoint.Y = RT.Top

        ' Converts the screen RECT to a corner and a size. A RECT of 0, 1040, 1920, 1080 gives
        ' IPoint (0, 1040) and ISize 1920 x 40.
        ISize.Width = RT.Right - RT.Left
        ISize.Height = RT.Bottom - RT.Top

        Return (True)

    End Function
    ''' <summary>
    ''' Follows the window-class chain Shell_TrayWnd, TrayNotifyWnd, SysPager, ToolbarWindow32, with
    ''' each lookup using the previous handle as its parent, and reports the toolbar's screen
    ''' rectangle like GetTaskBarSize does.
    ''' </summary>
    Public Function GetShellTraySize(ByRef IPoint As Point, ByRef ISize As Size) As Boolean
        Dim Hwnd As Integer
        Dim ToolHwnd As Integer

        Hwnd = FindWindowEx(0, 0, "Shell_TrayWnd", vbNullString)
        Hwnd = FindWindowEx(Hwnd, 0, "TrayNotifyWnd", vbNullString)
        Hwnd = FindWindowEx(Hwnd, 0, "SysPager", vbNullString)
        ' Only this last handle is tested. A False result therefore means the toolbar itself was
        ' not found, whichever step of the chain missed.
        ToolHwnd = FindWindowEx(Hwnd, 0, "ToolbarWindow32", vbNullString)
        If ToolHwnd = 0 Then
            Return (False)
        End If

        Dim RT As New RECT
        GetWindowRect(ToolHwnd, RT)

        IPoint.X = RT.Left
        IPoint.Y = RT.Top

        ISize.Width = RT.Right - RT.Left
        ISize.Height = RT.Bottom - RT.Top

        Return True
    End Function
    ''' <summary>
    ''' MaskKeyCode is the code frmSetupWin stores: 1 Shift, 2 Ctrl, 3 Ctrl+Shift, 4 Alt, 5 Ctrl+Alt,
    ''' 6 Alt+Shift, 7 all three. It is mapped to the RegisterHotKey MOD_ flags. Any value outside
    ''' 1-7 registers the key with no modifier. ConvKeyCodeToText reads the same code.
    ''' </summary>
    Public Function SetHotKey(ByVal HWnd As IntPtr, ByVal HotKeyID As Integer, ByVal MaskKeyCode As Integer, ByVal KeyCode As Integer) As Boolean
        Dim Modifiers As Integer = 0

        Select Case MaskKeyCode
            Case 1
                Modifiers = MOD_SHIFT
            Case 2
                Modifiers = MOD_CONTROL
            Case 3
                Modifiers = MOD_CONTROL + MOD_SHIFT
            Case 4
                Modifiers = MOD_ALT
            Case 5
                Modifiers = MOD_ALT + MOD_CONTROL
            Case 6
                Modifiers = MOD_ALT + MOD_SHIFT
            Case 7
                Modifiers = MOD_ALT + MOD_CONTROL + MOD_SHIFT
        End Select

        ' RegisterHotKey returns nonzero on success and fails when the combination is already
        ' registered. The same HWnd and HotKeyID must be passed to DeleteHotKey to remove the
        ' registration.
        If RegisterHotKey(HWnd, HotKeyID, Modifiers, KeyCode) Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function DeleteHotKey(ByVal HWnd As IntPtr, ByVal HotKeyID As Integer) As Boolean

        If UnregisterHotKey(HWnd, HotKeyID) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Adds AtomKey to the global atom table and returns the atom, or 0 if the add fails. Adding
    ''' the same string again returns the same atom with its reference count raised, so each
    ''' MakeAtomID needs a matching DeleteAtomID.
    ''' </summary>
    Public Function MakeAtomID(ByVal AtomKey As String) As Integer
        Dim AtomID As Integer

        AtomID = GlobalAddAtom(AtomKey)

        Return (AtomID)
    End Function
    Public Function DeleteAtomID(ByVal AtomID As Integer) As Boolean
        Dim Ret As Integer

        Ret = GlobalDeleteAtom(AtomID)
        ' GlobalDeleteAtom returns 0 on success and the atom on failure, so the result is
        ' inverted: 0 becomes True.
        If Ret = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Maps the day of the month to a week slot using floating-point division by 7: days 1-7 give
    ''' 1, 8-14 give 2, 15-21 give 3, 22-28 give 4 and 29-31 give 5. For day 15, 15 / 7 is about
    ''' 2.14, which fails the &lt;= 2 test and passes the &lt;= 3 test.
    ''' </summary>
    Public Function GetMWeekIndex(ByVal ADate As Date) As Integer
        Dim P_Day As Integer

        P_Day = ADate.Day

        If P_Day / 7 <= 1 Then
            Return 1
        ElseIf P_Day / 7 <= 2 Then
            Return 2
        ElseIf P_Day / 7 <= 3 Then
            Return 3
        ElseIf P_Day / 7 <= 4 Then
            Return 4
        ElseIf P_Day / 7 <= 5 Then
            Return 5
        End If

    End Function
    ''' <summary>
    ''' Replaces every case-insensitive occurrence of OldStr in AText with NewStr and returns the
    ''' new string.
    ''' </summary>
    Public Function ConvMacro(ByVal AText As String, ByVal OldStr As String, ByVal NewStr As String) As String
        Dim WKStr As String = ""
        Dim WKIndex As Integer = 0
        Dim OLDSTRLen As Integer = 0
        WKStr = AText

        ' An empty OldStr would match at every position, so empty input comes back unchanged and
        ' the loop is never entered.
        If WKStr = "" OrElse OldStr = "" Then
            Return WKStr
        End If
        OLDSTRLen = Len(OldStr)

        Do
            ' The match is case-insensitive (CompareMethod.Text), and each search starts after the
            ' text just put in, so NewStr is never searched again.
            WKIndex = InStr(WKIndex + 1, WKStr, OldStr, CompareMethod.Text)
            If WKIndex = 0 Then
                Exit Do
            End If
            ' Rebuilds the string around the match. For "a,b,c" with OldStr "," and NewStr "XY",
            ' the first match at 2 gives "aXYb,c"; WKIndex becomes 2 + 2 - 1 = 3, so the next
            ' search starts at 4 and finds the comma at 5.
            WKStr = Left(WKStr, WKIndex - 1) & NewStr & Mid(WKStr, WKIndex + OLDSTRLen)
            WKIndex = WKIndex + Len(NewStr) - 1
        Loop

        Return WKStr
    End Function
    ''' <summary>
    ''' Maps comma, double quote and single quote to Chr(1), Chr(2) and Chr(3), in that order.
    ''' ConvMacroDecode reverses the mapping, and the round trip returns the input only if the input
    ''' holds none of those three control characters.
    ''' </summary>
    Public Function ConvMacroEncode(ByVal str As String) As String
        str = ConvMacro(str, ",", Chr(1))
        str = ConvMacro(str, Chr(34), Chr(2))
        str = ConvMacro(str, "'", Chr(3))

        Return str
    End Function
    ''' <summary>
    ''' The inverse of ConvMacroEncode. Each control character maps back to exactly one of the three
    ''' symbols, so the order of the three calls does not matter here.
    ''' </summary>
    Public Function ConvMacroDecode(ByVal str As String) As String
        str = ConvMacro(str, Chr(1), ",")
        str = ConvMacro(str, Chr(2), Chr(34))
        str = ConvMacro(str, Chr(3), "'")

        Return str
    End Function

    Public Sub MoveDesktopCenter(ByVal ActiveForm As Form)
        On Error Resume Next
        Dim PX As Integer = 0
        Dim PY As Integer = 0

        ' Centers the form within the working-area size, which leaves out the taskbar. A 1920 x
        ' 1040 area and an 800 x 600 form give (560, 220). The division yields a Double that is
        ' rounded on assignment to Integer. The area's own origin is not added.
        PX = (My.Computer.Screen.WorkingArea.Width - ActiveForm.Width) / 2
        PY = (My.Computer.Screen.WorkingArea.Height - ActiveForm.Height) / 2

        Dim NewP As New Point
        NewP.X = PX
        NewP.Y = PY

        ActiveForm.Location = NewP

    End Sub
    Public Function LOWORD(ByVal IntValue As Integer) As Integer
        On Error Resume Next
        ' Keeps the low 16 bits as an unsigned value: &H00030005 gives 5.
        Return (IntValue And &HFFFF)
    End Function
    Public Function HIWORD(ByVal IntValue As Integer) As Integer
        On Error Resume Next
        ' The shift copies the sign bit, so the mask is needed. &H00030005 gives 3, and -1 gives
        ' 65535 rather than -1.
        Return ((IntValue >> 16) And &HFFFF)
    End Function
    Public Function GetSystemFolder() As String
        On Error Resume Next
        Dim PathF As String 'システムフォルダ

        PathF = Environment.GetFolderPath(Environment.SpecialFolder.System)

        Return PathF
    End Function
    ''' <summary>
    ''' The Windows folder is taken as the parent of the System folder, so C:\Windows\System32 gives
    ''' C:\Windows.
    ''' </summary>
    Public Function GetWindowsFolder() As String
        On Error Resume Next
        Dim PathF As String 'システムフォルダ
        Dim RPathF As String 'WINDOWSフォルダ

        PathF = Environment.GetFolderPath(Environment.SpecialFolder.System)
        RPathF = IO.Path.GetDirectoryName(PathF)

        Return RPathF
    End Function
    ''' <summary>
    ''' Creates ShortcutTitle.lnk on the current user's desktop through the late-bound WScript.Shell
    ''' COM object, pointing at AppPath with AppCommand as arguments. It returns True with
    ''' ResultPath set to the .lnk path. Any COM or file error jumps to e, which clears ResultPath
    ''' and returns False.
    ''' </summary>
    Public Function CreateShortcut(ByVal ShortcutTitle As String, ByVal AppPath As String, ByVal AppCommand As String, ByVal ShortcutKey As String, ByVal IconInfo As String, ByRef ResultPath As String) As Boolean
        On Error GoTo e

        Dim WSH As Object
        WSH = CreateObject("WScript.Shell")
        If WSH Is Nothing Then
            Return (False)
        End If
        Dim DesktopFolder As String = WSH.SpecialFolders.Item("Desktop")
        With WSH.CreateShortcut(DesktopFolder & "\" & ShortcutTitle & ".lnk")  'ショートカット名を指定
            .TargetPath = AppPath   'リンク先（実行ファイル）を指定
            .Arguments = AppCommand   '実行時の引数を指定
            ' ShortcutKey is passed to WSH as it is, so it must be in the form WScript.Shell
            ' accepts, or "" for none.
            .Hotkey = ShortcutKey    'ホットキーを指定（任意）
            If IconInfo <> "" Then
                .IconLocation = IconInfo  'アイコンを指定（任意）
            End If
            .Save()                 'ショートカットを保存
        End With
        WSH = Nothing

        ResultPath = DesktopFolder & "\" & ShortcutTitle & ".lnk"

        Return (True)

e:
        ResultPath = ""
        Return (False)

    End Function

    ''' <summary>
    ''' Copies BasePath\FileName to CopyPath\FileName and returns True only if the copy exists
    ''' afterwards. If OverWriteFlg is False and the target exists, CopyFile raises an error; that
    ''' and any other error go to L1, which logs it, and the function then returns its default
    ''' False.
    ''' </summary>
    Public Function FileCopy(ByVal FileName As String, ByVal BasePath As String, ByVal CopyPath As String, ByVal OverWriteFlg As Boolean) As Boolean
        ' ファイルをコピーする
        On Error GoTo L1
        Dim BaseFullPath As String
        Dim CopyFullPath As String
        Dim FileAttr As Double
        FileAttr = 0

        ' ファイルを指定された場所にコピーする
        BaseFullPath = BasePath & "\" & FileName
        CopyFullPath = CopyPath & "\" & FileName
        My.Computer.FileSystem.CopyFile(BaseFullPath, CopyFullPath, OverWriteFlg)
        If FileCheck(CopyFullPath, FileAttr) Then
            Return True
        End If

        Return False

L1:
        InfoErrorLog("MF:FILECOPY(" & FileName & ", " & BasePath & ", " & CopyPath & ", " & OverWriteFlg & ")" & Err.Number & ":" & Err.Description)
    End Function

    ''' <summary>
    ''' Deletes Folder together with all its contents and returns True only if it is gone
    ''' afterwards. A missing folder makes DeleteDirectory raise an error, which is logged at L1,
    ''' and the function returns False.
    ''' </summary>
    Public Function FolderDelete(ByVal Folder As String) As Boolean
        ' フォルダを削除する
        On Error GoTo L1
        Dim Attr As Double
        ' フォルダを削除する
        My.Computer.FileSystem.DeleteDirectory(Folder, FileIO.DeleteDirectoryOption.DeleteAllContents)
        If FolderCheck(Folder, Attr) Then
            Return False
        End If

        Return True

L1:
        InfoErrorLog("MF:FOLDERDELETE()" & Err.Number & ":" & Err.Description)
    End Function

    ''' <summary>
    ''' Returns True at once if Folder exists. Otherwise it creates the folder, with any missing
    ''' parent folders, and returns the result of a second check. On Error Resume Next lets a failed
    ''' CreateDirectory fall through to that check, which then returns False.
    ''' </summary>
    Public Function FolderCreate(ByVal Folder As String) As Boolean
        ' フォルダを作成する
        On Error Resume Next
        Dim FileAttr As Double
        FileAttr = 0

        If FolderCheck(Folder, FileAttr) Then
            Return True
        End If
        My.Computer.FileSystem.CreateDirectory(Folder)
        If FolderCheck(Folder, FileAttr) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Reports whether Folder exists and, only when it does, stores its attributes from GetAttr in
    ''' FileAttr. When it does not exist, FileAttr keeps whatever value the caller passed in.
    ''' </summary>
    Public Function FolderCheck(ByVal Folder As String, ByRef FileAttr As Double) As Boolean
        ' フォルダをチェックする
        If My.Computer.FileSystem.DirectoryExists(Folder) Then
            FileAttr = GetAttr(Folder)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Turns an HTML RRGGBB string, with or without a #, into an Integer in Win32 BGR byte order
    ''' (0x00BBGGRR).
    ''' </summary>
    Public Function HTMLColorToInt32(ByVal ColorString As String) As Integer
        On Error Resume Next

        If "#" = Left(ColorString, 1) Then
            ColorString = Mid(ColorString, 2)
        End If

        Dim R As String
        Dim G As String
        Dim B As String

        Dim Len As Integer = Strings.Len(ColorString)

        If Len < 6 Then
            ' Short input is padded with zeros on the left to six digits, so "F00" becomes
            ' "000F00", which gives R 00, G 0F, B 00.
            ColorString = StrDup(6 - Len, "0") & ColorString
        End If
        R = Left(ColorString, 2)
        G = Mid(ColorString, 3, 2)
        B = Mid(ColorString, 5)

        ' The channels are joined in the order B, G, R. "#FF8000" becomes "&H0080FF", which Val
        ' reads as 33023.
        Return Val("&H" & B & G & R)

    End Function
    ''' <summary>
    ''' Builds a six-digit RRGGBB hex string with each channel padded to two digits and no #, so
    ''' Color(255, 128, 0) gives "FF8000". The alpha channel is dropped. HTMLColorToColorObject
    ''' reads this form back.
    ''' </summary>
    Public Function ColorObjectToHTMLColor(ByVal ColorObject As Color) As String
        On Error Resume Next
        Dim R As String
        Dim G As String
        Dim B As String

        R = Hex(ColorObject.R)
        If Len(R) = 1 Then
            R = "0" & R
        End If
        G = Hex(ColorObject.G)
        If Len(G) = 1 Then
            G = "0" & G
        End If
        B = Hex(ColorObject.B)
        If Len(B) = 1 Then
            B = "0" & B
        End If

        Dim HTMLColor As String

        HTMLColor = R & G & B

        Return HTMLColor

    End Function
    Public Function HTMLColorToColorObject(ByVal ColorString As String) As Color
        On Error Resume Next

        If "#" = Left(ColorString, 1) Then
            ColorString = Mid(ColorString, 2)
        End If

        Dim R As String
        Dim G As String
        Dim B As String
        Dim ColorObject As Color

        Dim Len As Integer = Strings.Len(ColorString)

        If Len < 6 Then
            ColorString = StrDup(6 - Len, "0") & ColorString
        End If
        R = Left(ColorString, 2)
        G = Mid(ColorString, 3, 2)
        B = Mid(ColorString, 5)
        ' Uses the same parsing as HTMLColorToInt32 but keeps R, G, B order and returns an opaque
        ' Color, so "#FF8000" gives R 255, G 128, B 0.
        ColorObject = Color.FromArgb(Val("&H" & R), Val("&H" & G), Val("&H" & B))
        Return ColorObject
    End Function


    ''' <summary>
    ''' Returns every descendant of top in depth-first pre-order, without top itself. A form holding
    ''' a Panel that contains a Button, followed by a TextBox, gives Panel, Button, TextBox.
    ''' </summary>
    Public Function GetAllControls(ByVal top As Control) As Control()
        On Error Resume Next
        Dim controls As New ArrayList
        Dim ctrl As Control
        Dim ControlEnumerator As IEnumerator = top.Controls.GetEnumerator()

        While ControlEnumerator.MoveNext()
            ctrl = CType(ControlEnumerator.Current, Control)
            controls.Add(ctrl)
            ' The recursive call adds the whole subtree of ctrl right after ctrl, before the next
            ' sibling, which produces the pre-order.
            controls.AddRange(GetAllControls(ctrl))
        End While

        If TypeOf ControlEnumerator Is IDisposable Then
            TryCast(ControlEnumerator, IDisposable).Dispose()
        End If
        Dim buf As Array = controls.ToArray(GetType(Control))
        Return CType(buf, Control())
    End Function
    ''' <summary>
    ''' Shows HelpString as a popup. If the mouse is over AControl, the popup appears at the cursor;
    ''' otherwise it appears at the bottom center of the control. Any error is logged.
    ''' </summary>
    Public Sub ShowPopupHelp(ByVal AControl As Control, ByVal HelpString As String)
        On Error GoTo Err
        Dim PPoint As Point
        Dim CPoint As Point

        ' マウスがコントロールに乗っているかチェックする
        Dim P As Point = System.Windows.Forms.Control.MousePosition ' マウスのスクリーン座標

        CPoint = AControl.PointToClient(P) ' マウス座標をコントロール座標へ
        If AControl.ClientRectangle.Contains(CPoint) Then ' マウスがコントロールに乗っているか??
            ' マウスがコントロールに良る場合、マウスの位置にポップアップを表示する
            Help.ShowPopup(AControl, HelpString, P)
        Else
            ' The anchor is in client coordinates, at half the width and the full height. For a
            ' 100 x 20 control that is (50, 20), which PointToScreen then turns into screen
            ' coordinates.
            PPoint = New Point(AControl.Size.Width / 2, AControl.Size.Height)
            P = AControl.PointToScreen(PPoint)
            Help.ShowPopup(AControl, HelpString, P)
        End If

        Exit Sub
Err:
        InfoErrorLog("MF:SPH(" & AControl.Name & ", " & HelpString & ")")
        Exit Sub
    End Sub
    ''' <summary>
    ''' Builds a readable label from a virtual-key code and the modifier code that SetHotKey uses.
    ''' KeyCode 65 with ShiftCode 5 gives "Ctrl+Alt+A". A ShiftCode outside 1-7 adds no prefix.
    ''' </summary>
    Public Function ConvKeyCodeToText(ByVal KeyCode As Integer, ByVal ShiftCode As Integer) As String
        Dim Ret As String
        Select Case ShiftCode
            Case 1
                Ret = "Shift+"
            Case 2
                Ret = "Ctrl+"
            Case 3
                Ret = "Ctrl+Shift+"
            Case 4
                Ret = "Alt+"
            Case 5
                Ret = "Ctrl+Alt+"
            Case 6
                Ret = "Alt+Shift+"
            Case 7
                Ret = "Ctrl+Alt+Shift+"
            Case Else
                Ret = ""
        End Select

        Select Case KeyCode
            Case 96
                Ret = Ret & "num0"
            Case 97
                Ret = Ret & "num1"
            Case 98
                Ret = Ret & "num2"
            Case 99
                Ret = Ret & "num3"
            Case 100
                Ret = Ret & "num4"
            Case 101
                Ret = Ret & "num5"
            Case 102
                Ret = Ret & "num6"
            Case 103
                Ret = Ret & "num7"
            Case 104
                Ret = Ret & "num8"
            Case 105
                Ret = Ret & "num9"
            Case 106
                Ret = Ret & "num*"
            Case 107
                Ret = Ret & "num+"
            Case 109
                Ret = Ret & "num-"
            Case 110
                Ret = Ret & "num."
            Case 111
                Ret = Ret & "num/"
            Case 112
                Ret = Ret & "F1"
            Case 113
                Ret = Ret & "F2"
            Case 114
                Ret = Ret & "F3"
            Case 115
                Ret = Ret & "F4"
            Case 116
                Ret = Ret & "F5"
            Case 117
                Ret = Ret & "F6"
            Case 118
                Ret = Ret & "F7"
            Case 119
                Ret = Ret & "F8"
            Case 120
                Ret = Ret & "F9"
            Case 121
                Ret = Ret & "F10"
            Case 122
                Ret = Ret & "F11"
            Case 123
                Ret = Ret & "F12"
            Case 186
                Ret = Ret & ":"
            Case 187
                Ret = Ret & ";"
            Case 188
                Ret = Ret & ","
            Case 189
                Ret = Ret & "-"
            Case 190
                Ret = Ret & "."
            Case 191
                Ret = Ret & "/"
            Case 192
                Ret = Ret & "@"
            Case 219
                Ret = Ret & "["
            Case 220
                Ret = Ret & "\"
            Case 221
                Ret = Ret & "]"
            Case 222
                Ret = Ret & "^"
            Case Else
                ' Codes not listed above are shown as their character code in upper case. This
                ' gives the right label for letters 65-90 and digits 48-57, whose virtual-key
                ' codes equal their character codes.
                Ret = Ret & UCase(Chr(KeyCode))
        End Select

        Return Ret
    End Function
    Public Function MakeHTMLHelpCmdLine(ByVal HTMLHelpFileName As String, Optional ByRef HelpID As String = "") As String
        Dim Ret As String

        If HelpID <> "" Then
            Ret = "hh.exe mk:@MSITStore:" & HTMLHelpFileName & "::/html/" & HelpID & ".html"

        Else
            Ret = "hh.exe mk:@MSITStore:" & HTMLHelpFileName
        End If

        Return Ret
    End Function
    Public Function PixelToMill(ByVal PixelValue As Integer) As Integer
        On Error GoTo Err
        ' Assumes 96 pixels per inch and 25.4 mm per inch. 96 pixels gives 25.4, which becomes 25
        ' when it is converted to the Integer result.
        Return PixelValue * 254 / 10 / 96
        Exit Function
Err:
        InfoErrorLog("MF:PTM(" & Err.Number & ":" & Err.Description & ")")
        Exit Function
    End Function
    ''' <summary>
    ''' The inverse of PixelToMill at 96 DPI. 25 mm gives 25 * 960 / 254, about 94.49, which becomes
    ''' 94. Rounding both ways means a round trip may not return the starting value.
    ''' </summary>
    Public Function MillToPixel(ByVal MMValue As Integer) As Integer
        On Error Resume Next
        Return MMValue * 96 * 10 / 254
    End Function
    ''' <summary>
    ''' Returns the device context of the named printer, or of the default printer when PrinterName
    ''' is "", taken from its measurement Graphics. The handle is narrowed to Integer.
    ''' </summary>
    Public Function GetPrinterHDC(Optional ByVal PrinterName As String = "") As Integer
        On Error Resume Next
        Dim doc As Drawing.Printing.PrintDocument = New Drawing.Printing.PrintDocument()
        If PrinterName <> "" Then
            doc.PrinterSettings.PrinterName = PrinterName
        End If
        Dim g As Drawing.Graphics = doc.PrinterSettings.CreateMeasurementGraphics()
        Dim hdc As IntPtr = g.GetHdc()
        Return CInt(hdc)
    End Function
    ''' <summary>
    ''' Walks the direct children of StartHwnd in z-order and returns the first one whose window
    ''' text starts with WindowText, or 0 when none match. Grandchildren are not searched.
    ''' </summary>
    Public Function GetWindowHwnd(ByRef StartHwnd As Integer, ByRef WindowText As String) As Integer
        On Error Resume Next
        Dim TitleBuf As String
        Dim Hwnd As Integer

        Hwnd = GetWindow(StartHwnd, GW_CHILD)
        Do While Hwnd <> 0
            TitleBuf = Space(256)
            Call GetWindowText(Hwnd, TitleBuf, 255)

            ' This is a prefix test: "Save" matches a window titled "Save As". An empty WindowText
            ' matches the first child.
            If WindowText = Left$(TitleBuf, Len(WindowText)) Then
                Return (Hwnd)
            End If

            Hwnd = GetWindow(Hwnd, GW_HWNDNEXT)
        Loop
        Return 0
    End Function

    ''' <summary>
    ''' The file counterpart of FolderCheck. FileAttr is set only when the file exists.
    ''' </summary>
    Private Function FileCheck(ByVal Filename As String, ByRef FileAttr As Double) As Boolean
        ' ファイルをチェックする
        On Error Resume Next

        If My.Computer.FileSystem.FileExists(Filename) = True Then
            FileAttr = GetAttr(Filename)
            Return True
        Else
            Return False
        End If

    End Function

    Public Sub SaveFormStyle(ByVal AForm As System.Windows.Forms.Form, ByVal BaseSection As String)
        ' Every registry read and write in this class uses the shared section fields. Setting them
        ' here redirects any later RegistryGet or RegistrySave to HKCU\<BaseSection>\WSize\<form
        ' name>.
        mhkeyRegTopKey = REGHKEY.HKEY_CURRENT_USER
        mstrRegSection = BaseSection & "\WSize\" & AForm.Name

        With AForm
            ' While maximized, only State is written. The Left, Top, Width and Height from the
            ' last normal-state save stay in place, so a later restore brings back the
            ' un-maximized bounds. While minimized nothing is written, so the form does not come
            ' back off screen or minimized.
            If .WindowState = FormWindowState.Maximized Then
                RegistrySave("State", CInt(.WindowState))
            ElseIf .WindowState = FormWindowState.Normal Then
                RegistrySave("Left", .Left)
                RegistrySave("Top", .Top)
                RegistrySave("Width", .Width)
                RegistrySave("Height", .Height)
                RegistrySave("State", CInt(.WindowState))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Points the shared registry fields at the same HKCU key that SaveFormStyle writes, then reads
    ''' back from it. Any value that is missing falls back to DefSize, DefPoint or
    ''' FormWindowState.Normal. Errors are logged and the remaining settings are skipped.
    ''' </summary>
    Public Sub SetFormStyle(ByVal AForm As System.Windows.Forms.Form, _
                            ByVal BaseSection As String, _
                            ByVal SetType As SFSSETTYPE, _
                            ByVal DefPoint As Point, ByVal DefSize As Size)
        On Error GoTo eL1
        mhkeyRegTopKey = REGHKEY.HKEY_CURRENT_USER
        mstrRegSection = BaseSection & "\WSize\" & AForm.Name

        With AForm
            Select Case SetType
                Case SFSSETTYPE.AllSet
                    .Width = CInt(RegistryGet("Width", DefSize.Width))
                    .Height = CInt(RegistryGet("Height", DefSize.Height))
                    .Left = CInt(RegistryGet("Left", DefPoint.X))
                    .Top = CInt(RegistryGet("Top", DefPoint.Y))
                    ' State is applied last, so the stored normal bounds are already in place when
                    ' the form is maximized.
                    .WindowState = CInt(RegistryGet("State", FormWindowState.Normal))
                Case SFSSETTYPE.PointSet
                    .Left = CInt(RegistryGet("Left", DefPoint.X))
                    .Top = CInt(RegistryGet("Top", DefPoint.Y))
            End Select
        End With
        Exit Sub

eL1:
        InfoErrorLog("MF:SFS " & Err.Number & ":" & Err.Description)
        Exit Sub

    End Sub

    ''' <summary>
    ''' The full bounds of the primary screen, including the area covered by the taskbar, unlike the
    ''' working area used by MoveDesktopCenter.
    ''' </summary>
    Public Function GetScreenSize() As Size
        Dim WSize As Size
        With WSize
            .Height = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height
            .Width = System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width
        End With
        Return WSize
    End Function
    ''' <summary>
    ''' Removes Filename in the chosen mode and returns True. A missing file returns False without
    ''' any attempt. An error, such as a locked file, is logged at eL1 and returns False. With the
    ''' first two modes the shell may still show its own error dialog.
    ''' </summary>
    Public Function FileDelete(ByVal Filename As String, ByVal DeleteMode As FILEDELETEMODE) As Boolean
        ' ファイルを削除する
        On Error GoTo eL1
        Dim FileAttr As Double
        FileAttr = 0

        If FileCheck(Filename, FileAttr) Then
            Select Case DeleteMode
                Case FILEDELETEMODE.DeletePermanently
                    My.Computer.FileSystem.DeleteFile(Filename, _
                        Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                        Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                Case FILEDELETEMODE.SendToRecycleBin
                    My.Computer.FileSystem.DeleteFile(Filename, _
                        Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                        Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                Case FILEDELETEMODE.NoMessage
                    ' Read-only and other attributes are cleared first so that Kill can remove the
                    ' file without a prompt.
                    SetAttr(Filename, Microsoft.VisualBasic.FileAttribute.Normal)
                    Kill(Filename)
                Case Else
                    My.Computer.FileSystem.DeleteFile(Filename, _
                        Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, _
                        Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
            End Select
            Return (True)
        End If

        Return (False)

eL1:
        InfoErrorLog("MF:FD(" & Filename & ")ERR=" & Err.Number & ":" & Err.Description)
        Return (False)

    End Function


    ''' <summary>
    ''' Reads value Key from the configured root and section, returning DefValue when the root or
    ''' section is unset.
    ''' </summary>
    Public Function RegistryGet(ByVal Key As String, ByVal DefValue As Object) As Object
        Dim RegistryPath As String
        Dim RetValue As Object

        If mhkeyRegTopKey = 0 Or mstrRegSection = "" Then
            Return DefValue
        End If

        ' Strips one leading backslash in place. This changes the shared field itself, which
        ' RegSection then returns.
        If "\" = Left(mstrRegSection, 1) Then
            mstrRegSection = Mid(mstrRegSection, 2)
        End If

        Select Case mhkeyRegTopKey
            Case REGHKEY.HKEY_CURRENT_USER
                RegistryPath = "HKEY_CURRENT_USER\" & mstrRegSection

            Case REGHKEY.HKEY_LOCAL_MACHINE
                RegistryPath = "HKEY_LOCAL_MACHINE\" & mstrRegSection

            Case Else
                RegistryPath = ""
        End Select

        RetValue = My.Computer.Registry.GetValue(RegistryPath, Key, DefValue)
        ' Registry.GetValue returns Nothing when the subkey does not exist, and DefValue when the
        ' subkey exists but the value does not, so both cases end in DefValue.
        If RetValue Is Nothing Then
            Return (DefValue)
        Else
            Return (RetValue)
        End If


    End Function

    ''' <summary>
    ''' Writes Key under the configured root and section and returns True. It returns False when the
    ''' root or section is unset, or when SetValue raises an error.
    ''' </summary>
    Public Function RegistrySave(ByVal Key As String, ByVal NewValue As Object) As Boolean
        On Error GoTo eL1
        Dim RegistryPath As String

        If mhkeyRegTopKey = 0 Or mstrRegSection = "" Then
            Return False
        End If

        If "\" = Left(mstrRegSection, 1) Then
            mstrRegSection = Mid(mstrRegSection, 2)
        End If

        Select Case mhkeyRegTopKey
            Case REGHKEY.HKEY_CURRENT_USER
                RegistryPath = "HKEY_CURRENT_USER\" & mstrRegSection

            Case REGHKEY.HKEY_LOCAL_MACHINE
                RegistryPath = "HKEY_LOCAL_MACHINE\" & mstrRegSection

            Case Else
                RegistryPath = ""
        End Select

        ' SetValue creates any missing subkeys along the path. The registry type is chosen from
        ' the runtime type of NewValue, so an Integer is stored as a DWORD.
        My.Computer.Registry.SetValue(RegistryPath, Key, NewValue)
        Return True

eL1:
        Return False

    End Function

    ''' <summary>
    ''' Sets the subkey path used by later RegistryGet and RegistrySave calls. SaveFormStyle and
    ''' SetFormStyle overwrite it.
    ''' </summary>
    Public Property RegSection() As String
        Get
            Return (mstrRegSection)
        End Get
        Set(ByVal NewValue As String)
            mstrRegSection = NewValue
        End Set
    End Property


    ''' <summary>
    ''' Sets the registry root used by later RegistryGet and RegistrySave calls. Leaving it at 0
    ''' makes both do nothing.
    ''' </summary>
    Public Property RegTopKey() As REGHKEY
        Get
            Return (mhkeyRegTopKey)
        End Get
        Set(ByVal NewValue As REGHKEY)
            mhkeyRegTopKey = NewValue
        End Set
    End Property


    ''' <summary>
    ''' Counts the bytes NewValue takes in Shift-JIS or UTF-16. "aあ" gives 3 in Shift-JIS and 4 in
    ''' UTF-16.
    ''' </summary>
    Public Function LenB(ByVal NewValue As String, ByVal EncodeType As LENBENCOTYPE) As Integer
        Dim ConvType As System.Text.Encoding = System.Text.Encoding.Unicode
        Select Case EncodeType
            Case LENBENCOTYPE.lenb_SHIFTJIS
                ConvType = System.Text.Encoding.GetEncoding("Shift-JIS")
            Case LENBENCOTYPE.lenb_UNICODE
                ConvType = System.Text.Encoding.Unicode
        End Select

        Return ConvType.GetByteCount(NewValue)
    End Function

    ''' <summary>
    ''' Starts a process and returns its ID. With WaitFlg it first waits for the process to exit:
    ''' with no limit when WaitTime is 0, otherwise for up to WaitTime milliseconds. There is no
    ''' error handler, so a failed start raises an error to the caller.
    ''' </summary>
    Public Function ShellEx(ByVal Filename As String, ByVal CLine As String, ByVal WindowStyle As SHEX, _
                            ByVal WaitFlg As Boolean, ByVal WaitTime As Integer) As Integer
        Dim P As New System.Diagnostics.Process   ' Shell関数ではプロセスIDが取得できない

        With P.StartInfo
            .FileName = Filename
            .Arguments = CLine
            .CreateNoWindow = False
            .ErrorDialog = True
            .WindowStyle = WindowStyle
        End With

        P = System.Diagnostics.Process.Start(P.StartInfo)

        ' Process.Start returns Nothing when no new process is started, and 0 is returned in that
        ' case.
        If P Is Nothing Then
            Return 0
        End If

        If WaitFlg = True Then
            If WaitTime = 0 Then
                P.WaitForExit()
            Else
                P.WaitForExit(WaitTime)
            End If
        End If
        ShellEx = P.Id
        P.Dispose()

    End Function

    ''' <summary>
    ''' Appends a timestamped line to the error log. Every exception is swallowed, so logging never
    ''' raises an error to its caller.
    ''' </summary>
    Public Sub InfoErrorLog(ByVal Message As String)
        ' Static, so this buffer lives across calls and is shared by all instances of the class.
        ' It collects messages made before ErrorFileName is set.
        Static BufferString As String = ""

        Try
            Dim NowDisp As String = ""

            NowDisp = Format(Now, "yyyy/MM/dd HH:mm:ss")
            If mstrErrorFileName = "" Then
                BufferString = BufferString & NowDisp & " " & Message & vbNewLine
                Exit Sub
            End If

            ' When pclsFS reports a length above 1024 * 1024 for the log, the file is deleted
            ' first, so the log starts again.
            If CInt(pclsFS.GetFileInfo(mstrErrorFileName, clsFileSystem.GFIII.Length)) > 1024 * 1024 Then '１Ｍ以上
                pclsFS.DeleteFile(mstrErrorFileName, clsFileSystem.FILEDELETEMODE.NoMessage)
            End If

            ' Buffered messages are written before the current one, so the lines stay in time
            ' order. The buffer is emptied only after the write succeeds.
            If BufferString <> "" Then
                My.Computer.FileSystem.WriteAllText(mstrErrorFileName, BufferString, True)
                BufferString = ""
            End If

            My.Computer.FileSystem.WriteAllText(mstrErrorFileName, NowDisp & " " & Message & vbNewLine, True)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Setting this path makes InfoErrorLog write to the file, and its next call flushes any
    ''' messages buffered so far.
    ''' </summary>
    Public Property ErrorFileName() As String
        Get
            Return mstrErrorFileName
        End Get
        Set(ByVal NewValue As String)
            mstrErrorFileName = NewValue
        End Set
    End Property
    ''' <summary>
    ''' Returns the temp folder with its trailing backslash removed (the default) or ensured.
    ''' "C:\Temp\" gives "C:\Temp", or "C:\Temp\" when CutEndFlg is False.
    ''' </summary>
    Public Function GetTempPath(Optional ByVal CutEndFlg As Boolean = True) As String
        Dim MyPath As String
        MyPath = System.IO.Path.GetTempPath()

        If MyPath = "" Then
            Return MyPath
        End If
        If CutEndFlg = True Then
            If "\" = Right(MyPath, 1) Then
                MyPath = Left(MyPath, Len(MyPath) - 1)
            End If
        Else
            If "\" <> Right(MyPath, 1) Then
                MyPath = MyPath & "\"
            End If
        End If

        Return MyPath

    End Function

    ''' <summary>
    ''' Removes every double quote from anywhere in BaseString, then every single quote, not just
    ''' quotes at the ends. "it's" in double quotes becomes its. Each pass of a loop removes one
    ''' character, so both loops end.
    ''' </summary>
    Public Shared Function CutQuote(ByVal BaseString As String) As String
        On Error Resume Next
        Dim strBuf As String
        Dim lngF As Integer
        strBuf = BaseString
        If strBuf = "" Then
            CutQuote = strBuf
            Exit Function
        End If
        Do
            lngF = InStr(1, strBuf, """", CompareMethod.Text)
            If 0 = lngF Then
                Exit Do
            ElseIf 1 = lngF Then
                strBuf = Mid(strBuf, 2)
            ElseIf lngF = Len(strBuf) Then
                strBuf = Left(strBuf, Len(strBuf) - 1)
            Else
                strBuf = Left(strBuf, lngF - 1) & Mid(strBuf, lngF + 1)
            End If
        Loop
        Do
            lngF = InStr(1, strBuf, "'", CompareMethod.Text)
            If 0 = lngF Then
                Exit Do
            ElseIf 1 = lngF Then
                strBuf = Mid(strBuf, 2)
            ElseIf lngF = Len(strBuf) Then
                strBuf = Left(strBuf, Len(strBuf) - 1)
            Else
                strBuf = Left(strBuf, lngF - 1) & Mid(strBuf, lngF + 1)
            End If
        Loop
        Return strBuf
    End Function

    ''' <summary>
    ''' Reads the version resource of the assembly that contains this class. Numbers are converted
    ''' to String on return, and an unknown selector gives "-1".
    ''' </summary>
    Public Function GetMyFileInfo(ByVal InfoIndex As GMFI) As String
        On Error Resume Next
        Dim FVI As FileVersionInfo
        FVI = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)

        Select Case InfoIndex
            Case GMFI.gmfiVerMajor
                Return (FVI.FileMajorPart)
            Case GMFI.gmfiVerMinor
                Return (FVI.FileMinorPart)
            Case GMFI.gmfiVerBuild
                Return (FVI.FileBuildPart)
            Case GMFI.gmfiFileDescription
                Return (FVI.FileDescription)
            Case GMFI.gmfiLegalCopyright
                Return (FVI.LegalCopyright)
            Case GMFI.gmfiFileName
                Return (FVI.FileName)
            Case GMFI.gmfiPath
                Dim PathName As String
                Dim ShortPathName As String
                Dim Pos As Integer

                PathName = FVI.FileName
                ' The folder is everything before the last backslash, so C:\App\x.exe gives
                ' C:\App.
                Pos = InStrRev(PathName, "\")
                ShortPathName = Left(PathName, Pos - 1)
                Return (ShortPathName)
            Case GMFI.gmfiFullVersion
                Return (FVI.FileMajorPart & "." & FVI.FileMinorPart & FVI.FileBuildPart)
            Case GMFI.gmfiFullVersion2
                Return (FVI.FileMajorPart & FVI.FileMinorPart & FVI.FileBuildPart)
            Case Else
                Return (-1)
        End Select

        Return ("")

    End Function

    '存在しないフォルダをチェックする
    Private Function CheckFolder(ByVal Folder As String) As Boolean
        ' フォルダをチェックする
        On Error Resume Next

        ' The plain existence test used by IsX64, with no attribute read.
        If My.Computer.FileSystem.DirectoryExists(Folder) = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Tries six year-first patterns, using slash or dash as the separator, with or without
    ''' hour:minute and seconds, under the invariant culture. Single-digit fields and surrounding
    ''' spaces are accepted.
    ''' </summary>
    Public Function ParseDateTimeExact(ByVal str As String) As DateTime
        Dim DTF() As String = {"yyyy/M/d H:m:s", "yyyy/M/d H:m", "yyyy/M/d", _
         "yyyy-M-d H:m:s", "yyyy-M-d H:m", "yyyy-M-d"}
        On Error Resume Next
        Dim result As DateTime

        For Each dt In DTF
            If DateTime.TryParseExact(str, dt, _
                Globalization.CultureInfo.InvariantCulture, _
                Globalization.DateTimeStyles.AllowLeadingWhite Or _
                    Globalization.DateTimeStyles.AllowTrailingWhite, _
                result) Then
                Return result
            End If
        Next

        ' When no pattern matches, DateTime.Parse applies the current culture's rules instead, and
        ' an unparseable string raises an error to the caller.
        Return DateTime.Parse(str)

    End Function
    ''' <summary>
    ''' Formats dateX with .NET format strings under the invariant culture. If ToString raises an
    ''' error, for example on an invalid format, it falls back to the VB Format function.
    ''' </summary>
    Public Function Format2(ByVal dateX As Date, ByVal str As String) As String

        On Error GoTo doV1
        '.NET4.6ではDateTimeの「ToString」関数を呼び出す
        'VariantのFormat関数をエミュレートするため、条件を置き換える
        ' Format2(Now(), "d") は短い日付書式
        str = dateX.ToString(str, System.Globalization.CultureInfo.InvariantCulture)

        Return str

        'VBのFormat関数を呼び出す
doV1:

        ' On the fallback path, a leading "yyyy" is taken off and the year is written as a plain
        ' number in front of Format's output for the rest of the pattern.
        If Left(str, 4) <> "yyyy" Then
            Return Format(dateX, str)
        End If
        str = Mid(str, 5)
        Return dateX.Year & Format(dateX, str)

    End Function

End Class
