''' <summary>
'''  TuruKameの関連情報を取得する
''' </summary>
Public Class clsTuruKame

    ''' <summary>
    ''' Searches only top-level windows, because a parent and child-after of 0 are passed, and
    ''' matches them by class name and title; handles are carried as Integer throughout this class.
    ''' </summary>
    Private Declare Function FindWindowEx Lib "user32" Alias "FindWindowExA" (ByVal hWnd1 As Integer, ByVal hWnd2 As Integer, <MarshalAs(UnmanagedType.LPStr)> ByVal lpsz1 As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpsz2 As String) As Integer
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetWindow Lib "user32.dll" (ByVal hwnd As Integer, ByVal uCmd As Integer) As Integer
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer

    ''' <summary>
    ''' The uCmd values for GetWindow; the code below uses only GW_CHILD, GW_OWNER and GW_HWNDNEXT.
    ''' </summary>
    Private Const GW_HWNDFIRST As Int16 = 0
    Private Const GW_HWNDLAST As Int16 = 1
    Private Const GW_HWNDNEXT As Int16 = 2
    Private Const GW_HWNDPREV As Int16 = 3
    Private Const GW_OWNER As Int16 = 4
    Private Const GW_CHILD As Int16 = 5

    ''' <summary>
    ''' A cached executable name; an empty string means it has not been resolved yet.
    ''' </summary>
    Private mstrExecFilename As String = ""

    ''' <summary>
    ''' 秀丸メールのファイル名称を返す
    ''' </summary>
    Public Property ExecFilename As String
        ' 秀丸メールのファイル名称を返す
        Get
            ' TuruKame.exe is tried before ProMail.exe. If neither exists under AppPath, the cache
            ' stays empty and the next Get probes the disk again, reading the registry path each
            ' time.
            If mstrExecFilename = "" Then
                If CheckFile(AppPath() & "\TuruKame.exe") = True Then
                    mstrExecFilename = "TuruKame.exe"
                Else
                    If CheckFile(AppPath() & "\ProMail.exe") = True Then
                        mstrExecFilename = "ProMail.exe"
                    End If
                End If
            End If
            Return mstrExecFilename
        End Get
        ' 秀丸メールのファイル名称を設定する
        Set(Value As String)
            mstrExecFilename = Value
        End Set
    End Property

    ''' <summary>
    ''' ファイル存在チェック
    ''' </summary>
    ''' <param name="Filename">ファイル名称</param>
    ''' <returns>True:ファイルは存在する、False：ファイルは存在しない</returns>
    Private Function CheckFile(Filename As String) As Boolean

        ' With Resume Next, an exception from FileExists does not escape to the caller.
        On Error Resume Next

        If My.Computer.FileSystem.FileExists(Filename) = True Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' 秀丸メールのバージョン取得
    ''' </summary>
    ''' <returns>バージョン</returns>
    Public Function VersionInt() As Integer

        Dim strPath As String = ""
        Dim strArrVer() As String = Nothing

        ' If ExecFilename is empty, the path ends in a backslash, and FileExists is false for such
        ' a path, so the result is 0.
        strPath = AppPath() & "\" & ExecFilename
        If CheckFile(strPath) = False Then
            Return 0
        End If

        ' The comma-separated FileVersion parts are trimmed and joined with no separator, then
        ' converted implicitly to Integer; for example, "4, 0, 5, 6" becomes "4056" and then 4056.
        strArrVer = Split(FileVersionInfo.GetVersionInfo(strPath).FileVersion, ",")

        Dim lngLoop As Integer = 0
        For lngLoop = 0 To strArrVer.Length - 1
            strArrVer(lngLoop) = Trim(strArrVer(lngLoop))
        Next

        VersionInt = Join(strArrVer, "")

        ' Zero and negative results are both reported as 0.
        If VersionInt > 0 Then
            Return VersionInt
        End If

        Return 0

    End Function

    ''' <summary>
    ''' 秀丸メールの起動パスを取得する
    ''' </summary>
    Public Function AppPath() As String

        Dim strBuf As String = ""

        AppPath = ""

        ' Read through pclsREG, which closes the key again (see RegistryHelper.SetValue). The ""
        ' default covers a missing value or key, so both cases return "".
        pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
        pclsREG.SubKey = REGKEY_TURUKAME_CONF
        pclsREG.GetValue("TuruKameDir", "", strBuf)
        AppPath = strBuf
        If AppPath = "" Then

            Return ""

        Else

            ' A trailing backslash is removed so that callers can append "\name" without doubling
            ' it; for example, "C:\X\" becomes "C:\X".
            If "\" = Right(AppPath, 1) Then
                AppPath = Mid(AppPath, 1, Len(AppPath) - 1)
            End If

            Return AppPath

        End If

    End Function

    ''' <summary>
    ''' アドレス帳選択が可能である状態かＷｉｎｄｏｗｓに問い合わせる
    ''' </summary>
    Public Function GetAddbookHandle() As Integer

        ' Resume Next keeps a failing window call from aborting the scan.
        On Error Resume Next

        Dim CWND As Integer = 0
        Dim LWND As Integer = 0
        Dim strText As String = ""
        Dim strTitle As String = ""

        ' デスクトップウィンドウを取得する
        CWND = GetDesktopWindow()
        ' 一番上の子ウィンドウを取得する
        LWND = GetWindow(CWND, GW_CHILD)
        ' Walks the top-level windows in z-order, starting from the desktop's first child and
        ' following GW_HWNDNEXT until GetWindow returns 0.
        Do Until LWND = 0

            ' ウィンドウのテキストを取得する
            strText = Space$(256)
            ' The buffer is 256 spaces and at most 255 characters are read, so any unused tail
            ' stays padded; the prefix test below is unaffected by that padding.
            GetWindowText(LWND, strText, 255)

            ' Windows whose text contains "待ち" are skipped, using a case-insensitive text compare.
            ' The rest must have text that starts with "アドレス帳" to be checked further.
            If InStr(1, strText, "待ち", CompareMethod.Text) = 0 Then

                If "アドレス帳" = Left(strText, Len("アドレス帳")) Then

                    ' 子ウィンドウの子ウィンドウの親ウィンドウを取得する
                    strTitle = GetWindowTitle(GetWindow(LWND, GW_OWNER))

                    If "リマインダの設定" = strTitle Then
                        Return LWND
                    End If

                    If "リマインダの作成" = strTitle Then
                        Return LWND
                    End If

                    If "リマインダの詳細" = strTitle Then
                        Return LWND
                    End If

                    If "本文の編集" = Mid(strTitle, 1, 5) Then
                        Return LWND
                    End If

                End If

            End If

            ' 次のウィンドウを取得する
            LWND = GetWindow(LWND, GW_HWNDNEXT)
        Loop

        Return 0

    End Function

    ' エラーダイアログ処理用
    Private mbolDMDFlg As Boolean = False

    ''' <summary>
    ''' コマンドラインエラー
    ''' </summary>
    Public Function CheckCMDErrorDlg(DlgHandle As IntPtr, Param As Integer) As Boolean

        ' Runs as the EnumChildWindows callback, where True continues the enumeration and False
        ' stops it. A child whose text contains the command-line error phrase sets the flag and
        ' ends the enumeration; an untitled child is passed over.
        Dim strWTitle As String = GetWindowTitle(DlgHandle.ToInt32())

        If strWTitle = "" Then
            Return True
        End If

        If InStr(1, strWTitle, "コマンドラインの処理が実行できません", CompareMethod.Text) Then
            mbolDMDFlg = True
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' 秀丸メールが立ち上がっていれば、エラーダイアログを閉じる
    ''' </summary>
    Public Function CheckErrorDlg() As Integer

        Dim lngHTAddr As Integer = 0
        Dim lngDMDaddr As Integer = 0

        ' Each pass closes the send/receive error dialog and any "#32770" dialog with the mail
        ' title, then repeats once per second. The function returns 1 as soon as a command-line
        ' error dialog is closed, and 0 once neither dialog is found.
        Do

            ' 送受信エラーダイアログのチェック
            lngHTAddr = FindWindowEx(0, 0, "#32770", "送受信エラーの記録")

            ' ダイアログを閉じる
            If lngHTAddr <> 0 Then
                ' The dialog is brought to the front and pending messages are pumped before
                ' WM_CLOSE is sent.
                SetForegroundWindow(lngHTAddr)
                Windows.Forms.Application.DoEvents()
                SendMessage(lngHTAddr, WM_CLOSE, 0, 0)

            End If

            ' 秀丸メールのエラーダイアログのチェック
            lngDMDaddr = FindWindowEx(0, 0, "#32770", "秀丸メール")

            ' ダイアログを閉じる
            If lngDMDaddr <> 0 Then

                ' This is cleared here, so only the enumeration just below can set it.
                mbolDMDFlg = False

                ' アドレス帳呼び出し時のエラーダイアログ判定
                EnumChildWindows(lngDMDaddr, AddressOf CheckCMDErrorDlg, 0)

                If mbolDMDFlg = True Then

                    ' OKボタン押して、リターンする
                    SetForegroundWindow(lngDMDaddr)
                    Windows.Forms.Application.DoEvents()
                    SendMessage(lngDMDaddr, WM_CLOSE, 0, 0)

                    Return 1

                End If

                ' A mail-titled dialog without the command-line phrase is closed too, but the loop
                ' keeps going until no dialogs remain.
                SetForegroundWindow(lngDMDaddr)
                Windows.Forms.Application.DoEvents()
                SendMessage(lngDMDaddr, WM_CLOSE, 0, 0)

            End If

            ' ウィンドウがなければ、抜ける
            If lngHTAddr = 0 And lngDMDaddr = 0 Then
                Exit Do
            End If

            Windows.Forms.Application.DoEvents()

            ' Waits one second before searching again.
            Sleep(1000)

        Loop

        Return 0

    End Function

    '/**
    ' * @brief   最後のエラー情報
    ' * @date    2014/03/07
    ' * @version 4.0.4.01
    ' */
    Public Property LastError As String
        Set(ByVal Value As String)
            ' The value is stored under the configuration key in HKEY_CURRENT_USER; the Get
            ' returns "" whenever GetValue reports failure.
            pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            pclsREG.SetValue("LastError", Value)
        End Set
        Get
            Dim strBuf As String = ""

            pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            If pclsREG.GetValue("LastError", "", strBuf) = False Then
                Return ""
            Else
                Return strBuf
            End If
        End Get
    End Property

    ''' <summary>
    ''' Stored as the integer 1 or 0. On read, only 1 gives True; a missing value or any other
    ''' number gives False.
    ''' </summary>
    Public Property TransErrClose As Boolean
        Set(ByVal Value As Boolean)
            Dim lngBuf As Integer = 0

            pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            If Value = True Then
                lngBuf = 1
            Else
                lngBuf = 0
            End If
            pclsREG.SetValue("TransErrClose", lngBuf)
        End Set
        Get
            Dim lngBuf As Integer = 0

            pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            If pclsREG.GetValue("TransErrClose", "", lngBuf) = False Then
                Return False
            End If

            If lngBuf = 1 Then
                Return True
            End If

            Return False

        End Get
    End Property

    ''' <summary>
    ''' 秀丸メールのホームディレクトリを返す
    ''' </summary>
    Public ReadOnly Property HomeDir As String
        Get
            ' Returns "" when the value cannot be read.
            Dim strBuf As String = ""

            pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            If pclsREG.GetValue("HomeDir", "", strBuf) = False Then
                Return ""
            Else
                Return strBuf
            End If
        End Get
    End Property

    ''' <summary>
    ''' アカウント一覧を取得する
    ''' </summary>
    ''' <returns>'アカウント一覧</returns>
    Public Function GetAccountList(ByRef ArrAccountList() As String) As Integer

        ' ArrAccountList is caller-allocated; it is cleared up to its first Nothing entry and then
        ' refilled. The local lists hold indexes 0 to 1000.
        Dim lngLoop As Integer = 0
        Dim lngBPoint As Integer = 0
        Dim intListC As Integer = 0
        Dim strFileList(1000) As String
        Dim strHomeDir As String = ""
        Dim strAccList(1000) As String

        For lngLoop = 0 To ArrAccountList.Length - 1

            If ArrAccountList(lngLoop) Is Nothing Then
                Exit For
            End If

            ArrAccountList(lngLoop) = Nothing

        Next

        strHomeDir = HomeDir
        If strHomeDir = "" Then
            Return 0
        End If

        ' ホームディレクトリにアクセスできるか確認する
        If pclsFS.CheckFolder(strHomeDir) = False Then
            Return 0
        End If

        '' ホームディレクト下のサブフォルダ一覧をを取得する
        intListC = 0
        ' Collects only the top-level subfolders of the home directory, in the order
        ' GetDirectories returns them.
        For Each tmpFilename As String In My.Computer.FileSystem.GetDirectories(strHomeDir, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*")
            strFileList(intListC) = tmpFilename
            intListC = intListC + 1
        Next

        If intListC = 0 Then
            Return 0
        End If

        ' "LOOPEND" marks the end of the collected names for the scan below, which runs no further
        ' than index 999.
        strFileList(intListC) = "LOOPEND"

        ' account.binファイルのチェック
        lngLoop = 0
        lngBPoint = 0
        intListC = 0
        For intListC = 0 To 999

            If strFileList(intListC) = "LOOPEND" Then
                Exit For
            End If

            If pclsFS.CheckFile(strFileList(intListC) & "\account.bin") = True AndAlso _
               pclsFS.CheckFolder(strFileList(intListC) & "\受信") = True Then

                lngBPoint = InStrRev(Replace(strFileList(intListC), "/", "\"), "\")
                If lngBPoint <> 0 Then

                    strAccList(lngLoop) = Mid(strFileList(intListC), lngBPoint + 1)
                    lngLoop = lngLoop + 1

                End If

            End If

        Next

        ' If no folder qualified, 0 is returned.
        If strAccList(0) = "" Then
            Return 0
        End If

        Dim strList As String = ""
        Dim lngAC As Integer = 0
        Dim lngLoop2 As Integer = 0
        Dim strArrList() As String

        ' Webアドレスが登録されているアカウントか調査する
        strList = pclsFS.TextFileReadAll((pclsTK.HomeDir & "\subdir.bin"), clsFileSystem.FILEENCODETYPE.SHIFTJIS)
        If strList <> "" Then

            strArrList = Split(strList, vbCrLf)

            For intListC = 0 To strArrList.Length - 2
                For lngAC = 0 To strAccList.Length - 1

                    If strArrList(intListC) = strAccList(lngAC) Then

                        ArrAccountList(lngLoop2) = strAccList(lngAC)
                        lngLoop2 = lngLoop2 + 1

                        strAccList(lngAC) = ""
                        Exit For

                    End If

                Next
                lngAC = 0
            Next

        End If

        'Webアドレス登録・account.binのないものを追加
        For intListC = 0 To strAccList.Length - 1

            If strAccList(intListC) Is Nothing Then
                Exit For
            End If

            If strAccList(intListC) <> "" Then

                ArrAccountList(lngLoop2) = strAccList(intListC)
                lngLoop2 = lngLoop2 + 1

            End If

        Next

        ' Returns the index of the last filled entry, which is the count minus one; for example,
        ' three accounts give 2, and a single account gives 0, the same value as the early exits.
        Return lngLoop2 - 1

    End Function

    '/**
    ' * @brief   メール起動時のデフォルトアカウント取得
    ' * @date    2014/06/25
    ' * @version 4.0.5.06
    ' */
    Public ReadOnly Property DefaultUser As String

        Get
            ' Whether GetValue succeeded is not checked here, so a missing value comes back as "".
            Dim strBuf As String = ""

            DefaultUser = ""

            pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_CURRENT_USER
            pclsREG.SubKey = REGKEY_TURUKAME_CONF
            pclsREG.GetValue("DefaultUser", "", strBuf)

            DefaultUser = strBuf

            Return DefaultUser
        End Get
    End Property

End Class
