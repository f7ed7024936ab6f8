' Collects general helpers for a Windows Forms app: text encoding by code page, window and folder
' metrics, password protection, process launch and window lookup, shell icons, URL and Base64
' encoding, and version details of the running assembly. Most members stand alone. The one
' cooperating group is ConvPassword, which gets its AES key and IV through GetKey, creates and
' stores them through SaveKey when they are absent, and turns the stored hex text into bytes with
' HexToByte. Key and IV live as scrambled, space-separated hex items in registry values under the
' application's Uninstall key in HKLM, so every encrypt and decrypt on the machine shares them.
' Many methods use On Error handlers and return "" or Nothing instead of throwing.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports System.Web

Public Class clsSystem

    ''' <summary>
    ''' Member values are Windows code page numbers (for example UTF8 = 65001), so a member can be
    ''' passed wherever a code page number is expected.
    ''' </summary>
    Public Enum FILEENCODETYPE
        ''' <summary>
        ''' Shift JIS
        ''' </summary>
        SHIFTJIS = 932

        ''' <summary>
        ''' Unicode
        ''' </summary>
        UTF16 = 1200

        ''' <summary>
        ''' US-ASCII
        ''' </summary>
        ASCII = 20127

        ''' <summary>
        ''' ISO-2022-JP
        ''' </summary>
        JIS = 50220

        ''' <summary>
        ''' EUC-JP
        ''' </summary>
        EUC = 51932

        ''' <summary>
        ''' UTF-8
        ''' </summary>
        UTF8 = 65001
    End Enum

    ''' <summary>
    ''' Holds the same code page numbers as FILEENCODETYPE; BytesToString and StringToBytes take
    ''' this type.
    ''' </summary>
    Public Enum STRINGENCODETYPE
        ''' <summary>
        ''' Shift JIS
        ''' </summary>
        SHIFTJIS = 932

        ''' <summary>
        ''' Unicode
        ''' </summary>
        UTF16 = 1200

        ''' <summary>
        ''' US-ASCII
        ''' </summary>
        ASCII = 20127

        ''' <summary>
        ''' ISO-2022-JP
        ''' </summary>
        JIS = 50220

        ''' <summary>
        ''' EUC-JP
        ''' </summary>
        EUC = 51932

        ''' <summary>
        ''' UTF-8
        ''' </summary>
        UTF8 = 65001
    End Enum

    ''' <summary>
    ''' ShellEx関数の設定値
    ''' </summary>
    Public Enum SHEX
        ''' <summary>
        ''' 通常のウィンドウを表示する
        ''' </summary>
        shexWSNormal
        ''' <summary>
        ''' ウィンドウを表示しない
        ''' </summary>
        shexWSHidden
        ''' <summary>
        ''' ウィンドウを最小化させる
        ''' </summary>
        shexWSMinimized
        ''' <summary>
        ''' ウィンドウを最大化させる
        ''' </summary>
        shexWSMaximized
    End Enum

    ''' <summary>
    ''' バイト配列を文字列に変換する
    ''' </summary>
    ''' <param name="BaseBuf">変換するバイト配列</param>
    ''' <param name="Code">エンコードの種類</param>
    ''' <returns>変換後の文字列</returns>
    Public Function BytesToString(BaseBuf() As Byte, Code As STRINGENCODETYPE) As String
        ' Encoding.GetEncoding receives the enum's underlying code page number; for example,
        ' SHIFTJIS selects code page 932.
        Return Encoding.GetEncoding(Code).GetString(BaseBuf)
    End Function

    ''' <summary>
    ''' Inverse of BytesToString for the same code page. Characters the code page cannot represent
    ''' are replaced by the encoding's fallback, so such characters do not survive a round trip.
    ''' </summary>
    Public Function StringToBytes(BaseString As String, Code As STRINGENCODETYPE) As Byte()
        Return Encoding.GetEncoding(Code).GetBytes(BaseString)
    End Function


    Public Enum FormBorderSizeMode
        HEIGHT
        WIDTH
    End Enum


    ''' <summary>
    ''' フォームのボーダーの高さ、または横幅を取得する
    ''' </summary>
    ''' <param name="Mode">設定値</param>
    ''' <returns>高さ　または　横幅</returns>
    Public Function GetFormBorderSize(Mode As FormBorderSizeMode) As Integer
        ' Adds the 3D border and the plain border for the requested axis. An unrecognized Mode
        ' returns 0.
        Dim Ret = 0
        Select Case Mode
            Case FormBorderSizeMode.HEIGHT
                Ret = SystemInformation.Border3DSize.Height
                Ret += SystemInformation.BorderSize.Height
            Case FormBorderSizeMode.WIDTH
                Ret = SystemInformation.Border3DSize.Width
                Ret += SystemInformation.BorderSize.Width
        End Select
        Return Ret
    End Function

    ''' <summary>
    ''' フォームのタイトル表示部分の高さを取得する
    ''' </summary>
    ''' <returns>高さ</returns>
    Public Function GetFormTitleHeight() As Integer
        Return SystemInformation.CaptionHeight
    End Function

    ''' <summary>
    ''' Values equal the matching Environment.SpecialFolder members (0x1A is ApplicationData, 0x25
    ''' is System), which is why GetFolderPath accepts them after conversion.
    ''' </summary>
    Public Enum SpecialFolderKind
        'デスクトップ
        Desktop = &H0
        'お気に入り
        Favorites = &H6
        'アプリケーションデータ
        ApplicationData = &H1A
        'システムフォルダ
        SystemFolder = &H25
        '起動 ★おそらく未サポート
        Startup = &H7
    End Enum


    ''' <summary>
    ''' 特殊フォルダパスを取得する
    ''' </summary>
    ''' <param name="FolderType">特殊フォルダの種類</param>
    ''' <param name="CutEndFlg">True=末尾の"\"を削除する</param>
    ''' <returns>フォルダパス</returns>
    Public Function GetSpecialFolder(FolderType As SpecialFolderKind, Optional CutEndFlg As Boolean = True) As String
        On Error Resume Next
        Dim Ret = Environment.GetFolderPath(FolderType)

        ' With CutEndFlg set, one trailing backslash is dropped. Otherwise a backslash is appended
        ' when missing, so callers can join file names to the result directly.
        If CutEndFlg Then
            If "\" = Mid(Ret, Ret.Length, 1) Then
                Ret = Mid(Ret, 1, Ret.Length - 1)
            End If
        Else
            If "\" <> Mid(Ret, Ret.Length, 1) Then
                Ret = Ret & "\"
            End If
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' TEMPフォルダのパスを取得する
    ''' </summary>
    ''' <returns>テンポラリパス</returns>
    Public Function GetTempPath(Optional CutEndFlg As Boolean = True) As String
        On Error Resume Next
        Dim Ret As String = ""

        ' Path.GetTempPath normally ends in a backslash, so the default CutEndFlg=True trims it.
        ' The empty check returns before Mid runs on a zero-length string.
        Ret = Path.GetTempPath
        If Ret = "" Then Return ""
        If CutEndFlg Then
            If "\" = Mid(Ret, Ret.Length, 1) Then
                Ret = Mid(Ret, 1, Ret.Length - 1)
            End If
        Else
            If "\" <> Mid(Ret, Ret.Length, 1) Then
                Ret = Ret & "\"
            End If
        End If

        Return Ret
    End Function

    Private Function CheckFolder(Folder As String) As Boolean
        On Error Resume Next

        If My.Computer.FileSystem.DirectoryExists(Folder) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' パスワードの変換モード
    ''' </summary>
    Public Enum PasswordCipherMode
        ENCODE
        DECODE
    End Enum

    ''' <summary>
    ''' 文字列からMD5のキーを作成する
    ''' </summary>
    ''' <param name="TargetString">対象の文字列</param>
    ''' <returns>キー（16進数の小文字）</returns>
    Public Function MakeMD5Key(TargetString As String) As String
        ' Hashes the UTF-8 bytes, so the result does not depend on the system code page.
        ' BitConverter gives "AB-CD-…"; lowering the case and removing the dashes yields 32
        ' lowercase hex digits.
        Dim SourceString As String = TargetString
        Dim SourceBytes() As Byte = Encoding.UTF8.GetBytes(SourceString)
        Dim Md5Hasher As MD5 = MD5.Create()
        Dim HashBytes() As Byte = Md5Hasher.ComputeHash(SourceBytes)
        Md5Hasher.Clear()
        Return BitConverter.ToString(HashBytes).ToLower().Replace("-", "")
    End Function

    ''' <summary>
    ''' Uses Windows DPAPI with LocalMachine scope. Any process on the same machine can decode the
    ''' Base64 result, but it cannot be decoded on another machine. Empty input, and any failure
    ''' such as invalid Base64 or data protected elsewhere, returns "".
    ''' </summary>
    Public Function ConvPassword2(Password As String, ConvMode As PasswordCipherMode) As String
        Try
            If Password = "" Then Return ""
            Select Case ConvMode
                Case PasswordCipherMode.ENCODE
                    Return Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(Password), Nothing, DataProtectionScope.LocalMachine))
                Case PasswordCipherMode.DECODE
                    Dim Temp = ProtectedData.Unprotect(Convert.FromBase64String(Password), Nothing, DataProtectionScope.LocalMachine)
                    Return Encoding.UTF8.GetString(Temp)
                Case Else
                    Return ""
            End Select
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' AESの暗号化・復号に使う鍵と初期化ベクトルの暗号モード
    ''' </summary>
    Public Enum AESKeyMode
        ''' <summary>
        ''' 鍵
        ''' </summary>
        Key
        ''' <summary>
        ''' 初期化ベクトル
        ''' </summary>
        Vector
    End Enum

    ''' <summary>
    ''' パスワード文字列を暗号化・復号化する
    ''' </summary>
    ''' <param name="Password">パスワード</param>
    ''' <returns>成功=暗号化されたパスワード（base64形式）または復号化されたパスワード</returns>
    ''' <remarks>
    ''' 失敗しても例外は発生しません。失敗した場合は空文字が返ります。
    ''' </remarks>
    Public Function ConvPassword(Password As String, ConvMode As PasswordCipherMode) As String
        ' Any runtime error below jumps to L0 and returns "". This includes a failed registry
        ' write or a decrypt with the wrong key, so callers cannot tell a failure from an empty
        ' password.
        On Error GoTo L0

        ' RijndaelManaged keeps its defaults, so the generated key is 32 bytes, the IV is 16
        ' bytes, the mode is CBC and the padding is PKCS7.
        Dim rm As New RijndaelManaged()
        Dim key As String = ""
        Dim vec As String = ""

        If Password = "" Then Return ""

        '保存をファイルではなくレジストリにすればupdate時のキーが消える懸念を屁理屈だけど回避ができそう…
        '鍵と初期化ベクトルを取得
        key = GetKey(AESKeyMode.Key)
        vec = GetKey(AESKeyMode.Vector)
        ' Both values are regenerated when either one is missing. A lost IV therefore also
        ' replaces the key, and earlier ciphertext can no longer be decoded.
        If key = "" Or vec = "" Then
            '上記で取得できなかった場合
            '鍵と初期化ベクトルを自動生成
            rm.GenerateKey()
            rm.GenerateIV()
            ' BitConverter.ToString produces the "XX-YY-…" form that SaveKey and HexToByte expect;
            ' for example, bytes 10 and 255 give "0A-FF".
            key = BitConverter.ToString(rm.Key)
            vec = BitConverter.ToString(rm.IV)
            '保存
            SaveKey(key, AESKeyMode.Key)
            SaveKey(vec, AESKeyMode.Vector)
            '再取得
            key = GetKey(AESKeyMode.Key)
            vec = GetKey(AESKeyMode.Vector)
        End If
        If key = "" Or vec = "" Then
            '生成できなかった
            Return ""
        End If

        Select Case ConvMode
            Case PasswordCipherMode.ENCODE
                '暗号化
                Dim Temp = Encoding.UTF8.GetBytes(Password)
                rm.Key = HexToByte(key)
                rm.IV = HexToByte(vec)
                Using ms As New MemoryStream()
                    'CryptoStreamオブジェクトの作成
                    Dim encryptor = rm.CreateEncryptor()
                    ' The final padded block reaches ms only at FlushFinalBlock, so ms.ToArray
                    ' must come after it. For example, a 5-byte UTF-8 password becomes one 16-byte
                    ' block, which is 24 Base64 characters.
                    Using cs As New CryptoStream(ms, encryptor, CryptoStreamMode.Write)
                        '書き込む
                        cs.Write(Temp, 0, Temp.Length)
                        '閉じる
                        cs.FlushFinalBlock()
                        '暗号化されたものをbase64形式の文字列にして返す
                        Return Convert.ToBase64String(ms.ToArray())
                    End Using
                End Using
            Case PasswordCipherMode.DECODE
                '復号化　失敗すると例外を吐きます
                rm.Key = HexToByte(key)
                rm.IV = HexToByte(vec)
                ' Invalid Base64 throws here and ends at L0 with "".
                Dim encryptedBuffer = Convert.FromBase64String(Password)
                Using ms As New MemoryStream(encryptedBuffer)
                    Using decryptor = rm.CreateDecryptor()
                        Using cs As New CryptoStream(ms, decryptor, CryptoStreamMode.Read)
                            ' Reading the plaintext as UTF-8 mirrors the encoding used by ENCODE.
                            ' A wrong key or IV typically shows up as a padding error, which also
                            ' lands at L0.
                            Using sr As New StreamReader(cs, System.Text.Encoding.UTF8)
                                '復号化されたものを返す
                                Return sr.ReadToEnd()
                            End Using
                        End Using
                    End Using
                End Using
            Case Else
                Return ""
        End Select

L0:
        'より上位で暗号化・復号化かどうか区別していないので失敗する場合は返値は’（空文字）とする
        Return ""
    End Function

    ''' <summary>
    ''' 暗号化・復号化用キーを取得する
    ''' </summary>
    ''' <param name="Mode">取得する内容</param>
    ''' <returns>キー</returns>
    ''' <remarks>
    ''' 値が見つかれば”XX-YY-ZZ-...”の形式で返ります。
    ''' 見つからなければ""が返ります。
    ''' </remarks>
    Private Function GetKey(Mode As AESKeyMode) As String
        Dim splitStr() As String = Nothing
        Dim splitStr2() As String = Nothing
        Dim ret As String = ""
        Dim targetstr As String = ""
        Dim i As Integer = 0
        Dim p As Integer = 0

        ' The values live under HKLM …\Uninstall\ followed by the application title. Writing there
        ' in SaveKey needs write access to that key; otherwise SetValue throws and ConvPassword
        ' returns "".
        ret = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" + My.Application.Info.Title

        Select Case Mode
            Case AESKeyMode.Key
                ' GetValue returns the default "" when the value is absent and Nothing when the
                ' key itself is absent. VB compares both as equal to "", so either case returns
                ' "".
                targetstr = My.Computer.Registry.GetValue(ret, "Regk", "")
            Case AESKeyMode.Vector
                targetstr = My.Computer.Registry.GetValue(ret, "Regv", "")
            Case Else
                Return ""
        End Select
        If targetstr = "" Then
            Return ""
        End If

        '値を変換して返す
        splitStr = Split(targetstr, " ")
        ReDim splitStr2(splitStr.Length - 1)
        For i = 0 To splitStr.Length - 1 Step 2
            splitStr2(p) = splitStr(i)
            splitStr2(splitStr.Length - (p + 1)) = splitStr(i + 1)
            p += 1
        Next
        targetstr = Join(splitStr2, "-")
        Return targetstr

    End Function


    ''' <summary>
    ''' 指定されたキーをスクランブルして保存する
    ''' </summary>
    ''' <param name="AKey">保存する値（"xx-yy-zz-..."の形式）</param>
    ''' <param name="Mode">値のモード</param>
    Private Sub SaveKey(AKey As String, Mode As AESKeyMode)
        Dim splitStr() As String = Nothing
        Dim splitStr2() As String = Nothing
        Dim p As Integer = 0
        Dim i As Integer = 0


        Dim tgtstr As String = ""
        Dim reg As String = ""

        ' Reorders the items as first, last, second, second-to-last and so on, joined with spaces;
        ' for example, "A-B-C-D" is stored as "A D B C". For an even count n, the loop runs i = 0
        ' to n/2-1 and fills every slot. Key (32) and IV (16) counts are both even.
        splitStr = Split(AKey, "-")
        ReDim splitStr2(splitStr.Length - 1)
        '文字列のスクランブル処理
        For i = 0 To CInt(splitStr.Length / 2 - 1)
            splitStr2(p) = splitStr(i)
            splitStr2(p + 1) = splitStr(splitStr.Length - (i + 1))
            p += 2
        Next

        tgtstr = Join(splitStr2, " ")

        '保存
        reg = "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" + My.Application.Info.Title
        ' An unknown Mode writes nothing.
        Select Case Mode
            Case AESKeyMode.Key
                My.Computer.Registry.SetValue(reg, "Regk", tgtstr)
            Case AESKeyMode.Vector
                My.Computer.Registry.SetValue(reg, "Regv", tgtstr)
        End Select

    End Sub

    ''' <summary>
    ''' 16進数で表現されたバイト配列を文字列に変換する
    ''' </summary>
    ''' <param name="HexString">変換したい16進数の文字列(“XX-YY-ZZ-...”の形式)</param>
    ''' <returns>バイト配列</returns>
    Private Function HexToByte(HexString As String) As Byte()
        Dim i As Integer = 0

        ' Each dash-separated item is parsed as base 16, so "0A-FF" gives {10, 255}. A non-hex
        ' item throws.
        Dim temp() As String = Split(HexString, "-")
        Dim ret(UBound(temp)) As Byte
        For i = 0 To UBound(temp)
            ret(i) = Convert.ToByte(temp(i), 16)
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Shell関数の拡張版
    ''' </summary>
    ''' <param name="Filename">ファイルの絶対パス</param>
    ''' <param name="CLine">コマンドライン</param>
    ''' <param name="WindowStyle">適応するウィンドウスタイル</param>
    ''' <returns>失敗=Nothing 成功=プロセス情報</returns>
    Public Function ShellEx2(Filename As String, CLine As String, WindowStyle As SHEX) As Process
        Dim ps As New Process
        With ps.StartInfo
            .FileName = Filename
            .Arguments = CLine
            .CreateNoWindow = False
            .ErrorDialog = True
            ' SHEX members 0 to 3 line up with ProcessWindowStyle Normal, Hidden, Minimized and
            ' Maximized, so the value converts directly.
            .WindowStyle = WindowStyle
        End With

        ' Returns the Process only if it is still running right after start. A start error, an
        ' immediate exit, or Nothing from Process.Start (which makes HasExited throw) all end at
        ' L0 with Nothing.
        On Error GoTo L0

        ps = Process.Start(ps.StartInfo)
        If ps.HasExited = False Then
            Return ps
        End If


L0:
        Return Nothing
    End Function


    ''' <summary>
    ''' コントロールのタイトルを設定する
    ''' </summary>
    ''' <param name="AHwnd">ハンドル</param>
    ''' <param name="NewTitle">タイトル文字列</param>
    Public Function SetWindowTitle(AHwnd As Integer, NewTitle As String) As Boolean
        ' SetWindowTextA sends the title as ANSI text. The API returns nonzero on success, which
        ' is mapped to True here.
        Dim ret = SetWindowText(AHwnd, NewTitle)
        If ret = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' アプリケーションモジュール名が一致するメインウィンドウのハンドルを取得する
    ''' </summary>
    ''' <param name="AppModuleName">検索するアプリケーションモジュール名</param>
    ''' <returns>見つかればウィンドウハンドル　見つからなければ0</returns>
    Public Function IsOpenWindow(AppModuleName As String, AppTitle As String, AppClassName As String) As Integer
        Dim myProcess As Diagnostics.Process = Nothing
        Dim FindStr As String = ""      '検索文字列
        Dim FindType As Integer = 0     '検索するもの( 1=ApplicationModule 2=Title 3=ClassName)
        Dim ClassName As String = ""
        ' The process list is scanned RetryCount (2) times, with a 10 ms pause between scans, to
        ' catch a window that appears just after the first scan.
        Dim RetryCount = 2
        Dim ClassRet As Integer = 0
        Dim nowLoop As Integer = 0

        ' Only the first non-empty argument is used, in the order module name, title, class name.
        ' With all three empty, FindType stays 0, nothing matches, and 0 is returned after the
        ' scans.
        If AppModuleName <> "" Then
            FindStr = AppModuleName
            FindType = 1
        ElseIf AppTitle <> "" Then
            FindStr = AppTitle
            FindType = 2
        ElseIf AppClassName <> "" Then
            FindStr = AppClassName
            FindType = 3
        End If

        nowLoop = 0
        Do
            For Each myProcess In Process.GetProcesses
                Select Case FindType
                    Case 1
                        Dim ModuleName As String = ""
                        ' Reading MainModule throws for processes this one cannot open, such as
                        ' system processes or ones of a different bitness. Those are treated as
                        ' having no module name.
                        Try
                            ModuleName = myProcess.MainModule.ModuleName
                        Catch ex As Exception
                            ModuleName = ""
                        End Try
                        ' The comparison ignores case, and the first match in enumeration order
                        ' wins. Its MainWindowHandle can be 0 when the process has no main window.
                        If LCase(ModuleName) = LCase(FindStr) Then
                            Return myProcess.MainWindowHandle
                        End If
                    Case 2
                        If LCase(myProcess.MainWindowTitle) = LCase(FindStr) Then
                            Return myProcess.MainWindowHandle
                        End If
                    Case 3
                        ' GetClassNameA fills up to 256 characters and returns how many it copied,
                        ' so Mid trims the padding. A process without a main window passes handle
                        ' 0, gets 0 back, and yields an empty class name.
                        ClassName = Space(256)
                        ClassRet = GetClassName(myProcess.MainWindowHandle, ClassName, Len(ClassName))
                        ClassName = Mid(ClassName, 1, ClassRet)
                        If LCase(ClassName) = LCase(FindStr) Then
                            Return myProcess.MainWindowHandle
                        End If
                End Select

            Next
            nowLoop += 1
            If nowLoop = RetryCount Then
                Exit Do
            End If
            ' DoEvents keeps the caller's UI responsive during the pause between scans.
            Application.DoEvents()
            Sleep(10)
        Loop

        Return 0


    End Function

    ''' <summary>
    ''' LenB関数の代替
    ''' </summary>
    Public Function LenB(TargetString As String) As Integer
        ' Counts bytes as Shift JIS encodes them, so half-width characters count 1 and full-width
        ' characters count 2; for example, "aあ" gives 3.
        Return Encoding.GetEncoding(932).GetByteCount(TargetString)
    End Function


    ''' <summary>
    ''' OSはx64タイプのWindowsかを取得する
    ''' </summary>
    ''' <returns>True=x64</returns>
    Public Function IsX64() As Boolean
        On Error Resume Next

        Dim WinFolder As String = ""
        Dim CheckDir As String = ""

        WinFolder = GetWindowsFolder()
        CheckDir = WinFolder & "\SysWOW64"

        ' The existence of a SysWOW64 folder under the Windows folder serves as the 64-bit test.
        If CheckFolder(CheckDir) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function GetWindowsFolder() As String
        On Error Resume Next

        ' The Windows folder is taken as the parent of the system folder, so …\Windows\System32
        ' gives …\Windows with no trailing backslash.
        Dim SystemDir = Environment.GetFolderPath(Environment.SpecialFolder.System)
        Return Path.GetDirectoryName(SystemDir)
    End Function

    ''' <summary>
    ''' キーイベント情報を入力マスク用に変換する
    ''' </summary>
    ''' <param name="KeyEvent">キーイベント情報</param>
    ''' <returns>入力マスク用数値</returns>
    Public Function ConvertMaskKey(KeyEvent As KeyEventArgs) As Integer
        ' Builds a bit mask with Shift=1, Ctrl=2 and Alt=4; for example, Ctrl+Shift gives 3.
        Dim Ret = 0
        If KeyEvent.Shift Then
            Ret = Ret + &H1
        End If
        If KeyEvent.Control Then
            Ret = Ret + &H2
        End If
        If KeyEvent.Alt Then
            Ret = Ret + &H4
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' URLエンコードを行う
    ''' </summary>
    ''' <param name="BaseString">エンコードする文字列</param>
    ''' <param name="Charset">文字コード</param>
    ''' <returns>エンコード後の文字列</returns>
    Public Function URLEncode(BaseString As String, Charset As Short) As String
        Dim EncName As Integer = 0

        If BaseString = "" Then Return ""

        ' Maps 1 to Shift JIS, 2 to EUC-JP, 3 to UTF-8, and any other value to Shift JIS.
        ' HttpUtility.UrlEncode then percent-encodes the text's bytes in that code page and writes
        ' spaces as "+".
        Select Case Charset
            Case 1
                EncName = 932
            Case 2
                EncName = 51932
            Case 3
                EncName = 65001
            Case Else
                EncName = 932
        End Select

        Return HttpUtility.UrlEncode(BaseString, Encoding.GetEncoding(EncName))
    End Function


    ''' <summary>
    ''' Values are SHGFI flags for SHGetFileInfo and can be combined with Or. GetIcon needs
    ''' SHGFI_ICON among them for hIcon to be filled.
    ''' </summary>
    Public Enum ShellIconFlags
        ''' <summary>get small icon</summary>
        SHGFI_SMALLICON = 1
        ''' <summary>get display name</summary>
        SHGFI_DISPLAYNAME = &H200
        ''' <summary>get icon</summary>
        SHGFI_ICON = &H100
        ''' <summary>get type name</summary>
        SHGFI_TYPENAME = &H400
        ''' <summary>get open icon</summary>
        SHGFI_OPENICON = &H2
    End Enum

    Private Declare Function SHGetFileInfo Lib "shell32.dll" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    Private Declare Function SetWindowText Lib "user32" Alias "SetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String) As Integer
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Integer)
    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Integer

    ''' <summary>
    ''' The layout mirrors the native SHFILEINFO so Marshal.SizeOf gives the byte count passed as
    ''' cbFileInfo. The string fields are fixed buffers of 260 and 80 characters.
    ''' </summary>
    Private Structure SHFILEINFO
        Public hIcon As IntPtr ' : icon
        Public iIcon As IntPtr ' : icoIndex
        Public dwAttributes As Integer ' : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure


    ''' <summary>
    ''' ファイルに関連付けられているアイコンを取得する
    ''' </summary>
    ''' <param name="FilePath">ファイルパス</param>
    ''' <param name="Param">取得するアイコンの種類（デフォルト=ファイルと関連付けされているアイコン）</param>
    ''' <returns>アイコン</returns>
    ''' <remarks>失敗すればNothingが返ります</remarks>
    Public Function GetIcon(FilePath As String, Param As ShellIconFlags) As Icon
        On Error Resume Next

        Dim shinfo As New SHFILEINFO()
        ' With SHGFI_ICON, a nonzero return signals success and leaves in shinfo.hIcon an icon
        ' handle that the caller must destroy.
        Dim hImg As IntPtr = SHGetFileInfo(FilePath, 0, shinfo, Marshal.SizeOf(shinfo), Param)

        If Not hImg.Equals(IntPtr.Zero) Then
            ' The Icon made from the handle does not own it, so a copy is returned and the handle freed.
            Dim ResultIcon As Icon = System.Drawing.Icon.FromHandle(shinfo.hIcon).Clone()
            DestroyIcon(shinfo.hIcon)
            Return ResultIcon
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Base64でエンコードする
    ''' </summary>
    ''' <param name="BaseByte">エンコードするデータ</param>
    ''' <returns>エンコードされたデータ</returns>
    Public Function Base64Encode(BaseByte() As Byte) As String
        Return Convert.ToBase64String(BaseByte)
    End Function

    ''' <summary>
    ''' Base64でデコードする
    ''' </summary>
    ''' <param name="Base64String">デコードする文字列</param>
    ''' <returns>デコードされたデータ</returns>
    Public Function Base64Decode(Base64String As String) As Byte()
        Return Convert.FromBase64String(Base64String)
    End Function

    ''' <summary>
    ''' Shell関数の拡張版
    ''' </summary>
    ''' <param name="Filename">ファイルの絶対パス</param>
    ''' <param name="CLine">コマンドライン</param>
    ''' <param name="WindowStyle">適応するウィンドウスタイル</param>
    ''' <param name="WaitFlg">True=終了待ちをする</param>
    ''' <param name="WaitTime">終了待ちをする場合の最大待ち時間 （0の場合は終了まで待ちます）</param>
    ''' <returns>プロセスID</returns>
    Public Function ShellEx(Filename As String, CLine As String, WindowStyle As SHEX, WaitFlg As Boolean, WaitTime As Integer) As Integer
        Dim ps As New Process
        With ps.StartInfo
            .FileName = Filename
            .Arguments = CLine
            ' Unlike ShellEx2, no window is requested and no error dialog is shown. Exceptions
            ' from Process.Start are not caught here and reach the caller.
            .CreateNoWindow = True
            .ErrorDialog = False
            .WindowStyle = WindowStyle
        End With

        ps = Process.Start(ps.StartInfo)

        ' Process.Start returns Nothing when no new process is started, for example when the shell
        ' hands the file to an already running instance. In that case the method returns 0.
        If ps Is Nothing Then
            Return 0
        End If

        ' WaitTime is in milliseconds, and 0 waits with no limit. When a timeout expires,
        ' execution simply continues and the process keeps running.
        If WaitFlg Then
            If WaitTime = 0 Then
                ps.WaitForExit()
            Else
                ps.WaitForExit(WaitTime)
            End If
        End If

        ' The ID is read before Dispose. Disposing releases only this Process object, not the
        ' program that is running.
        ShellEx = ps.Id
        ps.Dispose()
    End Function

    Public Enum FileInfoKind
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
    ''' 本体の情報を取得する
    ''' </summary>
    ''' <param name="InfoIndex">情報の種類</param>
    ''' <returns>情報</returns>
    Public Function GetMyFileInfo(InfoIndex As FileInfoKind) As String
        On Error Resume Next
        ' Reads the version resource of the file at Assembly.GetExecutingAssembly().Location,
        ' which is the assembly containing this code and not necessarily the entry executable.
        ' Numeric parts become String through the return type.
        Dim MyVer As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)

        Select Case InfoIndex
            Case FileInfoKind.gmfiVerMajor
                Return MyVer.FileMajorPart
            Case FileInfoKind.gmfiVerMinor
                Return MyVer.FileMinorPart
            Case FileInfoKind.gmfiVerBuild
                Return MyVer.FileBuildPart
            Case FileInfoKind.gmfiFileDescription
                Return MyVer.FileDescription
            Case FileInfoKind.gmfiLegalCopyright
                Return MyVer.LegalCopyright
            Case FileInfoKind.gmfiFileName
                Return MyVer.FileName
            Case FileInfoKind.gmfiPath
                Dim fullpath As String
                Dim strpos As Integer

                fullpath = MyVer.FileName
                ' The folder is everything before the last backslash, with the backslash itself
                ' excluded.
                strpos = InStrRev(fullpath, "\")
                fullpath = Left(fullpath, strpos - 1)
                Return fullpath
            Case FileInfoKind.gmfiFullVersion
                ' Major and minor are separated by a dot, but the build number follows minor
                ' directly, so 1, 2, 3 gives "1.23". gmfiFullVersion2 joins all three parts,
                ' giving "123".
                Return "" & MyVer.FileMajorPart & "." & MyVer.FileMinorPart & MyVer.FileBuildPart
            Case FileInfoKind.gmfiFullVersion2
                Return "" & MyVer.FileMajorPart & MyVer.FileMinorPart & MyVer.FileBuildPart
            Case Else
                ' The caller receives the text "-1", because the Integer is converted to the
                ' String return type.
                Return -1
        End Select
    End Function

End Class
