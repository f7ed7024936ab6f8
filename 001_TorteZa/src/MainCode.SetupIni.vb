' Expands $(...) path placeholders and loads the setup definition INI file into the shared
' psttSetup structure. ConvMacro rewrites a string by resolving each placeholder from special
' folders, pstrSetupPath or registry values read through the shared pobjMF helper. LoadSetupIni
' reads the INI at pstrRunPath\pstrSetupIniFilename section by section and derives AppKey,
' DefaultPath and InstallPath. When InstallPath is not found in the registry, it may be found by
' scanning the legacy uninstall entries. Registry reads go through objects whose top key and
' section persist between calls, so each read first sets both.
Imports System.IO

Partial Module MainCode
    ''' <summary>
    ''' Compared with the INI Title value in LoadSetupIni to choose which legacy uninstall entry to
    ''' search for when no InstallLocation is registered.
    ''' </summary>
    Public Const APPTITLE_FOR_HMNETEX As String = "Hidemarnet Explorer with FTPS"
    Public Const APPTITLE_FOR_HMPV As String = "秀丸パブリッシャー"

    ''' <summary>
    ''' Upper bound for the numbered File, Reg, RemoveReg and MenuItem keys; each list stops earlier
    ''' at its first missing number.
    ''' </summary>
    Public Const MAXSETUPFILES As Integer = 1000

    '//秀丸エディタのレジストリキー
    Public Const REGSECTION_HIDEMARUPATH As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\Hidemaru"

    ''' <summary>
    ''' Value name read both under the uninstall key of REGSECTION_HIDEMARUPATH and under matched
    ''' legacy uninstall entries.
    ''' </summary>
    Public Const REGKEY_UNINSTALLSTRING As String = "UninstallString"
    Public Const REGKEY_TURUKAMEDIR As String = "TuruKameDir"

    Public Const REGKEY_MACROPATH As String = "MacroPath"

    '////セットアップ定義ファイルのセクション　キー
    Public Const INISECTION_SETUP As String = "Setup"
    ''' <summary>
    ''' Section names passed to pobjINI.GetINI; the numbered entries in Files, Regs and Menu are
    ''' read by appending 1, 2, 3 and so on to the key names below.
    ''' </summary>
    Public Const INISECTION_FILES As String = "Files"
    Public Const INISECTION_REGS As String = "Regs"
    Public Const INISECTION_INFO As String = "Info"
    Public Const INISECTION_MENU As String = "Menu"

    Public Const INIKEY_SETUP_TITLE As String = "Title"
    Public Const INIKEY_SETUP_DEFPATH As String = "DefaultFolder"
    Public Const INIKEY_SETUP_SETUPFILENAME As String = "SetupFilename"
    Public Const INIKEY_FILES_FILE As String = "File"
    Public Const INIKEY_REGS_REG As String = "Reg"
    Public Const INIKEY_REGS_REMOVEREG As String = "RemoveReg"
    Public Const INIKEY_SETUP_HIDEMARUADDIN As String = "HidemaruAddin"
    Public Const INIKEY_SETUP_STARTUP As String = "Startup"
    Public Const INIKEY_SETUP_PUBLISHERNAME As String = "PublisherName"
    Public Const INIKEY_SETUP_SHORTCUTINFO As String = "ShortcutIcon"
    Public Const INIKEY_INFO_VER As String = "Ver"

    Public Const INIKEY_MENU_PATH As String = "MenuPath"
    Public Const INIKEY_MENU_ITEM As String = "MenuItem"

    ''' <summary>
    ''' ConvMacro upper-cases the text it finds before comparing, so these constants must stay fully
    ''' upper-case to match.
    ''' </summary>
    Public Const INIMACRO_APPPATH As String = "$(APPPATH)"
    Public Const INIMACRO_WINPATH As String = "$(WINPATH)"
    Public Const INIMACRO_WINSYSPATH As String = "$(WINSYSPATH)"
    Public Const INIMACRO_PROGRAMFILES As String = "$(PROGRAMFILES)"
    Public Const INIMACRO_COMMONFILES As String = "$(COMMONFILES)"

    Public Const INIMACRO_HIDEMARUPATH As String = "$(HIDEMARUPATH)"
    Public Const INIMACRO_HIDEMARUMAILPATH As String = "$(HIDEMARUMAILPATH)"
    Public Const INIMACRO_HIDEMARU_MACROPATH As String = "$(HIDEMARUMACROPATH)"

    ''' <summary>
    ''' Replaces each $(NAME) placeholder in BaseString with its resolved path, case-insensitively,
    ''' and returns the result; text without placeholders comes back unchanged.
    ''' </summary>
    Public Function ConvMacro(ByVal BaseString As String) As String

        Dim strOutputString As String = ""
        Dim lngStartMacroPos As Integer = 0
        Dim lngEndMacroPos As Integer = 0
        Dim lngOffset As Integer = 0
        Dim strMacro As String = ""
        Dim strValue As String = ""
        Dim strMacroText As String = ""

        ' A failing folder or registry lookup does not abort the expansion; execution continues
        ' with the next statement and the placeholder is replaced by whatever strValue holds.
        On Error Resume Next

        strOutputString = BaseString
        Do
            ' The search always restarts at position 1 on the rebuilt string, so a value that
            ' itself contains "$(" is scanned again.
            lngStartMacroPos = InStr(1, strOutputString, "$(")
            If lngStartMacroPos = 0 Then
                Exit Do
            Else
                lngEndMacroPos = InStr(lngStartMacroPos, strOutputString, ")")
                ' With no closing parenthesis InStr returns 0, so the loop ends and the remaining
                ' text is left as it is, e.g. "a$(X" stays "a$(X".
                If lngEndMacroPos < lngStartMacroPos Then
                    Exit Do
                End If
            End If
            ' Takes the placeholder with its delimiters: for "$(AppPath)\bin" start is 1 and end
            ' is 10, so Mid takes 10 characters and yields "$(APPPATH)".
            strMacro = UCase$(Mid$(strOutputString, lngStartMacroPos, lngEndMacroPos - (lngStartMacroPos - 1)))
            ' An unknown placeholder matches no case and expands to "".
            strValue = ""
            Select Case (strMacro)

                Case INIMACRO_APPPATH
                    strValue = pstrSetupPath

                Case INIMACRO_WINPATH
                    '//Windowsパスを取得
                    strValue = Environment.GetFolderPath(Environment.SpecialFolder.System)
                    ' The Windows folder is taken as the parent of the system folder, e.g.
                    ' C:\Windows\System32 gives C:\Windows.
                    strValue = Path.GetDirectoryName(strValue)

                Case INIMACRO_WINSYSPATH
                    '//Windowsシステムディレクトリを取得
                    strValue = Environment.GetFolderPath(Environment.SpecialFolder.System)

                Case INIMACRO_PROGRAMFILES
                    '//プログラムファイルパスを取得
                    strValue = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)

                Case INIMACRO_COMMONFILES
                    strValue = Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles)

                Case INIMACRO_HIDEMARUPATH
                    '//秀丸パスを取得
                    '//MFのRegTopKeyはデフォルトでHKEY_CURRENT_USERなので注意
                    pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
                    pobjMF.RegSection = REGSECTION_HIDEMARUPATH
                    strMacroText = pobjMF.RegistryGet(REGKEY_UNINSTALLSTRING, "")
                    '//64ビット　ｗｏｗの場合のID
                    If strMacroText = "" Then
                        ' Falls back to the 32-bit registry view when the native uninstall key has
                        ' no UninstallString.
                        pobjMF.RegSection = "SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall\Hidemaru"
                        strMacroText = pobjMF.RegistryGet(REGKEY_UNINSTALLSTRING, "")
                    End If
                    strValue = ""
                    If strMacroText <> "" Then
                        ' The folder is the text before "\hmsetup.exe", matched
                        ' case-insensitively, with a leading quote removed:
                        ' "\"C:\Apps\X\hmsetup.exe\" /u" gives C:\Apps\X.
                        lngOffset = InStr(1, strMacroText, "\hmsetup.exe", CompareMethod.Text)
                        If lngOffset <> 0 Then
                            strValue = Left$(strMacroText, lngOffset - 1)
                            If Left$(strValue, 1) = """" Then
                                strValue = Mid$(strValue, 2)
                            End If
                        End If
                    End If
                    ' If the uninstall entry gave no folder, the TuruKameDir value under the
                    ' current user is tried, and failing that Program Files joined with AppKey.
                    If strValue = "" Then
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
                        pobjMF.RegSection = REGSECTION_HIDEMARUMAILCONFIG
                        strMacroText = pobjMF.RegistryGet(REGKEY_TURUKAMEDIR, "")
                        strValue = ""
                        If strMacroText <> "" Then
                            strValue = strMacroText
                            ' A trailing backslash is dropped so the value joins with a following
                            ' "\" like the other placeholders.
                            If "\" = Right$(strMacroText, 1) Then
                                strValue = Left$(strMacroText, Len(strMacroText) - 1)
                            End If
                        Else
                            '//秀丸の場合参照パスも同じでOK
                            strValue = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                            ' AppKey is only set once LoadSetupIni has run, so expanding this
                            ' branch earlier gives a path ending in a bare backslash.
                            strValue = strValue & "\" & psttSetup.AppKey
                        End If
                    End If

                Case INIMACRO_HIDEMARUMAILPATH
                    '//秀丸メールパスを取得
                    '//MFのRegTopKeyはデフォルトでHKEY_CURRENT_USERなので注意
                    pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
                    ' Here the order is reversed: the current-user TuruKameDir comes first and the
                    ' machine uninstall entry second.
                    pobjMF.RegSection = REGSECTION_HIDEMARUMAILCONFIG
                    strMacroText = pobjMF.RegistryGet(REGKEY_TURUKAMEDIR, "")
                    strValue = ""
                    If strMacroText <> "" Then
                        strValue = strMacroText
                        If "\" = Right$(strMacroText, 1) Then
                            strValue = Left$(strMacroText, Len(strMacroText) - 1)
                        End If
                    Else
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
                        pobjMF.RegSection = REGSECTION_HIDEMARUPATH
                        strMacroText = pobjMF.RegistryGet(REGKEY_UNINSTALLSTRING, "")
                        strValue = ""
                        If strMacroText <> "" Then
                            ' An uninstall string without the setup file name leaves an empty
                            ' value here; the Program Files fallback applies only when the
                            ' uninstall string itself is empty.
                            lngOffset = InStr(1, strMacroText, "\hmsetup.exe", CompareMethod.Text)
                            If lngOffset <> 0 Then
                                strValue = Left$(strMacroText, lngOffset - 1)
                                If Left$(strValue, 1) = """" Then
                                    strValue = Mid$(strValue, 2)
                                End If
                            End If
                        Else
                            '//秀丸メールの場合参照パスも同じでOK
                            strValue = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
                            strValue = strValue & "\" & psttSetup.AppKey
                        End If
                    End If

                Case INIMACRO_HIDEMARU_MACROPATH
                    '//秀丸マクロパスを取得
                    '//秀丸マクロパスがない場合、秀丸パスより取得する
                    strValue = ""
                    pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
                    pobjMF.RegSection = REGSECTION_HIDEMARU_ENV
                    ' MacroPath is used exactly as stored, without the trailing-backslash trimming
                    ' applied to TuruKameDir.
                    strMacroText = pobjMF.RegistryGet(REGKEY_MACROPATH, "")
                    If strMacroText <> "" Then
                        strValue = strMacroText
                    Else
                        pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
                        pobjMF.RegSection = REGSECTION_HIDEMARUPATH
                        strMacroText = pobjMF.RegistryGet(REGKEY_UNINSTALLSTRING, "")
                        strValue = ""
                        If strMacroText <> "" Then
                            lngOffset = InStr(1, strMacroText, "\hmsetup.exe", CompareMethod.Text)
                            If lngOffset <> 0 Then
                                strValue = Left$(strMacroText, lngOffset - 1)
                                If Left$(strValue, 1) = """" Then
                                    strValue = Mid$(strValue, 2)
                                End If
                            End If
                        Else
                            ' With neither a macro path nor an uninstall entry, the setup source
                            ' folder is used.
                            strValue = pstrSetupPath
                        End If
                    End If

            End Select
            '//マクロを変換した後文字列を連結
            strOutputString = Left$(strOutputString, lngStartMacroPos - 1) & strValue & Mid$(strOutputString, lngEndMacroPos + 1)
        Loop

        Return strOutputString

    End Function

    ''' <summary>
    ''' Fills psttSetup from the setup INI and returns True; it returns False for an unsupported
    ''' version, a missing SetupFilename, a missing File1 entry or any runtime error, possibly
    ''' leaving psttSetup partly filled.
    ''' </summary>
    Public Function LoadSetupIni() As Boolean

        Dim strFileName As String
        Dim lngOffset As Integer
        Dim strKey As String
        Dim lngIndex As Integer
        Dim varlist() As String

        Dim strTmpPath As String = ""

        ' Any runtime error, such as indexing past the fields of a short comma-separated entry,
        ' jumps to ERR_SUB and yields False.
        On Error GoTo ERR_SUB

        strFileName = pstrRunPath & "\" & pstrSetupIniFilename

        With psttSetup
            ' A missing Ver key defaults to "1"; an empty value is also treated as version 1.
            strKey = pobjINI.GetINI(INISECTION_INFO, INIKEY_INFO_VER, "1", strFileName)
            If strKey = "" Then
                .Version = 1
            Else
                .Version = Val(strKey)
            End If
            ' Val turns the text into a number, so "1" is accepted while "2" or a non-numeric
            ' "abc" (Val gives 0) makes the load fail.
            Select Case (.Version)
                Case 1
                    '//上下分離された設定はここへ書く

                Case Else
                    Return False
            End Select
        End With

        With psttSetup
            '//Setupセクション
            .AppTitle = pobjINI.GetINI(INISECTION_SETUP, INIKEY_SETUP_TITLE, "", strFileName)
            .Msg = pobjINI.GetINI(INISECTION_SETUP, "Msg", "", strFileName)

            .SetupFilename = pobjINI.GetINI(INISECTION_SETUP, INIKEY_SETUP_SETUPFILENAME, "", strFileName)
            '//セットアップファイル名をキーにする
            If .SetupFilename <> "" Then
                ' AppKey is the setup file name up to its last dot, e.g. "tool.setup.exe" gives
                ' "tool.setup"; a name without a dot is used whole.
                lngOffset = InStrRev(.SetupFilename, ".")
                If lngOffset <> 0 Then
                    .AppKey = Left$(.SetupFilename, lngOffset - 1)
                Else
                    .AppKey = .SetupFilename
                End If
            Else
                Return False
            End If

            ' Without a DefaultFolder entry the default is "$(PROGRAMFILES)\AppKey", stored here
            ' with the placeholder still unexpanded.
            .DefaultPath = pobjINI.GetINI(INISECTION_SETUP, INIKEY_SETUP_DEFPATH, INIMACRO_PROGRAMFILES & "\" & .AppKey, strFileName)

            '////Delphi 建ての場合
            '//まず、レジストリにパスを書きこんでいるか皆無なのでレジストリより設定されているか、取得する。
            '//レジストリ　HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\%$.AppKey%\InstallLocation を参照する

            pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
            pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & .AppKey
            ' An InstallLocation value in the app's uninstall key takes precedence; the
            ' title-specific searches run only when that value cannot be read.
            If pclsREG.GetValue("InstallLocation", "", strTmpPath) = False Then
                Select Case .AppTitle
                    Case APPTITLE_FOR_HMPV
                        Dim strSubKey() As String = New String() {}
                        Dim lngi As Integer = 0
                        Dim lngIsthEntry As Integer = -1
                        Dim struninstallString As String = ""
                        Dim strUninstallCmd As String = ""

                        '//VB6で作成したアプリケーションの場合
                        pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
                        pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
                        ' GetSubkeys fills strSubKey and returns the count used as the loop bound;
                        ' zero skips the scan.
                        lngIndex = pclsREG.GetSubkeys(strSubKey)
                        If lngIndex <> 0 Then
                            For lngi = 0 To (lngIndex - 1)
                                '//ST6UNST [ID]の形式によるレジストリが複数存在する場合があるので
                                '//その中でのエントリーの場所を取得する
                                If strSubKey(lngi) Like "ST6UNST *" Then
                                    strKey = ""
                                    ' SubKey is repointed at each candidate, and it still points
                                    ' at the matched entry when UninstallString is read just
                                    ' below.
                                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strSubKey(lngi)
                                    If (pclsREG.GetValue("DisplayName", "", strKey)) Then
                                        ' The loop does not stop on a match, so if several entries
                                        ' carry the same DisplayName the last one enumerated wins.
                                        If strKey = .AppTitle Then
                                            lngIsthEntry = lngi
                                            .VB6UninstallKey = strSubKey(lngi)
                                            pclsREG.GetValue(REGKEY_UNINSTALLSTRING, "", struninstallString)
                                        End If
                                    End If
                                End If
                            Next lngi
                        End If

                        ' Flags are reset first so that a failed search leaves VB6InstallFlg False
                        ' and VB6InstallPath empty.
                        .VB6InstallFlg = False
                        .VB6InstallPath = ""
                        If lngIsthEntry <> -1 Then
                            '//インストール済みの場合の処理
                            If struninstallString <> "" Then
                                strUninstallCmd = struninstallString
                                lngi = InStr(1, struninstallString, """")
                                If lngi > 0 Then
                                    struninstallString = Mid$(struninstallString, lngi + 1)
                                    lngi = InStr(1, struninstallString, """")
                                    If lngi > 0 Then
                                        struninstallString = Mid$(struninstallString, 1, lngi - 1)
                                    End If
                                End If
                                lngi = InStrRev(struninstallString, "\")
                                .VB6InstallPath = Mid$(struninstallString, 1, lngi - 1)
                                ' The found folder is used only when the expected DLL exists
                                ' there; otherwise the install goes to DefaultPath.
                                If pclsFiles.CheckFile(.VB6InstallPath & "\hmpv.dll") Then
                                    .VB6InstallFlg = True
                                    ' The unparsed uninstall command is kept whole, arguments
                                    ' included.
                                    .VB6UninstallCmd = strUninstallCmd
                                    .InstallPath = .VB6InstallPath
                                Else
                                    .InstallPath = .DefaultPath
                                End If
                            Else
                                .InstallPath = .DefaultPath
                            End If
                        Else
                            .InstallPath = .DefaultPath
                        End If

                    ' Same search as above, but the DisplayName is compared with a fixed name
                    ' rather than with AppTitle.
                    Case APPTITLE_FOR_HMNETEX
                        Dim strSubKey() As String = New String() {}
                        Dim lngi As Integer = 0
                        Dim lngIsthEntry As Integer = -1
                        Dim struninstallString As String = ""
                        Dim strUninstallCmd As String = ""

                        '//VB6で作成したアプリケーションの場合
                        pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
                        pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
                        lngIndex = pclsREG.GetSubkeys(strSubKey)
                        If lngIndex <> 0 Then
                            For lngi = 0 To (lngIndex - 1)
                                '//ST6UNST [ID]の形式によるレジストリが複数存在する場合があるので
                                '//その中でのエントリーの場所を取得する
                                If strSubKey(lngi) Like "ST6UNST *" Then
                                    strKey = ""
                                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strSubKey(lngi)
                                    If (pclsREG.GetValue("DisplayName", "", strKey)) Then
                                        ' The required DisplayName differs from
                                        ' APPTITLE_FOR_HMNETEX, so an entry whose name equals the
                                        ' title does not match.
                                        If strKey = "Hidemarnet Explorer" Then
                                            lngIsthEntry = lngi
                                            .VB6UninstallKey = strSubKey(lngi)
                                            pclsREG.GetValue(REGKEY_UNINSTALLSTRING, "", struninstallString)
                                        End If
                                    End If
                                End If
                            Next lngi
                        End If

                        .VB6InstallFlg = False
                        .VB6InstallPath = ""
                        If lngIsthEntry <> -1 Then
                            '//インストール済みの場合の処理
                            If struninstallString <> "" Then
                                strUninstallCmd = struninstallString
                                lngi = InStr(1, struninstallString, """")
                                struninstallString = Mid$(struninstallString, lngi + 1)
                                lngi = InStr(1, struninstallString, """")
                                If lngi Then
                                    struninstallString = Mid$(struninstallString, 1, lngi - 1)
                                End If
                                lngi = InStrRev(struninstallString, "\")
                                .VB6InstallPath = Mid$(struninstallString, 1, lngi - 1)
                                If pclsFiles.CheckFile(.VB6InstallPath & "\hmnetex.dll") Then
                                    .VB6InstallFlg = True
                                    .VB6UninstallCmd = strUninstallCmd
                                    .InstallPath = .VB6InstallPath
                                Else
                                    .InstallPath = .DefaultPath
                                End If
                            Else
                                .InstallPath = .DefaultPath
                            End If
                        Else
                            .InstallPath = .DefaultPath
                        End If

                    ' Other titles have no legacy search and install to DefaultPath.
                    Case Else
                        .InstallPath = .DefaultPath
                End Select

            Else
                ' A registered InstallLocation is used verbatim.
                .InstallPath = strTmpPath
            End If

            strKey = ""
            strKey = pobjINI.GetINI(INISECTION_SETUP, INIKEY_SETUP_HIDEMARUADDIN, "0", strFileName)
            ' Only the exact text "0" clears AddinFlg; a missing key gives "0", and any other
            ' value sets it.
            If strKey = "0" Then
                .AddinFlg = False
            Else
                .AddinFlg = True
            End If
            strKey = ""

            ' These three values are stored as read, with no splitting or placeholder expansion
            ' here.
            .StartupInfo = pobjINI.GetINI(INISECTION_SETUP, INIKEY_SETUP_STARTUP, "", strFileName)
            .PublisherName = pobjINI.GetINI(INISECTION_SETUP, INIKEY_SETUP_PUBLISHERNAME, "", strFileName)
            .ShortcutInfo = pobjINI.GetINI(INISECTION_SETUP, INIKEY_SETUP_SHORTCUTINFO, "", strFileName)

        End With

        '//Filesセクション
        For lngIndex = 1 To MAXSETUPFILES
            ' Entries File1, File2 and so on are read until the first missing number; a missing
            ' File1 fails the whole load.
            strKey = pobjINI.GetINI(INISECTION_FILES, INIKEY_FILES_FILE & CStr(lngIndex), "", strFileName)
            If strKey = "" Then
                If lngIndex = 1 Then
                    Return False
                Else
                    Exit For
                End If
            End If
            ' Each entry is filename, install path, RegFlg, CopyFlg separated by commas, so a
            ' field cannot contain a comma; extra fields are ignored.
            varlist = Split(strKey, ",")
            psttSetup.Files(lngIndex).Filename = varlist(0)
            psttSetup.Files(lngIndex).InstallPath = varlist(1)
            psttSetup.Files(lngIndex).RegFlg = varlist(2)
            psttSetup.Files(lngIndex).CopyFlg = varlist(3)

            '//終了時に初期化
            varlist = New String() {}
        Next lngIndex

        '//Regsセクション
        For lngIndex = 1 To MAXSETUPFILES
            ' Reg entries are optional; the list simply ends at the first missing number and each
            ' entry needs six fields.
            strKey = pobjINI.GetINI(INISECTION_REGS, INIKEY_REGS_REG & CStr(lngIndex), "", strFileName)
            If strKey = "" Then
                Exit For
            End If
            varlist = Split(strKey, ",")
            psttSetup.Regs(lngIndex).RegTitle = varlist(0)
            psttSetup.Regs(lngIndex).RegHKey = varlist(1)
            psttSetup.Regs(lngIndex).RegSection = varlist(2)
            psttSetup.Regs(lngIndex).RegKey = varlist(3)
            psttSetup.Regs(lngIndex).RegValue = varlist(4)
            psttSetup.Regs(lngIndex).RegType = varlist(5)
            '//終了時に初期化
            varlist = New String() {}
        Next lngIndex

        '//除去レジストリ
        For lngIndex = 1 To MAXSETUPFILES
            strKey = pobjINI.GetINI(INISECTION_REGS, INIKEY_REGS_REMOVEREG & CStr(lngIndex), "", strFileName)
            If strKey = "" Then
                Exit For
            End If
            varlist = Split(strKey, ",")
            ' RemoveReg needs hive and section; the key field is read only when a third field
            ' exists.
            psttSetup.RemoveRegs(lngIndex).RegHKey = varlist(0)
            psttSetup.RemoveRegs(lngIndex).RegSection = varlist(1)
            If UBound(varlist) > 1 Then
                psttSetup.RemoveRegs(lngIndex).RegKey = varlist(2)
            End If
            '//終了時に初期化
            varlist = New String() {}
        Next lngIndex

        '//Menuセクション
        psttSetup.MenuPath = pobjINI.GetINI(INISECTION_MENU, INIKEY_MENU_PATH, "", strFileName)
        ' varlist is emptied after each entry as well, so no fields from one entry are carried
        ' into the next.
        varlist = New String() {}
        For lngIndex = 1 To MAXSETUPFILES
            strKey = ""
            strKey = pobjINI.GetINI(INISECTION_MENU, INIKEY_MENU_ITEM & CStr(lngIndex), "", strFileName)
            If strKey = "" Then
                Exit For
            End If
            varlist = Split(strKey, ",")
            With psttSetup.MenuItem(lngIndex)
                ' A five-field item adds an enabled switch; four fields and any other count use
                ' the first four fields and stay enabled, so fewer than four fields ends the load
                ' with False.
                Select Case (varlist.Length)
                    Case 4
                        .Title = varlist(0)
                        .AppPath = varlist(1)
                        .CLine = varlist(2)
                        .IconInfo = varlist(3)
                        .EnabledFlg = True
                    Case 5
                        .Title = varlist(0)
                        .AppPath = varlist(1)
                        .CLine = varlist(2)
                        .IconInfo = varlist(3)
                        ' A fifth field of "0" keeps the item enabled; any other value disables
                        ' it.
                        If varlist(4) = "0" Then
                            .EnabledFlg = True
                        Else
                            .EnabledFlg = False
                        End If
                        ' MenuOpt is set to 1 as soon as any five-field item is read and is not
                        ' set back.
                        psttSetup.MenuOpt = 1
                    Case Else
                        '//ひとまず4以外は考慮していない
                        .Title = varlist(0)
                        .AppPath = varlist(1)
                        .CLine = varlist(2)
                        .IconInfo = varlist(3)
                        .EnabledFlg = True
                End Select
            End With

            '//終了時に初期化
            varlist = New String() {}
        Next lngIndex

        ' All sections were read without error.
        Return True

' Reached only through On Error GoTo; the normal path has already returned.
ERR_SUB:
        Return False

    End Function

End Module
