' Collects Windows and .NET helper routines the program calls: window handle queries and topmost
' control through user32, process launch and lookup, text and URL encoding, path and folder
' helpers, version details and shell icons. Two password routines sit side by side: ConvPassword2
' wraps DPAPI with machine scope, while ConvPassword runs AES with a key and IV kept in the
' registry under the application's uninstall key. ConvPassword depends on GetKey, SaveKey and
' HexToByte agreeing on one format. Keys leave BitConverter as dash-separated hex, are stored
' reordered and space-separated, and are restored to dash form before being parsed back to bytes.
' The class holds no fields, so its methods can be called in any order; the only shared state is
' that registry pair, created by the first AES call that finds it missing.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.Reflection
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports System.IO
Imports System.Web
Imports System.Security

''' <summary>
''' Holds constants only and no instance fields, so each call depends solely on its arguments, the
''' registry, the process list or current system settings.
''' </summary>
Public Class clsSystem
    '######################################################################################
    '#                                                                                    #
    '#  システム関連アップデート時に修正が必要な場所                                      #
    '#    1.2014/01/14  ShellEx関連の番号取得を実装  <-再修正                             #
    '#    2.2018/10/20  Windows10 1803 Builld17134 でshexMinimizeのフラグ確認             #
    '######################################################################################


    'GetWindowLongで最前面表示の判定に使用する定数【Add】
    Private Const GWL_EXSTYLE As Integer = (-20)
    ''' <summary>
    ''' Bit tested against the extended style that GetWindowLong returns for the GWL_EXSTYLE index;
    ''' CheckTaskBarTopMost uses it.
    ''' </summary>
    Private Const WS_EX_TOPMOST As Long = &H8&

    'SetWindowPosで使用する定数 【Add】
    Private Const HWND_TOP As Integer = 0
    Private Const HWND_BOTTOM As Integer = 1
    ''' <summary>
    ''' SetTopMost passes HWND_TOPMOST or HWND_NOTOPMOST as the insert-after handle, together with
    ''' SWP_NOSIZE Or SWP_NOMOVE so the window keeps its size and position.
    ''' </summary>
    Private Const HWND_TOPMOST As Integer = -1
    Private Const HWND_NOTOPMOST As Integer = -2
    Private Const SWP_SHOWWINDOW As Integer = &H40
    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2

    '===================================================
    '== アプリケーションが使用する関数の定義
    ''
    '--------------------------------------------------------
    ' Shell32.dll API
    ' アイコンとファイル名、ファイルの種類の取得
    '--------------------------------------------------------
    Private Declare Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr

    'ウィンドウ関連
    Private Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    ''' <summary>
    ''' The A aliases take ANSI strings, so text passes through the system code page. In a Declare,
    ''' a ByVal String buffer such as Space(256) is filled by the call and copied back, and the
    ''' returned count gives the length to keep.
    ''' </summary>
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Integer)
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Integer
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer
    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer
    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer
    Private Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer

    '-----------------------------------------------------------------------------------
    ' デスクトップウィンドウのウィンドウハンドル取得関数
    '-----------------------------------------------------------------------------------
    Public Function GetDesktopHandle() As Integer
        Return GetDesktopWindow()
    End Function


    '-----------------------------------------------------------------------------------
    ' ネットワーク接続状況取得
    ' 戻り値  True  :接続確認
    '         False : 切断中
    '-----------------------------------------------------------------------------------
    Public Function IsNetworkAvailable() As Boolean

        Try
            ' Reports True when some interface is up and is not loopback or tunnel; that does not
            ' prove a remote host is reachable, and any exception is reported as False.
            If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() Then

                Return True

            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    '-----------------------------------------------------------------------------------
    ' ウィンドウハンドルの判定関数
    ' Parameters:  Handle-----値
    ' Return Value: True :  ウィンドウハンドル
    '               False:  ウィンドウハンドル以外
    '-----------------------------------------------------------------------------------
    Public Function IsWindowHandle(ByVal Handle As Integer) As Boolean

        Try

            ' Zero is rejected before any API call is made.
            If Handle = 0 Then Return False

            'Retrieve the count of the characters in the window title
            Dim Work As String = Space(256)
            ' Ret is the number of title characters copied, so True comes only for a window whose
            ' title is not empty; a real window with a blank caption also yields False.
            Dim Ret As Integer = GetWindowText(Handle, Work, Work.Length())
            If (Ret = 0) Then
                Return False
            Else
                Return True
            End If

        Catch ex As Exception

            Return False

        End Try

    End Function

    '-----------------------------------------------------------------------------------
    'タスクバーのハンドルを取得する
    '-----------------------------------------------------------------------------------
    Public Function GetTaskBarHwnd() As Integer

        Dim Work As Integer

        ' With parent 0, only top-level windows of class Shell_TrayWnd are searched; the result is
        ' 0 when none exists.
        Work = FindWindowEx(0, 0, "Shell_TrayWnd", vbNullString)

        GetTaskBarHwnd = Work

    End Function


    '-----------------------------------------------------------------------------------
    ' タスクバーの常に手前に表示されているかを判定
    ' Shell_TrayWndのウィンドウスタイルを検証する
    ' 戻り値 True : 手前表示有
    '       False : 手前表示無し
    '-----------------------------------------------------------------------------------
    Public Function CheckTaskBarTopMost(ByVal TBHwnd As Integer) As Boolean

        Dim WindowExStyle As Integer

        WindowExStyle = GetWindowLong(TBHwnd, GWL_EXSTYLE)

        ' With loose typing, False compares as 0 here, so the result is False only when the
        ' topmost bit is clear; any set bit gives True.
        If (WindowExStyle And WS_EX_TOPMOST) = False Then
            Return False
        Else
            Return True
        End If

    End Function


    '-----------------------------------------------------------------------------------
    ' フォームを手前表示する
    '-----------------------------------------------------------------------------------
    Public Function SetTopMost(ByVal WHwnd As Long, ByVal SetMode As Boolean) As Boolean

        Dim Res As Integer

        Select Case SetMode

            Case True

                ' The four zero coordinates are ignored because of the NOSIZE and NOMOVE flags;
                ' only the z-order changes.
                Res = SetWindowPos(WHwnd, HWND_TOPMOST, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE)


            Case False

                Res = SetWindowPos(WHwnd, HWND_NOTOPMOST, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE)

        End Select

        ' SetWindowPos returns nonzero on success, so the Boolean mirrors the API result for
        ' either mode.
        Return Res <> 0

    End Function

    '-----------------------------------------------------------------------------------
    ' URLエンコード関数
    ' 【 引数 】
    '    stringToEncode   : エンコード対象文字列
    ' 【 戻り値 】
    '    エンコード後文字列
    '-----------------------------------------------------------------------------------
    Public Function UrlEncode(ByVal stringToEncode As String) As String
        Dim builder As New System.Text.StringBuilder
        Dim targetBuffer As Byte() = System.Text.Encoding.UTF8.GetBytes(stringToEncode)
        ' Each UTF-8 byte is kept only if it is an unreserved letter, digit or one of - _ . ~;
        ' everything else is escaped. For example "a é" gives bytes 61 20 C3 A9 and becomes
        ' "a%20%C3%A9".
        For Each ch As Byte In targetBuffer
            If ("abcdefghijklmnopqrstuvwxyz" + _
                 "ABCDEFGHIJKLMNOPQRSTUVWXYZ" + _
                 "0123456789" + _
                 "-_.~").IndexOf(Chr(ch)) <> -1 Then
                builder.Append(Chr(ch))
            Else
                ' Uppercase two-digit hex, so a space is always "%20", never "+", which differs
                ' from the charset overload further down.
                builder.AppendFormat("%{0:X2}", ch)
            End If
        Next
        Return builder.ToString()
    End Function
    '-----------------------------------------------------------------------------------
    ' ディレクトリ終端に\が付いていた場合はカット
    ' 入力  : Target----入力パス
    '-----------------------------------------------------------------------------------
    Public Function CutFolderEndString(ByVal TargetFolder As String) As String

        On Error Resume Next

        If TargetFolder = "" Then Return ""

        ' A one-character input returns as it came, so "\" alone is kept.
        If 2 > TargetFolder.Length Then Return TargetFolder

        ' Only one trailing backslash is removed: "C:\Temp\" becomes "C:\Temp", "C:\" becomes
        ' "C:", and "C:\Temp\\" keeps one backslash.
        If "\" = Mid(TargetFolder, Len(TargetFolder), 1) Then
            TargetFolder = Mid(TargetFolder, 1, Len(TargetFolder) - 1)
        End If

        Return TargetFolder

    End Function
    '-----------------------------------------------------------------------------------
    ' パスワードの暗号化/複合化
    ' Paramerters : Password : 定義対象パスワード
    '             : ConvMode : 定義を複合
    ' Return      :"" --- 処理失敗
    '             :target -処理後パスワード
    '-----------------------------------------------------------------------------------
    Public Enum CPCM
        ENCODE = 0
        DECODE = 1
    End Enum

    Public Function ConvPassword2(ByVal Password As String, ByVal ConvMode As CPCM) As String

        Try
            ' An empty input returns the same "" used for failure, so callers cannot tell the two
            ' apart.
            If Password = "" Then
                Return ""
            End If

            Select Case ConvMode

                Case CPCM.ENCODE
                    ' Machine scope ties the ciphertext to this computer rather than to a user
                    ' account; data protected here fails to unprotect elsewhere and falls into the
                    ' catch.
                    Return System.Convert.ToBase64String(System.Security.Cryptography.ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(Password), Nothing, System.Security.Cryptography.DataProtectionScope.LocalMachine))

                Case CPCM.DECODE
                    'base64文字列をデコードしてバイト型配列にする
                    Dim d2 As Byte() = System.Security.Cryptography.ProtectedData.Unprotect(System.Convert.FromBase64String(Password), Nothing, System.Security.Cryptography.DataProtectionScope.LocalMachine)
                    'バイト型配列を文字列に戻す
                    Return System.Text.Encoding.UTF8.GetString(d2)

                Case Else
                    Return ""

            End Select

        Catch ex As Exception
            ' Invalid base64, foreign ciphertext or any other exception all yield "".
            Return ""
        End Try

    End Function
    '-----------------------------------------------------------------------------------
    ' AES暗号化/複合
    ' Paramerters : Password : 定義対象パスワード
    '             : ConvMode : 定義を複合
    ' Return      :"" --- 処理失敗
    '             :target -処理後パスワード
    '-----------------------------------------------------------------------------------
    Public Function ConvPassword(ByVal Password As String, ByVal ConvMode As CPCM) As String

        ' Every later error, including registry access, hex parsing and bad padding while
        ' decrypting, jumps to L0 and returns "".
        On Error GoTo L0

        ' A new instance carries its own random key and IV, but those are only used when the
        ' registry holds no stored pair.
        Dim Aes As New RijndaelManaged()
        Dim AESKey As String = ""
        Dim AESvector As String = ""

        If Password = "" Then
            Return ""
        End If

        AESKey = GetKey(AESKeyMode.Key)
        AESvector = GetKey(AESKeyMode.Vector)

        ' If either stored value is missing, both are regenerated and overwritten, so text
        ' encrypted under the earlier pair no longer decodes.
        If AESKey = "" Or AESvector = "" Then
            'キー作成
            Aes.GenerateKey()
            Aes.GenerateIV()
            ' BitConverter.ToString yields uppercase byte pairs joined by dashes, such as
            ' "0A-1B-FF"; SaveKey splits on that dash and HexToByte parses the same form.
            AESKey = BitConverter.ToString(Aes.Key)
            AESvector = BitConverter.ToString(Aes.IV)
            SaveKey(AESKey, AESKeyMode.Key)
            SaveKey(AESvector, AESKeyMode.Vector)

            ' Rereading sends the new values through the same restoring path that every later call
            ' uses, so encryption and decryption see identical strings.
            AESKey = GetKey(AESKeyMode.Key)
            AESvector = GetKey(AESKeyMode.Vector)
        End If

        If AESKey = "" Or AESvector = "" Then
            Return ""
        End If


        Select Case ConvMode

            Case CPCM.ENCODE

                '暗号化対象文字列をUTF-8でバイト型配列にする
                Dim e1 As Byte() = System.Text.Encoding.UTF8.GetBytes(Password)

                '共通鍵とIVをキーから作成
                Aes.Key = HexToByte(AESKey)
                ' Both directions rebuild key and IV from the stored hex, so the registry pair,
                ' not the instance's random values, decides the result.
                Aes.IV = HexToByte(AESvector)

                'MemoryStreamの作成
                Using ms As New MemoryStream()
                    Dim Encryptor As ICryptoTransform = Aes.CreateEncryptor()

                    Using cs As New System.Security.Cryptography.CryptoStream(ms, Encryptor, _
                        System.Security.Cryptography.CryptoStreamMode.Write)
                        '書き込み
                        cs.Write(e1, 0, e1.Length)
                        ' FlushFinalBlock writes the last padded block before ms.ToArray runs;
                        ' without it the final block would be missing. With the default padding, a
                        ' 5-byte password gives 16 cipher bytes and a 24-character base64 string.
                        cs.FlushFinalBlock()

                        'MemoryStreamを文字列(base64)にする
                        Return System.Convert.ToBase64String(ms.ToArray())

                    End Using

                End Using

            Case CPCM.DECODE
                '共通鍵とIVをキーから作成
                Aes.Key = HexToByte(AESKey)
                ' Decoding needs the same pair that encoded the text; a different pair usually
                ' ends in a padding error, which goes to L0.
                Aes.IV = HexToByte(AESvector)

                'base64文字列をデコードしてバイト型配列にする
                Dim d1 As Byte() = System.Convert.FromBase64String(Password)

                'MemoryStreamを作成
                Using ms As New System.IO.MemoryStream(d1)

                    'MemoryStreamから読み込む
                    'CryptoStreamから読み込む
                    'TextReaderを作成
                    Using Decryptor As ICryptoTransform = Aes.CreateDecryptor()
                        Using Cs As CryptoStream = New CryptoStream(ms, Decryptor, CryptoStreamMode.Read)
                            ' Reading the decrypted bytes as UTF-8 reverses the GetBytes call used
                            ' when encrypting.
                            Using Sr As New StreamReader(Cs, System.Text.Encoding.UTF8)

                                '読み込む
                                Return Sr.ReadToEnd()
                            End Using
                        End Using
                    End Using

                End Using

            Case Else

                Return ""

        End Select

' Reached only through On Error, since every Select branch returns before this point.
L0:
        Return ""

    End Function
    '-----------------------------------------------------------------------------------
    ' AES-Key記録用
    ' Parameters:  Mode 0--暗号キー
    '              Mode 1--初期化ベクタ
    '-----------------------------------------------------------------------------------
    Public Enum AESKeyMode As Integer

        ''' <summary>
        ''' Selects which registry value, Regk or Regv, GetKey and SaveKey read or write.
        ''' </summary>
        Key = 0
        Vector = 1

    End Enum

    ''' <summary>
    ''' Reads the stored value and undoes SaveKey's reordering, returning dash-separated hex ready
    ''' for HexToByte, or "" when nothing is stored.
    ''' </summary>
    Private Function GetKey(ByVal Mode As AESKeyMode) As String

        Dim Split() As String
        Dim SArray() As String
        Dim RegPath As String = ""
        Dim DoWorkB As String = ""
        Dim WorkIndex As Integer
        Dim WorkIndex2 As Integer

        ' This path must match the one in SaveKey exactly. It is built from the application title,
        ' so renaming the title loses access to the stored pair.
        RegPath = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & My.Application.Info.Title

        Select Case Mode

            Case AESKeyMode.Key

                ' When the key itself is absent, GetValue returns Nothing, which compares equal to
                ' "" in VB, so the empty check below covers both cases.
                DoWorkB = My.Computer.Registry.GetValue(RegPath, "Regk", "")

            Case AESKeyMode.Vector

                DoWorkB = My.Computer.Registry.GetValue(RegPath, "Regv", "")

            Case Else

                Return ""

        End Select


        If DoWorkB = "" Then Return ""

        ' Stored "a d b c" splits into a,d,b,c. Even positions fill from the front (a, b) and odd
        ' positions fill from the back (d into slot 3, c into slot 2), giving "a-b-c-d". The loop
        ' reads pairs, so it expects an even count of parts.
        Split = Strings.Split(DoWorkB, " ")
        ReDim SArray(Split.Length - 1)
        WorkIndex2 = 0

        For WorkIndex = 0 To Split.Length - 1 Step 2
            SArray(WorkIndex2) = Split(WorkIndex)
            SArray(Split.Length - (WorkIndex2 + 1)) = Split(WorkIndex + 1)
            WorkIndex2 += 1
        Next

        DoWorkB = Strings.Join(SArray, "-")

        Return DoWorkB

    End Function

    ''' <summary>
    ''' Reorders the dash-separated hex and writes it space-separated, in the form GetKey reverses.
    ''' </summary>
    Private Sub SaveKey(ByVal AKey As String, ByVal Mode As AESKeyMode)

        Dim Split() As String
        Dim SArray() As String
        Dim WorkIndex As Integer
        Dim WorkIndex2 As Integer
        Dim DoWorkB As String = ""
        Dim RegPath As String = ""

        Split = Strings.Split(AKey, "-")
        ReDim SArray(Split.Length - 1)


        ' For "a-b-c-d", pass 0 writes a and d and pass 1 writes b and c, giving "a d b c".
        ' Split.Length / 2 is floating division; the generated 32-byte key and 16-byte IV give
        ' even counts, so it divides exactly.
        For WorkIndex = 0 To (Split.Length / 2) - 1
            SArray(WorkIndex2) = Split(WorkIndex)
            SArray(WorkIndex2 + 1) = Split(Split.Length - (WorkIndex + 1))
            WorkIndex2 += 2
        Next

        DoWorkB = Strings.Join(SArray, " ")

        RegPath = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & My.Application.Info.Title

        Select Case Mode

            Case AESKeyMode.Key

                My.Computer.Registry.SetValue(RegPath, "Regk", DoWorkB)

            Case AESKeyMode.Vector

                My.Computer.Registry.SetValue(RegPath, "Regv", DoWorkB)

            Case Else


        End Select

    End Sub

    ''' <summary>
    ''' Turns "0A-FF" into {10, 255}. A part that is not valid hex raises an error, which
    ''' ConvPassword's On Error sends to L0.
    ''' </summary>
    Private Function HexToByte(ByVal HexString As String) As Byte()

        Dim Index As Integer
        Dim CArray() As String

        '"-"で分割する
        CArray = Strings.Split(HexString, "-")

        Dim Array() As Byte
        ReDim Array(UBound(CArray))

        For Index = 0 To UBound(CArray)
            'HEXをバイトへ変換する
            Array(Index) = Convert.ToByte(CArray(Index), 16)
        Next

        HexToByte = Array

    End Function

    '-----------------------------------------------------------------------------------
    ' プロセス起動関数
    ' VB.NET 2002 で使用
    ' 【 引数 】
    '    FileName  : 起動するプログラムのパス
    '    CLine     : 起動時のパラメータ
    ' 【 戻り値 】
    '    起動時プロセスインスタンス:プロセス起動成功
    '               Nothing         :プロセス起動失敗
    '-----------------------------------------------------------------------------------
    Public Enum SHEX
        ''' <summary>
        ''' Values 0 to 3 match ProcessWindowStyle Normal, Hidden, Minimized and Maximized, which is
        ''' why the enum is assigned straight to StartInfo.WindowStyle.
        ''' </summary>
        shexWSNormal
        shexWSHidden
        shexWSMinimized
        shexWSMaximized
    End Enum

    ''' <summary>
    ''' Starts a program and returns its Process only if it is still running right after the start;
    ''' otherwise it returns Nothing.
    ''' </summary>
    Public Function ShellEx2(ByVal Filename As String, ByVal CLine As String, ByVal WindowStyle As SHEX) As Process

        Dim NewProcess As New Process()
        Dim Psi As ProcessStartInfo

        Psi = NewProcess.StartInfo
        '実行するファイルのパスを指定する
        Psi.FileName = Filename
        Psi.Arguments = CLine

        Psi.CreateNoWindow = False
        ' Make sure we get the path dialog
        Psi.ErrorDialog = True

        ' Set WindowStyle property to enum.
        Psi.WindowStyle = WindowStyle

        ' Collect process
        On Error GoTo L0
        ' Process.Start may return Nothing when no new process is created; reading HasExited then
        ' raises an error, which lands on L0 and returns Nothing.
        NewProcess = Process.Start(NewProcess.StartInfo)

        ' A program that has already exited by this check is reported as Nothing, the same as a
        ' failed start.
        If NewProcess.HasExited = False Then
            Return NewProcess
        End If

L0:

        Return Nothing

    End Function


    '-----------------------------------------------------------------------------------
    ' Unicode -> SHIFTJIS 変換
    ' 【 引数 】
    '    BaseBuf   : バイト配列
    ' 【 戻り値 】
    '    変換された文字列
    '-----------------------------------------------------------------------------------
    Public Enum STRINGENCODETYPE As Integer

        ''' <summary>
        ''' The values are Windows code page numbers passed straight to Encoding.GetEncoding.
        ''' </summary>
        SHIFTJIS = 932
        UTF16 = 1200
        ASCII = 20127
        JIS = 50220
        EUC = 51932
        UTF8 = 65001

    End Enum

    Public Enum FILEENCODETYPE As Integer

        ''' <summary>
        ''' Same code page numbers as STRINGENCODETYPE, kept as a separate type.
        ''' </summary>
        SHIFTJIS = 932
        UTF16 = 1200
        ASCII = 20127
        JIS = 50220
        EUC = 51932
        UTF8 = 65001

    End Enum

    Public Function BytesToString(ByVal BaseBuf() As Byte, ByVal Code As STRINGENCODETYPE) As String

        Dim Enc As System.Text.Encoding
        Enc = System.Text.Encoding.GetEncoding(Code)

        ' Byte sequences that are invalid in the chosen code page become replacement characters
        ' instead of raising an error.
        Return Enc.GetString(BaseBuf)

    End Function

    Public Function StringToBytes(ByVal BaseString As String, ByVal Code As STRINGENCODETYPE) As Byte()

        Dim Enc As System.Text.Encoding
        Enc = System.Text.Encoding.GetEncoding(Code)

        ' Characters the code page cannot represent are replaced by the encoding's fallback
        ' character instead of raising an error.
        Return Enc.GetBytes(BaseString)

    End Function

    '-----------------------------------------------------------------------------------
    ' ウィンドウタイトル変更関数
    ' 【 引数 】
    '    AHwnd    : 操作ウィンドウのウィンドウハンドル
    '    NewTitle : 新しいウィンドウタイトル
    ' 【 戻り値 】
    '    True : ウィンドウタイトル変更成功
    '    False : ウィンドウタイトル変更失敗
    '-----------------------------------------------------------------------------------
    Public Function SetWindowTitle(ByVal AHwnd As Integer, ByVal NewTitle As String) As Boolean

        Dim Ret As Integer

        ' SetWindowText returns nonzero on success; the title passes through the ANSI code page
        ' because of the A alias.
        Ret = SetWindowText(AHwnd, NewTitle)

        If 0 = Ret Then
            Return False
        Else
            Return True
        End If

    End Function

    '-----------------------------------------------------------------------------------
    ' ウィンドウオープン確認関数
    ' 【 引数 】
    '    AppModuleName : アプリケーションモジュール名
    '    AppTitle      : アプリケーションのキャプション
    '    AppClassName  : アプリケーションのクラス名
    ' 【 戻り値 】
    '    0             : 対象ウィンドウ存在せず
    '    Other         : アプリケーションのウィンドウハンドル
    '-----------------------------------------------------------------------------------
    Public Function IsOpenWindow(ByVal AppModuleName As String, ByVal AppTitle As String, ByVal AppClassName As String) As Integer

        ' Returns the main window handle of the first running process that matches, or 0 when none
        ' matches.
        Dim TargetProcess As Process = Nothing
        Dim CheckString As String = ""
        Dim FindFlag As Integer = 0
        Dim TargetClassName As String = ""
        Dim RetryCount As Integer = 2
        Dim ClassNameLen As Integer = 0

        Dim RetryIndex As Integer '2012.3.26'
        Const Delay As Integer = 10

        ' Only the first non-empty argument is used: module name before title before class name.
        ' If all three are empty, FindFlag stays 0, no case matches, and the result is 0.
        If "" <> AppModuleName Then
            CheckString = AppModuleName
            FindFlag = 1
        ElseIf "" <> AppTitle Then
            CheckString = AppTitle
            FindFlag = 2
        ElseIf "" <> AppClassName Then
            CheckString = AppClassName
            FindFlag = 3
        End If

        'リトライ';アプリケーション起動直後のNG回避'
        RetryIndex = 0
        ' The process list is scanned again after a short pause so that a program started just
        ' before this call can still be found.
        Do

            '稼働中プロセスの検索'
            For Each TargetProcess In System.Diagnostics.Process.GetProcesses()

                Select Case FindFlag

                    Case 1

                        'モジュール情報を参照できないプロセスは対象外'
                        Try
                            ' Reading MainModule throws for processes whose modules cannot be
                            ' read; those processes are skipped by the empty catch. The comparison
                            ' ignores case.
                            If LCase(TargetProcess.MainModule.ModuleName) = LCase(CheckString) Then
                                ' A matching process without a main window returns handle 0, which
                                ' callers cannot tell from no match.
                                IsOpenWindow = TargetProcess.MainWindowHandle
                                Exit Function
                            End If
                        Catch ex As Exception
                        End Try

                    Case 2

                        If LCase(TargetProcess.MainWindowTitle) = LCase(CheckString) Then
                            IsOpenWindow = TargetProcess.MainWindowHandle
                            Exit Function
                        End If

                    Case 3

                        TargetClassName = Space(256)
                        ' For a process without a main window the handle is 0, GetClassName
                        ' returns 0, and the empty string never equals a non-empty class name.
                        ClassNameLen = GetClassName(TargetProcess.MainWindowHandle, TargetClassName, Len(TargetClassName))
                        TargetClassName = Mid(TargetClassName, 1, ClassNameLen)

                        If LCase(TargetClassName) = LCase(CheckString) Then
                            IsOpenWindow = TargetProcess.MainWindowHandle
                            Exit Function
                        End If

                End Select

            Next

            '2014.03.26 '
            RetryIndex += 1

            ' With RetryCount 2 the list is scanned twice, with one pause between the scans and
            ' none after the last.
            If RetryIndex = RetryCount Then Exit Do

            ' DoEvents lets pending UI messages run before the 10 ms sleep, so the caller's form
            ' stays responsive during the pause.
            Application.DoEvents()
            Sleep(Delay)

        Loop

        'NG';ウィンドウを検出できず'
        IsOpenWindow = 0

    End Function

    '-----------------------------------------------------------------------------------
    ' バイト数取得
    ' 【 引数 】
    '    TargetString : 取得対象文字列
    ' 【 戻り値 】
    '    Shift-JISでのバイト数
    '-----------------------------------------------------------------------------------
    Public Function LenB(ByVal TargetString As String) As Integer

        ' Counts bytes in code page 932: "aあ" gives 1 + 2 = 3.
        Return System.Text.Encoding.GetEncoding(932).GetByteCount(TargetString)

    End Function


    '-----------------------------------------------------------------------------------
    ' Windows64bit版有無確認関数
    '      「C:Windows\SysWOW64」が存在したら「True」
    ' 戻り値 True: 64bit計算機
    '        false: 32bit 計算機
    '-----------------------------------------------------------------------------------
    Public Function IsX64() As Boolean

        On Error Resume Next

        Dim WinFolder As String = GetWindowsFolder()
        Dim ChkFolder As String
        ChkFolder = WinFolder & "\SysWOW64"

        ' The result rests only on whether the SysWOW64 folder exists under the Windows folder.
        If CheckFolder(ChkFolder) = True Then
            IsX64 = True
        Else
            IsX64 = False
        End If

    End Function
    ''' <summary>
    ''' Takes the parent of the System folder, so "C:\Windows\system32" gives "C:\Windows", with no
    ''' trailing backslash.
    ''' </summary>
    Public Function GetWindowsFolder() As String

        '-----------------------------------------------------------------------------------
        On Error Resume Next


        Dim Work As String
        Dim RetVal As String

        Work = System.Environment.GetFolderPath(Environment.SpecialFolder.System)

        RetVal = Path.GetDirectoryName(Work)

        Return RetVal

    End Function


    '-----------------------------------------------------------------------------------
    ' キーイベントの複数キー押下状態取得関数
    ' 戻り値:   アマルガム値 - 押下状態
    '-----------------------------------------------------------------------------------
    Public Function ConvertMaskKey(ByVal KeyEvent As KeyEventArgs) As Integer

        Dim RetVal As Integer = 0

        ' Shift, Ctrl and Alt add 1, 2 and 4, so each combination gets its own value: Ctrl+Shift
        ' gives 3 and all three give 7.
        If (KeyEvent.Shift = True) Then RetVal = RetVal + 1
        If KeyEvent.Control = True Then RetVal = RetVal + 2
        If KeyEvent.Alt = True Then RetVal = RetVal + 4

        Return RetVal

    End Function

    '-----------------------------------------------------------------------------------
    ' 自身の境界寸法を取得
    '-----------------------------------------------------------------------------------
    Public Enum GFBSM As Integer
        HEIGHT
        WIDTH
    End Enum

    ''' <summary>
    ''' Sums the 3D border and the plain border in the chosen direction; any other Mode leaves the
    ''' function without a Return, so it yields 0.
    ''' </summary>
    Public Function GetFormBorderSize(ByVal Mode As GFBSM) As Integer

        Dim Work As Integer = 0

        Select Case Mode

            Case GFBSM.HEIGHT

                Work = SystemInformation.Border3DSize.Height
                Work = Work + SystemInformation.BorderSize.Height

                Return Work

            Case GFBSM.WIDTH

                Work = SystemInformation.Border3DSize.Width
                Work = Work + SystemInformation.BorderSize.Width

                Return Work

        End Select

    End Function

    '-----------------------------------------------------------------------------------
    ' 自身のタイトルバー高さを取得
    '-----------------------------------------------------------------------------------
    Public Function GetFormTitleHeight() As Integer

        Return SystemInformation.CaptionHeight

    End Function
    '-----------------------------------------------------------------------------------
    ' URLエンコード関数
    ' 【 引数 】
    '    BaseString : エンコード対象文字列
    '    Charset    : 文字コード
    ' 【 戻り値 】
    '    エンコード後文字列
    '-----------------------------------------------------------------------------------
    Public Function UrlEncode(ByVal BaseString As String, ByVal Charset As Short) As String

        Dim EncodeType As Integer = 0

        If "" = BaseString Then
            Return ""
        End If

        ' Charset 1 maps to Shift-JIS, 2 to EUC-JP and 3 to UTF-8; 0 or any unknown value falls
        ' back to Shift-JIS.
        Select Case Charset

            Case 1 'Shift-JIS

                EncodeType = 932

            Case 2 ' EUC'

                EncodeType = 51932

            Case 3

                EncodeType = 65001

            Case Else

                EncodeType = 932

        End Select

        ' HttpUtility writes spaces as "+" and escapes in lowercase hex, so its output differs
        ' from the UTF-8 overload above even for the same text.
        Return System.Web.HttpUtility.UrlEncode(BaseString, System.Text.Encoding.GetEncoding(EncodeType))

    End Function

#Region "アイコン関連のSystemクラス"


    '-----------------------------------------------------------------------------------
    ' アイコン取得用SHGetFileInfo 構造体'
    '-----------------------------------------------------------------------------------
    Private Structure SHFILEINFO
        ''' <summary>
        ''' The fixed 260- and 80-character fields match the native layout, so Marshal.SizeOf
        ''' reports the size SHGetFileInfo expects.
        ''' </summary>
        Public hIcon As IntPtr
        Public iIcon As IntPtr
        Public dwAttributes As Int32
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
        Public szTypeName As String
    End Structure

    '-----------------------------------------------------------------------------------
    ' アイコン取得用SHGetFileInfo Param定数'
    '-----------------------------------------------------------------------------------
    Public Enum SHGFI As Integer
        ''' <summary>
        ''' The flags can be combined with Or; for example, SHGFI_ICON Or SHGFI_SMALLICON asks for
        ''' the 16x16 icon.
        ''' </summary>
        SHGFI_SMALLICON = &H1 ' 16x16アイコンを取得
        SHGFI_DISPLAYNAME = &H200  'ファイルのファイル名表記を取得
        SHGFI_ICON = &H100 'アイコン
        SHGFI_TYPENAME = &H400 'ファイルの種類
        SHGFI_OPENICON = &H2  'オープン時のアイコン
    End Enum

    Public Function GetIcon(ByVal FilePath As String, ByVal Param As SHGFI) As Icon

        On Error Resume Next

        Dim Sfiw As New SHFILEINFO
        Dim Ret As IntPtr

        ' A nonzero return means success; only then is hIcon read.
        Ret = SHGetFileInfo(FilePath, 0, Sfiw, Marshal.SizeOf(Sfiw), Param)

        If Not (Ret.Equals(IntPtr.Zero)) Then

            ' The Icon made from the handle does not own it, so a copy is returned and the handle freed.
            Dim Icn As Icon = Icon.FromHandle(Sfiw.hIcon).Clone()
            DestroyIcon(Sfiw.hIcon)

            Return Icn

        Else
            Return Nothing
        End If



    End Function

#End Region

    '-----------------------------------------------------------------------------------
    'Base64形式のエンコード関数'
    '-----------------------------------------------------------------------------------
    Public Function Base64Encode(ByVal BaseByte As Byte()) As String

        ' Plain wrappers over Convert; Base64Decode raises FormatException on invalid text, since
        ' it traps nothing.
        Return System.Convert.ToBase64String(BaseByte)

    End Function

    '-----------------------------------------------------------------------------------
    ' Base64形式をBin配列に再変換'
    '-----------------------------------------------------------------------------------
    Public Function Base64Decode(ByVal Base64String As String) As Byte()

        Return System.Convert.FromBase64String(Base64String)

    End Function
    '-----------------------------------------------------------------------------------
    ' プロセス起動関数'
    ' 【 引数 】'
    '    FileName  : 起動するプログラムのパス'
    '    CLine     : 起動時のパラメータ'
    ' 【 戻り値 】'
    '    起動時のプロセスID:プロセス起動成功'
    '               0         :プロセス起動失敗'
    '   WaitFlg     True---終了まで待機'
    '               False--終了を待たない'
    '-----------------------------------------------------------------------------------'
    Public Function ShellEx(ByVal Filename As String, ByVal CLine As String, ByVal WindowStyle As SHEX, ByVal WaitFlg As Boolean, ByVal WaitTime As Integer) As Integer

        ' Starts a program without an error dialog, can wait for it to finish, and returns its
        ' process ID, or 0 on any failure.
        Dim NewProcess As New Process()
        Dim Psi As ProcessStartInfo

        Try

            Psi = NewProcess.StartInfo

            '実行するファイルのパスを指定する'
            Psi.FileName = Filename
            Psi.Arguments = CLine

            Psi.CreateNoWindow = True
            ' Make sure we get the path dialog'
            Psi.ErrorDialog = False

            ' Set WindowStyle property to enum.'
            Psi.WindowStyle = WindowStyle

            NewProcess = Process.Start(NewProcess.StartInfo)

            If NewProcess Is Nothing Then
                Return 0
            End If

            ' WaitTime 0 waits with no limit; any other value waits at most that many
            ' milliseconds.
            If WaitFlg Then
                If WaitTime = 0 Then
                    NewProcess.WaitForExit()
                Else
                    ' After a timeout the process may still be running; its Id is returned either
                    ' way, so a nonzero result does not mean it has finished.
                    NewProcess.WaitForExit(WaitTime)
                End If
            End If

            'ExitCodeで終了コードを取得する場合は、プロセスが終了していないとExceptionが発生する。'
            Return NewProcess.Id

        Catch ex As Exception
            Return 0
        End Try


    End Function

#Region "Myファイルのバージョン・パス記録"
    '-----------------------------------------------------------------------------------
    ' 自身のバージョン情報取得
    '-----------------------------------------------------------------------------------

    Public Enum GMFI As Integer

        ''' <summary>
        ''' The numbers are selectors only; 10 and 11 return composed version strings.
        ''' </summary>
        gmfiVerMajor = 0 ' 主バージョン'
        gmfiVerMinor = 1 ' 副バージョン'
        gmfiVerBuild = 2 ' ビルド番号'
        gmfiFileDescription = 3 '説明文'
        gmfiLegalCopyright = 4 ' 著作権情報'
        gmfiFileName = 5 ' ファイル名'
        gmfiPath = 6 'ファイルパス'
        gmfiFullVersion = 10 'フルバージョン(〇.〇.〇)'
        gmfiFullVersion2 = 11 ' フルバージョン(〇〇〇)'
    End Enum

    Public Function GetMyFileInfo(ByVal InfoIndex As GMFI) As String

        On Error Resume Next

        Dim VerInfo As FileVersionInfo
        ' Reads the file of the assembly that contains this class, not of whichever program calls
        ' it.
        VerInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
            System.Reflection.Assembly.GetExecutingAssembly().Location)

        'パスは最後の\があったら切る
        Dim TargetPath As String
        Dim TargetIndex As Integer

        Select Case InfoIndex

            Case GMFI.gmfiVerMajor
                ' Numeric parts are returned as their decimal text through implicit conversion to
                ' String.
                Return VerInfo.FileMajorPart
            Case GMFI.gmfiVerMinor
                Return VerInfo.FileMinorPart
            Case GMFI.gmfiVerBuild
                Return VerInfo.FileBuildPart
            Case GMFI.gmfiFileDescription
                Return VerInfo.FileDescription
            Case GMFI.gmfiLegalCopyright
                Return VerInfo.LegalCopyright
            Case GMFI.gmfiFileName
                Return VerInfo.FileName
            Case GMFI.gmfiPath
                TargetPath = VerInfo.FileName
                ' Keeps the text before the last backslash: "C:\App\x.exe" gives "C:\App".
                TargetIndex = (InStrRev(TargetPath, "\"))
                TargetPath = Left(TargetPath, TargetIndex - 1)
                Return TargetPath
            Case GMFI.gmfiFullVersion
                Return VerInfo.FileMajorPart & "." & VerInfo.FileMinorPart & "." & VerInfo.FileBuildPart
            Case GMFI.gmfiFullVersion2
                ' The parts are joined with no separator, so 1.2.30 and 12.3.0 both give "1230".
                Return VerInfo.FileMajorPart & VerInfo.FileMinorPart & VerInfo.FileBuildPart
            Case Else
                ' An unknown selector returns the text "-1".
                Return -1
        End Select


    End Function

#End Region

    '-----------------------------------------------------------------------------------
    ' 主要フォルダのパス取得
    ' 【 引数 】
    '    FolderType  --- 取得フォルダ識別'
    '    CutEndFlg   --- 末尾の\をカットするか?'
    ' 【 戻り値 】
    '    フォルダのパス'
    '-----------------------------------------------------------------------------------
    Public Enum GSF As Integer

        ''' <summary>
        ''' The values equal Environment.SpecialFolder members, so FolderType is passed to
        ''' GetFolderPath unchanged.
        ''' </summary>
        Desktop = 0                  'デスクトップディレクトリ
        Favorites = 6                'お気に入り'
        ApplicationData = 26         'アプリケーションデータ格納場所'
        SystemFolder = 37            'システムフォルダ'
        Startup = 7                  'スタートアップフォルダ'

    End Enum

    Public Function GetSpecialFolder(ByVal FolderType As GSF, Optional ByVal CutEndFlg As Boolean = True) As String

        On Error Resume Next

        '環境により取得失敗する場合がある為のエラートラップ'
        Dim Temp As String = System.Environment.GetFolderPath(FolderType)

        ' True removes one trailing backslash and False ensures exactly one at the end, so callers
        ' get a known form either way.
        If CutEndFlg Then
            If "\" = Mid(Temp, Temp.Length, 1) Then
                Temp = Mid(Temp, 1, Temp.Length - 1)
            End If
        Else
            If "\" <> Mid(Temp, Temp.Length, 1) Then
                Temp = Temp & "\"
            End If
        End If

        Return Temp

    End Function

    '-----------------------------------------------------------------------------------
    ' テンポラリディレクトリ取得関数
    ' 引数:CutEndFlg ---末尾の\をカットするか
    '-----------------------------------------------------------------------------------
    Public Function GetTempPath(Optional ByVal CutEndFlg As Boolean = True) As String

        On Error Resume Next

        Dim Temp As String = ""

        ' Path.GetTempPath normally ends with a backslash, so the default True returns the path
        ' without it, such as "C:\Temp".
        Temp = System.IO.Path.GetTempPath()

        If Temp = "" Then
            Return ""
        End If

        If CutEndFlg Then
            If "\" = Mid(Temp, Temp.Length, 1) Then
                Temp = Mid(Temp, 1, Temp.Length - 1)
            End If
        Else
            If "\" <> Mid(Temp, Temp.Length, 1) Then
                Temp = Temp & "\"
            End If
        End If

        Return Temp

    End Function
    '-----------------------------------------------------------------------------------
    ' フォルダ存在確認
    ' 戻り値 True--フォルダ有り
    '       False--フォルダ無し
    '-----------------------------------------------------------------------------------
    Private Function CheckFolder(ByVal Folder As String) As Boolean

        On Error Resume Next

        ' Returns True only for an existing directory; a file at that path gives False.
        If My.Computer.FileSystem.DirectoryExists(Folder) Then
            Return True
        Else
            Return False
        End If

    End Function
End Class
