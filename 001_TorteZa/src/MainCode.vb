' Holds the setup-wide shared state and helper routines that the installer and uninstaller call:
' registry flags and clean-up across user hives, keeping a protected password across a reinstall,
' removing the uninstall entry, making a startup shortcut, and closing a running product window
' before files are touched. Most routines pick their behaviour from a product title and return
' early or do nothing for titles they do not name. All registry work goes through the one shared
' pclsREG object, whose HKEY and SubKey properties act as a cursor, so each routine sets both
' before every read, write or delete. SaveSWPass writes a machine-protected file, SetSWCode reads
' it back into registry values, and ClearSWData deletes both, so SetSWCode must run before
' ClearSWData for the value to be restored.
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

Partial Module MainCode
    ''' <summary>
    ''' Window titles that CheckRunApp looks for with FindWindow, so they must match the running
    ''' program's caption exactly.
    ''' </summary>
    Public Const APPTITLE_FOR_TKCSYNC = "秀丸アドレス帳シンクロナイザ"
    Public Const APPTITLE_FOR_HMREMINDER = "秀丸リマインダ"

    'Win32APIのモジュール
    Declare Function FindWindow Lib "user32.dll" Alias "FindWindowA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpClassName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpWindowName As String) As Integer
    ''' <summary>
    ''' These ANSI Win32 declarations pass window handles as 32-bit Integer values, and every caller
    ''' in this module follows that.
    ''' </summary>
    Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    Declare Function SendMessageTimeout Lib "user32" Alias "SendMessageTimeoutA" (ByVal hwnd As Integer, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByVal fuFlags As Integer, ByVal uTimeout As Integer, ByVal lpdwResult As Integer) As Integer
    Declare Function GetLastActivePopup Lib "user32" (ByVal hwndOwner As Integer) As Integer
    Declare Function GetWindowText Lib "user32" Alias "GetWindowTextA" (ByVal hwnd As Integer, ByVal lpString As String, ByVal cch As Integer) As Integer
    Declare Function IsWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    Declare Sub Sleep Lib "kernel32" Alias "Sleep" (ByVal dwMilliseconds As Integer)
    Declare Function GetTickCount Lib "kernel32" () As Integer
    Declare Function GetParent Lib "user32" (ByVal hwnd As Integer) As Integer
    Declare Function IsWindowVisible Lib "user32" (ByVal hwnd As Integer) As Integer
    Declare Function GetWindow Lib "user32.dll" (ByVal hwnd As Integer, ByVal uCmd As Integer) As Integer
    ''' <summary>
    ''' Private, so it can be called only from within this module.
    ''' </summary>
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, ByVal lpsz1 As String, ByVal lpsz2 As String) As Integer

    'アセンブリ名
    Public Const ASMREG32NAME = "TorteZa2.exe"
    'レジストリパス----------------------------------------------------------------
    '秀丸パス
    '秀丸アドレス帳シンクロナイザパス
    Public Const REGSECTION_HIDEMARUMAILCONFIG = "Software\Evdeza\TuruKame\Config"

    '秀丸テンプレートパス
    Public Const REGSECTION_HIDEMARU_ENV = "Software\Evdeza\Hidemaru\Env"

    'セットアップイニファイルセクション-------------------------------------------
    '個別セクション
    Public Const INISECTION_PUBLIC = "Public"

    '$(HIDEMARUMAILPATH)
    '$(PROGRAMFILES)
    '$(COMMONFILES)

    'Setupセクションキー-------------
    'Filesセクションキー-------------
    'Regsセクションキー--------------
    'Setupセクションキー-------------
    'Infoセクションキー--------------
    'Menuセクションキー--------------

    'INIマクロ置換文字
    'INIマクロ置換文字---パスは理由があるので別文字--

    'コントロール系の定数------------------------
    Public Const WM_USER = &H400
    ''' <summary>
    ''' Standard Win32 message and SendMessageTimeout flag values, used by CheckRunApp to ask a
    ''' window to close without hanging on an unresponsive one.
    ''' </summary>
    Public Const WM_CLOSE = &H10
    Public Const WM_COMMAND = &H111
    Public Const SMTO_ABORTIFHUNG = &H2
    Public Const SMTO_BLOCK = &H1

    Public pdblScaleW As Double = 1
    'コントロール系の定数------------------------
    REM グローバル変数 ========================================================================
    Public pobjMF As New MyFunction
    ''' <summary>
    ''' Helper objects created once when the module loads and shared by every routine; pclsREG in
    ''' particular keeps the HKEY and SubKey set by the last caller, so code must not assume any
    ''' earlier value.
    ''' </summary>
    Public pobjINI As New inicls
    Public pclsCOM As New ComRegistrar
    Public pclsSYSTEM As New clsSystem
    Public pclsREG As New RegistryHelper
    Public pclsFiles As New FileSystemHelper
    Public pclsCONTROL As New clsControl
    Public pclsFS As New clsFileSystem

    Public pstrRunPath As String
    Public pstrSetupPath As String
    '------------------------------------------------------------------
    '**セットアップ用-----**
    '**-------------------**
    Public psttSetup As SetupIni 'セットアップ用
    '起動時レジストリから取得した秀丸のインストールディレクトリ
    '-----------------------------------------------------------
    Public pstrHidemaruPath As String
    Public pstrHidemaruMailPath As String
    Public pstrSetupIniFilename As String
    Public pstrSetupLogFilename As String
    Public pintAllFileSize As Integer
    Public pbolCopyResult As Boolean
    Public pbolOverWriteFlg As Boolean
    Public pintOverWriteResult As Integer 'OverWrite Choice
    Public pbolUninstallFlg As Boolean

    Public pbolMakeFolderFlg As Boolean = False

    Public strAsmPath As String
    Public pstrMyFilename As String
    Public pbolX64Flg As Boolean

    'インストール先ディレクトリを返す
    Public pstrSystemFolder As String
    Public pstrTempFolder As String

    'パラメータで上書きされる可能性のある、セットアップファイルパス
    Public pstrORGSetupFilePath As String

    Public pstrLogHead As String

    ''' <summary>
    ''' Visits each user-account hive under HKEY_USERS and sets or removes the SkyDriveHostFlg value
    ''' in that user's Config key, depending on whether any saved FTP entry has ServerType 2.
    ''' </summary>
    Public Sub SetSkyDriveFlg()
        Dim i, j As Integer
        Dim strSID() As String = Nothing
        Dim strSetFTP() As String = Nothing
        pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_USERS
        pclsREG.SubKey = ""
        ' The return value is discarded because the loop below reuses i as its index and walks the
        ' array that GetSubkeys filled.
        i = pclsREG.GetSubkeys(strSID)

        For i = 0 To strSID.Length - 1
            ' Keeps only hive names containing "S-1-5-21", the SID prefix of ordinary user
            ' accounts, which skips the built-in system hives.
            If InStr(1, strSID(i), "S-1-5-21", CompareMethod.Text) <> 0 Then
                pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_USERS
                pclsREG.SubKey = strSID(i) & "\Software\Evdeza\HmnetEx\FTP"
                ' j is a subkey count here; zero means the user has no FTP entries, and then the
                ' flag is neither set nor deleted.
                j = pclsREG.GetSubkeys(strSetFTP)
                If j <> 0 Then
                    Dim bolFlg As Boolean = False

                    ' Stops at the first entry whose ServerType is 2, so a user with three entries
                    ' whose second has type 2 reads only two of them.
                    For j = 0 To strSetFTP.Length - 1
                        Dim iServerType As Integer = 0
                        pclsREG.SubKey = strSID(i) & "\Software\Evdeza\HmnetEx\FTP\" & strSetFTP(j)
                        ' The default of 0 applies when the value is missing, so such an entry
                        ' never sets the flag.
                        pclsREG.GetValue("ServerType", 0, iServerType)
                        If iServerType = 2 Then
                            bolFlg = True
                            Exit For
                        End If
                    Next


                    If bolFlg Then
                        pclsREG.SubKey = strSID(i) & "\Software\Evdeza\HmnetEx\Config"
                        pclsREG.SetValue("SkyDriveHostFlg", 1)

                    Else
                        pclsREG.SubKey = strSID(i) & "\Software\Evdeza\HmnetEx\Config"
                        pclsREG.DeleteKey("SkyDriveHostFlg")
                    End If
                End If
            End If


        Next

    End Sub

    ''' <summary>
    ''' Returns False only when the product title matches and some other uninstall entry records
    ''' this same folder in its sk.lib.dll value; every other path returns True, the value given by
    ''' the NEXTPROC label.
    ''' </summary>
    Public Function IsDeleteSKLIB(ByVal TargetPath As String) As Boolean
        Dim strReg As String
        Dim typHKEY As RegistryHelper.REGTOPKEY
        Dim i As Integer
        Dim strSub() As String = Nothing
        Dim SKLIBPath As String = ""
        Dim tmpPath As String = ""

        Select Case psttSetup.AppTitle
            Case APPTITLE_FOR_HMNETEX
                tmpPath = LCase(TargetPath)


                ' A path with no sk.lib.dll in it means the target is some other file, so True is
                ' returned at once.
                i = InStr(1, tmpPath, "sk.lib.dll", CompareMethod.Text)

                If i = 0 Then
                    IsDeleteSKLIB = True

                Else
                    ' Keeps the text before the file name minus one more character, so
                    ' "c:\app\sk.lib.dll" (match at 8) gives Mid(…,1,6) = "c:\app", the folder
                    ' without its backslash.
                    tmpPath = Mid(tmpPath, 1, i - 2)

                    ' Removes a trailing backslash that is still left after the cut, so the result
                    ' compares equal to folder paths stored without one.
                    If "\" = Mid(tmpPath, Len(tmpPath), 1) Then
                        tmpPath = Mid(tmpPath, 1, Len(tmpPath) - 1)
                    End If
                    With pclsREG
                        .HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
                        .SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
                        ' Each uninstall subkey is checked for an sk.lib.dll value that names the
                        ' same folder, ignoring case; a match means another installed product
                        ' still uses that copy.
                        For i = 0 To .GetSubkeys(strSub) - 1
                            .SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strSub(i)
                            .GetValue("sk.lib.dll", "", SKLIBPath)
                            If LCase(SKLIBPath) = LCase(tmpPath) Then
                                IsDeleteSKLIB = False
                                Exit Function
                            End If
                        Next
                    End With

                    GoTo NEXTPROC
                End If

            Case Else
                IsDeleteSKLIB = True

        End Select



NEXTPROC:
        IsDeleteSKLIB = True

    End Function

    ''' <summary>
    ''' Records SetupPath as this product's sk.lib.dll value under its uninstall key, which
    ''' IsDeleteSKLIB later looks for in other products' entries; the switch tests the global setup
    ''' title, not the AppTitle argument.
    ''' </summary>
    Public Sub SetSKLIB(ByVal AppTitle As String, ByVal SetupPath As String)
        Dim strReg As String
        Dim typHKEY As RegistryHelper.REGTOPKEY

        Select Case psttSetup.AppTitle
            Case APPTITLE_FOR_HMNETEX
                strReg = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & AppTitle
                With pclsREG
                    .HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
                    .SubKey = strReg
                    .SetValue("sk.lib.dll", SetupPath)
                End With
        End Select

    End Sub

    ''' <summary>
    ''' Removes the protected subkey from each account under SK.Live\Account, first for the current
    ''' user and then for each SID in SIDKeys, and prunes each parent key (account, Account,
    ''' SK.Live) once it is left empty.
    ''' </summary>
    Public Sub RemoveRegSKLIB(ByVal SIDKeys() As String)
        ' Every registry error is ignored, so a missing key at any level lets the remaining steps
        ' still run.
        On Error Resume Next

        Dim Nonestr As String = ""

        Select Case psttSetup.AppTitle
            Case APPTITLE_FOR_HMNETEX
                ' The subkey name is derived by MakeMD5Key from a fixed input, so it is the same
                ' on every machine.
                Nonestr = pclsSYSTEM.MakeMD5Key("00000000440E0D7F")
            Case Else
                Exit Sub
        End Select

        Dim strSkApp As String = "Software\Evdeza"
        Dim strSnApp As String = "Software\Evdeza\SK.Live"
        Dim strSn As String = "Software\Evdeza\SK.Live\Account"
        Dim strLiveIDs() As String = Nothing
        Dim strFolders() As String = Nothing
        Dim i, j, k, l As Integer

        i = 0
        j = 0
        k = 0
        l = 0

        'CurrentUser
        With pclsREG
            .HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = strSn
            i = .GetSubkeys(strLiveIDs)
            If i <> 0 Then
                For j = 0 To i - 1
                    .SubKey = strSn & "\" & strLiveIDs(j)
                    .DeleteSubKey(Nonestr)

                    ' The array is reset so an earlier result cannot be mistaken for subkeys of
                    ' this account; a count of zero means the account key is now empty and can go.
                    ReDim strFolders(0)
                    l = .GetSubkeys(strFolders)
                    If l = 0 Then
                        .SubKey = strSn
                        .DeleteSubKey(strLiveIDs(j))
                    End If
                Next
            End If

            ' After the loop the Account key is counted again; if nothing is left, Account is
            ' deleted from SK.Live, and then SK.Live from its parent if it is also empty.
            .SubKey = strSn
            ReDim strLiveIDs(0)
            i = .GetSubkeys(strLiveIDs)
            If i = 0 Then
                .SubKey = strSnApp
                .DeleteSubKey("Account")
            End If

            .SubKey = strSnApp
            ReDim strLiveIDs(0)
            i = .GetSubkeys(strLiveIDs)
            If i = 0 Then
                .SubKey = strSkApp
                .DeleteSubKey("SK.Live")
            End If

            ' The same delete-and-prune sequence is repeated under HKEY_USERS, with each SID
            ' placed in front of the same relative paths.
            If Not SIDKeys Is Nothing Then
                'Other User
                .HKEY = RegistryHelper.REGTOPKEY.HKEY_USERS


                For j = 0 To SIDKeys.Length - 1
                    .SubKey = SIDKeys(j) & "\" & strSn
                    i = .GetSubkeys(strLiveIDs)
                    If i <> 0 Then
                        For k = 0 To i - 1
                            .SubKey = SIDKeys(j) & "\" & strSn & "\" & strLiveIDs(k)
                            .DeleteSubKey(Nonestr)

                            ReDim strFolders(0)
                            l = .GetSubkeys(strFolders)
                            If l = 0 Then
                                .SubKey = SIDKeys(j) & "\" & strSn
                                .DeleteSubKey(strLiveIDs(k))
                            End If

                        Next
                    End If

                    .SubKey = SIDKeys(j) & "\" & strSn
                    ReDim strLiveIDs(0)
                    i = .GetSubkeys(strLiveIDs)
                    If i = 0 Then
                        .SubKey = SIDKeys(j) & "\" & strSnApp
                        .DeleteSubKey("Account")
                    End If

                    .SubKey = SIDKeys(j) & "\" & strSnApp
                    ReDim strLiveIDs(0)
                    i = .GetSubkeys(strLiveIDs)
                    If i = 0 Then
                        .SubKey = SIDKeys(j) & "\" & strSkApp
                        .DeleteSubKey("SK.Live")
                    End If
                Next
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only mode 0 does anything: Param is one quoted, comma-separated string whose first four
    ''' fields are passed to MakeShortCutMenu to make a current-user startup shortcut.
    ''' </summary>
    Public Sub StartupFunction(ByVal Mode As Integer, ByVal Param As String)
        ' An empty Param is taken as a failed shortcut request and ignored, so no log is written.
        If Param = "" Then
            'ショートカット作成に失敗した可能性あり
            Exit Sub
        End If

        Dim strShortCutParams() As String
        Select Case Mode
            Case 0
                ' Split must yield at least four fields, or reading strShortCutParams(3) raises an
                ' error, because nothing here checks the count.
                strShortCutParams = Split(pobjMF.CutQuote(Param), ",")
                Dim strShortCutResult As String = ""
                pclsFiles.MakeShortCutMenu(FileSystemHelper.ShortcutLocation.CURRENTUSERS_STARTUP, "", _
                                        strShortCutParams(0), _
                                        strShortCutParams(1), _
                                        strShortCutParams(2), _
                                        strShortCutParams(3), _
                                        True, strShortCutResult)
                ' Overwrites startup.log next to the running program with the shortcut result in
                ' Shift-JIS, so only the latest attempt is kept.
                pclsFiles.TextFileWrite(My.Application.Info.DirectoryPath & "\startup.log", strShortCutResult, False, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
        End Select

    End Sub


    ''' <summary>
    ''' Encrypts Password with DPAPI at machine scope and writes it to a file in the system folder,
    ''' replacing any older file; any failure is swallowed, so the caller gets no sign that nothing
    ''' was saved.
    ''' </summary>
    Public Sub SaveSWPass(ByVal AppTitle As String, ByVal Password As String)
        Try
            Dim strSaveDatFilepath As String = ""
            Dim strSystemfolder As String = ""
            Dim bytCipher As Byte()


            If AppTitle = "" Then
                Exit Sub

            ElseIf Password = "" Then
                Exit Sub

            End If


            strSystemfolder = pclsSYSTEM.GetSpecialFolder(clsSystem.SpecialFolderKind.SystemFolder, True)

            Select Case AppTitle
                Case APPTITLE_FOR_HMNETEX
                    strSaveDatFilepath = "\HEInst.pdb"
            End Select

            strSaveDatFilepath = strSystemfolder & strSaveDatFilepath
            '暗号化
            bytCipher = ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(Password), Nothing, DataProtectionScope.LocalMachine)

            ' The old file is deleted before writing, although WriteAllBytes with append False
            ' would also replace its contents.
            If pclsFiles.CheckFile(strSaveDatFilepath) Then
                pclsFiles.DeleteFile(strSaveDatFilepath, FileSystemHelper.FILEDELETEMODE.NoMessage)
            End If
            My.Computer.FileSystem.WriteAllBytes(strSaveDatFilepath, bytCipher, False)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Removes what SetSWCode restores: the saved password file and the UninstallKey value in both
    ''' the current-user and machine keys.
    ''' </summary>
    Public Sub ClearSWData(ByVal AppTitle As String)
        Dim strSaveDatFilepath As String = ""
        Dim strSaveCurrentUserRegSection As String = ""
        Dim strSaveLocalMachineRegSection As String = ""
        Dim strSystemfolder As String = ""
        Dim bytCipher As Byte()

        Select Case AppTitle
            Case APPTITLE_FOR_HMNETEX
                ' Uses the global pstrSystemFolder rather than looking the folder up, so that
                ' variable must already be set before this is called.
                strSaveDatFilepath = pstrSystemFolder & "\HEInst.pdb"
                strSaveCurrentUserRegSection = "Software\Evdeza\hmnetex\Config"
                strSaveLocalMachineRegSection = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\hmnetex"
        End Select

        If pclsFiles.CheckFile(strSaveDatFilepath) Then
            pclsFiles.DeleteFile(strSaveDatFilepath, FileSystemHelper.FILEDELETEMODE.NoMessage)
        End If

        With pclsREG
            .HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = strSaveCurrentUserRegSection
            .DeleteKey("UninstallKey")
        End With

        With pclsREG
            .HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
            .SubKey = strSaveLocalMachineRegSection
            .DeleteKey("UninstallKey")
        End With

    End Sub

    ''' <summary>
    ''' Appends one line to the setup log in Shift-JIS, with no time stamp.
    ''' </summary>
    Public Sub InfoLog(ByVal Message As String)
        ' pstrSetupLogFilename must already hold the log path; the True argument makes each call
        ' add to the file rather than replace it.
        pclsFiles.TextFileWrite(pstrSetupLogFilename, Message & vbCrLf, True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
    End Sub

    ''' <summary>
    ''' Args(1) is the hive, Args(2) the key and Args(3) an optional value name. A value name
    ''' deletes that value; without one the whole key is deleted.
    ''' </summary>
    Public Sub RemoveReg(ByVal Args() As String)
        Dim strKey As String = Args(2)
        Dim intPos As Integer

        With pclsREG
            Select Case UCase(Args(1))
                Case "HKEY_CURRENT_USER"
                    .HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
                Case "HKEY_LOCAL_MACHINE"
                    .HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
                Case "HKEY_USERS"
                    .HKEY = RegistryHelper.REGTOPKEY.HKEY_USERS
                Case Else
                    Exit Sub
            End Select

            ' UBound is checked first so a three-element Args array with no value name does not
            ' cause an index error.
            If UBound(Args) >= 3 AndAlso Args(3) <> "" Then
                .SubKey = strKey
                .DeleteKey(Args(3))
            Else
                ' Splits the key at its last backslash: "Software\A\B" opens "Software\A" and
                ' deletes subkey "B"; a key without any backslash is left untouched.
                intPos = InStrRev(strKey, "\")
                If intPos = 0 Then Exit Sub
                .SubKey = Left(strKey, intPos - 1)
                .DeleteSubKey(Mid(strKey, intPos + 1))
            End If
        End With
    End Sub

    ''' <summary>
    ''' Removes this product's uninstall entry. Before AppKey is known, the entry is the one
    ''' whose UninstallString names the setup log.
    ''' </summary>
    Public Sub DeleteUninstallReg()
        Const UNINSTALLSECTION As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        Dim strSubkeys() As String = New String() {}
        Dim strUninstallString As String = ""
        Dim strAppKey As String = psttSetup.AppKey
        Dim intI As Integer

        With pclsREG
            .HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
            ' With no AppKey yet, the uninstall entry is found by its UninstallString containing
            ' the setup log file name, ignoring case, and the first match is used.
            If strAppKey = "" And pstrSetupLogFilename <> "" Then
                .SubKey = UNINSTALLSECTION
                .GetSubkeys(strSubkeys)
                For intI = 0 To strSubkeys.Length - 1
                    .SubKey = UNINSTALLSECTION & "\" & strSubkeys(intI)
                    .GetValue(REGKEY_UNINSTALLSTRING, "", strUninstallString)
                    If InStr(1, strUninstallString, pstrSetupLogFilename, CompareMethod.Text) <> 0 Then
                        strAppKey = strSubkeys(intI)
                        Exit For
                    End If
                Next
            End If
            ' If neither source gives a key, nothing is deleted and ClearSWData is skipped as
            ' well.
            If strAppKey = "" Then Exit Sub

            .SubKey = UNINSTALLSECTION
            .DeleteSubKey(strAppKey)
        End With
        ' The saved password data is cleared only after the uninstall entry has been removed.
        ClearSWData(psttSetup.AppTitle)
    End Sub

    ''' <summary>
    ''' Writes the password saved by SaveSWPass back into the registry values that ClearSWData
    ''' removes. Titles without saved data are left alone.
    ''' </summary>
    Public Sub SetSWCode(ByVal AppTitle As String)
        Dim strSaveDatFilepath As String = ""
        Dim strSaveCurrentUserRegSection As String = ""
        Dim strSaveLocalMachineRegSection As String = ""
        Dim strCode As String

        Select Case AppTitle
            Case APPTITLE_FOR_HMNETEX
                ' Looks up the system folder directly, unlike ClearSWData, so it does not depend
                ' on pstrSystemFolder having been set.
                strSaveDatFilepath = pclsSYSTEM.GetSpecialFolder(clsSystem.SpecialFolderKind.SystemFolder, True) & "\HEInst.pdb"
                strSaveCurrentUserRegSection = "Software\Evdeza\hmnetex\Config"
                strSaveLocalMachineRegSection = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\hmnetex"
            Case Else
                Exit Sub
        End Select

        If Not pclsFiles.CheckFile(strSaveDatFilepath) Then Exit Sub
        Try
            ' A file that cannot be read or decrypted, for example one written on another machine,
            ' makes the routine stop without writing any registry values.
            strCode = System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(My.Computer.FileSystem.ReadAllBytes(strSaveDatFilepath), Nothing, DataProtectionScope.LocalMachine))
        Catch ex As Exception
            Exit Sub
        End Try
        ' The decrypted text is re-encoded by ConvPassword2 before storing, so the registry holds
        ' the encoded form, not the plain password.
        strCode = pclsSYSTEM.ConvPassword2(strCode, clsSystem.PasswordCipherMode.ENCODE)

        ' The same encoded value is written to both the current-user and the machine uninstall
        ' key.
        With pclsREG
            .HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
            .SubKey = strSaveCurrentUserRegSection
            .SetValue("UninstallKey", strCode)

            .HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
            .SubKey = strSaveLocalMachineRegSection
            .SetValue("UninstallKey", strCode)
        End With
    End Sub

    ''' <summary>
    ''' Mode 0 is the install and 1 the uninstall. When the product's window is open, the user is
    ''' asked to let it close; False means the setup must end.
    ''' </summary>
    Public Function CheckRunApp(ByVal Mode As Integer, ByVal AppTitle As String, ByVal SetupFilename As String) As Boolean
        Dim hwnd As Integer
        Dim strMsg As String
        Dim intStartTick As Integer

        ' Only these two product titles are checked; any other title passes at once.
        Select Case AppTitle
            Case APPTITLE_FOR_TKCSYNC, APPTITLE_FOR_HMREMINDER
            Case Else
                Return True
        End Select

        ' FindWindow matches by exact window title with any class; no such window means there is
        ' nothing to close.
        hwnd = FindWindow(Nothing, AppTitle)
        If hwnd = 0 Then Return True

        strMsg = AppTitle & "が動作中です。" & IIf(Mode = 0, "インストール", "アンインストール") & "のために今すぐ終了させてもよろしいですか？"
        If MsgBoxResult.Yes <> MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) Then
            Return False
        End If

        ' WM_CLOSE is sent with a 500 ms limit and SMTO_ABORTIFHUNG, so a hung window cannot block
        ' setup; the wait below decides success.
        SendMessageTimeout(hwnd, WM_CLOSE, 0, 0, SMTO_ABORTIFHUNG Or SMTO_BLOCK, 500, 0)
        intStartTick = GetTickCount()
        ' Polls every 100 ms until the handle is no longer a window, so up to about 150 checks are
        ' made before the 15000 ms limit reports failure and returns False.
        While IsWindow(hwnd) <> 0
            If (GetTickCount() - intStartTick) >= 15000 Then
                strMsg = AppTitle & " の終了に失敗しました。手動で終了させてから、もう一度実行してください。"
                MsgBox(strMsg, MsgBoxStyle.Critical, My.Application.Info.Title)
                Return False
            End If
            Sleep(100)
        End While
        Return True
    End Function

End Module
