' Runs an installer and an uninstaller chosen by command-line switches. MainWin_Load picks the
' mode and either lays out the install or uninstall panel, or runs a headless task such as COM
' assembly registration and then ends. An install shows CopyWin, then writes registry values,
' shortcuts and the Uninstall entry, recording each step through InfoLog as a comma-separated line
' in a per-install log. EndSetup(2) and OkKey2_Click read that log from its end to undo the steps
' in reverse order. State is shared through p-prefixed fields, which Load must fill before either
' button handler runs.
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.Runtime.InteropServices

Partial Public Class MainWin

    ''' <summary>
    ''' When the form closes, setup_s.exe and torteza.exe are removed from the system folder unless
    ''' some uninstall entry still refers to them.
    ''' </summary>
    Private Sub MainWin_FormClosed(
      ByVal sender As System.Object,
      ByVal e As System.Windows.Forms.FormClosedEventArgs) _
      Handles MyBase.FormClosed

        Dim intI As Integer = 0
        Dim strSubkeys() As String = New String() {}
        Dim strUninstallString As String = ""
        Dim bolFoundFlg As Boolean = False

        ' Only a copy that exists in the system folder is considered. The name is matched as a
        ' substring anywhere in an UninstallString, so an entry that points to setup_s.exe in any
        ' folder keeps the system-folder copy. For example, "C:\App\setup_s.exe /u "C:\App\x.log""
        ' lowercased contains "\setup_s.exe" and stops the scan.
        If pclsFiles.CheckFile(pstrSystemFolder & "\setup_s.exe") Then
            pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
            pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
            ' GetSubkeys fills strSubkeys with the child names of the Uninstall key. Its return
            ' value lands in intI but is overwritten at once when intI becomes the loop index.
            intI = pclsREG.GetSubkeys(strSubkeys)
            ' When the Uninstall key lists no children, the file is left in place. Deletion needs
            ' a completed scan in which no entry matched.
            If strSubkeys.Length <> 0 Then
                For intI = 0 To strSubkeys.Length - 1
                    ' SubKey is pointed at each child in turn, so pclsREG ends on the last entry
                    ' read. Every later use of pclsREG sets HKEY and SubKey again before reading.
                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strSubkeys(intI)
                    pclsREG.GetValue(REGKEY_UNINSTALLSTRING, "", strUninstallString)
                    ' LCase is applied only to the stored value, because the search text is
                    ' already lower case.
                    If InStr(1, LCase(strUninstallString), "\setup_s.exe") <> 0 Then
                        bolFoundFlg = True
                        Exit For
                    End If
                Next
                ' Reached only after a full pass, because the first match leaves the loop with the
                ' flag set.
                If Not bolFoundFlg Then
                    pclsFiles.DeleteFile(pstrSystemFolder & "\setup_s.exe", FileSystemHelper.FILEDELETEMODE.NoMessage)
                End If
            End If
        End If

        ' Reset so the torteza.exe check is not decided by a match left over from the setup_s.exe
        ' scan.
        bolFoundFlg = False
        ' For torteza.exe, the full system-folder path must appear in the UninstallString,
        ' compared ignoring case.
        If pclsFiles.CheckFile(pstrSystemFolder & "\torteza.exe") Then
            pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
            pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
            ' The subkeys are enumerated again rather than reused, so this check sees the registry
            ' as it is now, even if the first block deleted nothing.
            intI = pclsREG.GetSubkeys(strSubkeys)
            If strSubkeys.Length <> 0 Then
                For intI = 0 To strSubkeys.Length - 1
                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strSubkeys(intI)
                    pclsREG.GetValue(REGKEY_UNINSTALLSTRING, "", strUninstallString)
                    ' Example: with pstrSystemFolder "C:\Windows\system32", an entry containing
                    ' "C:\WINDOWS\System32\torteza.exe /x" matches once both sides are lowercased.
                    ' An entry that points to a torteza.exe in another folder does not match.
                    If InStr(1, LCase(strUninstallString), LCase(pstrSystemFolder & "\torteza.exe")) <> 0 Then
                        bolFoundFlg = True
                        Exit For
                    End If
                Next
                If Not bolFoundFlg Then
                    pclsFiles.DeleteFile(pstrSystemFolder & "\torteza.exe", FileSystemHelper.FILEDELETEMODE.NoMessage)
                End If
            End If
        End If
    End Sub

    '*******************************************************************************
    '* [機能]  フォームのLoadイベント
    '*
    '* [返値]  
    '*
    '*******************************************************************************
    Private Sub MainWin_Load(
      ByVal sender As System.Object,
      ByVal e As System.EventArgs) _
      Handles MyBase.Load
        ' Any runtime error in layout, argument parsing or mode handling jumps to ErrorHandle,
        ' which shows one generic message and ends the process. The /asmreg and /unasmreg branches
        ' switch to Resume Next part way through, so from then on their errors no longer arrive
        ' there.
        On Error GoTo ErrorHandle

        Dim strMsg As String = ""
        Dim strCmdArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        ' Holds up to 11 arguments. Slots never assigned stay Nothing, which VB string comparison
        ' treats as equal to "", so tests such as strArgv(1) = "" also catch an argument that was
        ' not given.
        Dim strArgv(10) As String
        Dim intArgc As Integer
        Dim intPos As Integer
        Dim strLine As String
        ' The scale ratio stays 1 unless ScaleLabel was laid out at a width other than 71.
        Dim dblScaleW As Double = 1

        '***** サイズの変更のため比例率を求める *****
        If ScaleLabel.Width <> 71 Then dblScaleW = ScaleLabel.Width / 71
        ' Example: a ScaleLabel width of 89 gives 89 / 71 ≈ 1.25, so the 450 × 400 form below
        ' becomes about 563 × 501. pclsCONTROL receives the same ratio through SIZEPARAM, so its
        ' margins and button sizes scale with the form.
        pdblScaleW = dblScaleW
        pclsCONTROL.SIZEPARAM = dblScaleW


        '***** 変数の初期化 *****
        pstrMyFilename = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileName)
        ' Slashes are turned into backslashes before the last one is found, so
        ' "dir/sub/setup_s.exe" and "dir\sub\setup_s.exe" both leave "setup_s.exe". A bare name
        ' has no backslash and is kept whole.
        intPos = InStrRev(Replace(pstrMyFilename, "/", "\"), "\")
        If intPos <> 0 Then pstrMyFilename = Mid$(pstrMyFilename, intPos + 1)

        pstrLogHead = pstrMyFilename
        intPos = InStrRev(pstrLogHead, ".")
        ' pstrLogHead is the file name without its last extension, e.g. "setup_s.exe" → "setup_s".
        ' A name with no dot gives Mid$ a length of -1, which raises and ends in ErrorHandle.
        pstrLogHead = Mid$(pstrLogHead, 1, intPos - 1)
        ' The same head names the error file beside the program and, in OkKey_Click, the install
        ' log in the install folder (setup_s.log, setup_s1.log and so on).
        pobjMF.ErrorFileName = My.Application.Info.DirectoryPath & "\" & pstrLogHead & ".err"

        ' These paths are read only here and shared with FormClosed, the /u relaunch and the
        ' asmreg.log polling during uninstall. All of these rely on Load having run first.
        pstrSystemFolder = pclsFiles.GetSystemFolder()
        pstrTempFolder = pobjMF.GetTempPath(True)

        ' pbolX64Flg later decides whether assembly unregistration is repeated with the _x86 copy
        ' of this program.
        pbolX64Flg = pobjMF.IsX64()

        '***** フォームのサイズ、位置の設定 *****
        Me.Width = 450 * pdblScaleW
        Me.Height = 400 * pdblScaleW

        pobjMF.MoveDesktopCenter(Me)

        ' All three panels start hidden and stretched over the client area. Each mode below turns
        ' on only the panel it uses; /unstartup turns on none.
        InstallPanel.Visible = False
        UnInstallPanel.Visible = False
        InfoPanel.Visible = False
        pclsCONTROL.Move(InstallPanel, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        pclsCONTROL.Move(UnInstallPanel, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        pclsCONTROL.Move(InfoPanel, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

        '***** コマンドライン情報を用意する *****
        strCmdArgs = My.Application.CommandLineArgs

        ' With no arguments the program behaves as "/install setup.ini", so starting it directly
        ' installs from the INI beside it.
        If strCmdArgs.Count = 0 Then
            strArgv(0) = "/install"
            strArgv(1) = "setup.ini"
        Else
            For intArgc = 0 To strCmdArgs.Count - 1
                ' Copying stops once intArgc reaches UBound - 1 = 9, so at most nine arguments
                ' (indices 0–8) are kept and slots 9 and 10 always stay empty. The /u relaunch
                ' loop relies on that empty slot to stop.
                If UBound(strArgv) - 1 <= intArgc Then Exit For
                strArgv(intArgc) = strCmdArgs(intArgc)
            Next
        End If

        ' Cleared for every mode. Only the uninstall mode fills it from the command line, and
        ' OkKey2_Click deletes that path after a completed uninstall.
        pstrORGSetupFilePath = ""
        ' The first argument selects the mode. Matching is case-sensitive, so "/Install" falls to
        ' Case Else.
        Select Case strArgv(0)
            '***** インストール処理 *****
            Case "/install"
                ''***** インストール情報ファイルからインストール用の情報を取得する *****
                ReDim psttSetup.Files(MAXSETUPFILES)
                ReDim psttSetup.Regs(MAXSETUPFILES)
                ReDim psttSetup.RemoveRegs(MAXSETUPFILES)
                ReDim psttSetup.MenuItem(MAXSETUPFILES)
                ' The INI name is taken relative to the program folder. Whatever the argument
                ' holds is appended after that folder and a backslash.
                pstrSetupIniFilename = strArgv(1)

                strLine = My.Application.Info.DirectoryPath & "\" & pstrSetupIniFilename
                If pclsFiles.CheckFile(strLine) = False Then
                    strMsg = ""
                    strMsg = strMsg & "　指定のインストール情報ファイルが見つかりませんでした。"
                    MsgBox(strMsg, vbCritical, "インストールプログラム")
                    End
                End If

                pstrRunPath = My.Application.Info.DirectoryPath

                ' A trailing backslash is removed so that later joins such as pstrRunPath & "\" &
                ' name produce exactly one separator. For example, a program at the drive root
                ' "D:\" gives "D:".
                If "\" = Microsoft.VisualBasic.Right(pstrRunPath, 1) Then
                    pstrRunPath = Microsoft.VisualBasic.Left(pstrRunPath, Len(pstrRunPath) - 1)
                End If

                ' LoadSetupIni fills psttSetup from the INI. A False result ends the process
                ' before any control is shown.
                If LoadSetupIni() = False Then
                    strMsg = ""
                    strMsg = strMsg & "　指定のインストール情報ファイルの内容に誤りがあります。"
                    MsgBox(strMsg, vbCritical, "インストールプログラム")
                    End
                End If

                If psttSetup.Msg <> "" Then
                    ' The optional confirmation text from the INI is shown system-modal and
                    ' brought to the foreground. Answering No ends the program before any layout
                    ' work.
                    If vbNo = MsgBox(psttSetup.Msg, vbYesNo Or vbSystemModal Or vbQuestion Or vbMsgBoxSetForeground, "インストールの確認") Then
                        Me.Close()
                        End
                    End If
                End If

                ' MainPanel gets a fixed height of 120 and the full width minus the margins. Every
                ' control below is stacked under it, each half a margin below the one above.
                pclsCONTROL.Move(MainPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, InstallPanel.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, 120)
                MessageLabel.BorderStyle = BorderStyle.None
                pclsCONTROL.Move(MessageLabel, pclsCONTROL.FORMMARGIN / 2, pclsCONTROL.FORMMARGIN / 2, MainPanel.ClientRectangle.Width - pclsCONTROL.FORMMARGIN, MainPanel.ClientRectangle.Height - pclsCONTROL.FORMMARGIN)

                FolderGB.Text = "インストール先フォルダ(&A):"
                pclsCONTROL.Move(FolderGB, Me.MainPanel.Left, Me.MainPanel.Top + Me.MainPanel.Height + pclsCONTROL.FORMMARGIN / 2, Me.MainPanel.Width, -1)
                FolderKey.Text = "フォルダの変更(&C)"
                ' DummyLabel serves as a measuring tool: after it takes the caption, its width
                ' plus margins becomes the button width, so each button fits its caption at any
                ' scale.
                DummyLabel.Text = FolderKey.Text
                FolderKey.Width = DummyLabel.Width + pclsCONTROL.FORMMARGIN * 2
                pclsCONTROL.Move(FolderKey, FolderGB.ClientRectangle.Width - (FolderKey.Width + pclsCONTROL.FORMMARGIN / 2), pclsCONTROL.FORMMARGIN, -1, pclsCONTROL.BUTTONHEIGHT)

                ' The group box height follows the button it contains. The text box is centred
                ' vertically on that button and reaches up to just left of it.
                FolderGB.Height = FolderKey.Top + FolderKey.Height + pclsCONTROL.FORMMARGIN / 2
                pclsCONTROL.Move(InstallFolder, pclsCONTROL.FORMMARGIN / 2, (FolderKey.Height - InstallFolder.Height) / 2 + FolderKey.Top, FolderKey.Left - pclsCONTROL.FORMMARGIN, -1)

                HMPVOptPanel.Visible = False
                MenuOpt.Text = "スタートメニューに登録する(&M)"
                pclsCONTROL.Move(MenuOpt, FolderGB.Left, FolderGB.Top + FolderGB.Height + pclsCONTROL.FORMMARGIN / 2, -1, -1)

                StartupOpt.Text = "スタートアップに登録する(&P)"
                pclsCONTROL.Move(StartupOpt, MenuOpt.Left, MenuOpt.Top + MenuOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, -1)

                ShortcutOpt.Text = "デスクトップにショートカットアイコンを作成する(&I)"
                pclsCONTROL.Move(ShortcutOpt, StartupOpt.Left, StartupOpt.Top + StartupOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, -1)

                CancelKey.Text = "終了"
                ' Both buttons stay disabled until the end of Load. A click therefore cannot start
                ' an install while layout or the checks below are still running, or after Load
                ' ended early.
                CancelKey.Enabled = False

                DummyLabel.Text = CancelKey.Text
                CancelKey.Width = DummyLabel.Width + pclsCONTROL.FORMMARGIN
                ' BUTTONWIDTH is a minimum; a longer caption widens the button instead.
                If CancelKey.Width < pclsCONTROL.BUTTONWIDTH Then CancelKey.Width = pclsCONTROL.BUTTONWIDTH
                pclsCONTROL.Move(CancelKey, InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCONTROL.FORMMARGIN), ShortcutOpt.Top + ShortcutOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)

                OkKey.Text = "インストール開始(&S)"
                OkKey.Enabled = False

                DummyLabel.Text = OkKey.Text
                OkKey.Width = DummyLabel.Width + pclsCONTROL.FORMMARGIN
                If OkKey.Width < pclsCONTROL.BUTTONWIDTH Then OkKey.Width = pclsCONTROL.BUTTONWIDTH
                pclsCONTROL.Move(OkKey, CancelKey.Left - (OkKey.Width + pclsCONTROL.FORMMARGIN / 2), CancelKey.Top, -1, pclsCONTROL.BUTTONHEIGHT)

                ' The form height is the bottom of the button row plus one and a half margins and
                ' the title bar height, so the form ends just below the buttons. It is recomputed
                ' once the visible options are known.
                Me.Height = OkKey.Top + OkKey.Height + pclsCONTROL.FORMMARGIN + pclsCONTROL.FORMMARGIN / 2 + pclsCONTROL.GetFormTitleHeight()
                Me.AcceptButton = OkKey
                Me.CancelButton = CancelKey
                InstallPanel.Visible = True
                pclsCONTROL.Move(InfoPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, Me.ClientRectangle.Height - pclsCONTROL.FORMMARGIN * 2)
                pclsCONTROL.Move(InfoLabel, pclsCONTROL.FORMMARGIN / 2, (InfoPanel.ClientRectangle.Height - InfoLabel.Height) / 2, InfoPanel.ClientRectangle.Width - pclsCONTROL.FORMMARGIN, -1)
                InfoLabel.Text = "ファイルのコピー中..."

                ' Item 1 is the first menu entry. When none is defined, the start-menu option is
                ' hidden and OkKey_Click makes no menu shortcuts.
                If psttSetup.MenuItem(1).Title = "" Then
                    MenuOpt.Visible = False
                Else
                    ' A MenuOpt of 1 in the INI forces the option on and locks it. Otherwise the
                    ' choice that a previous install saved as MenuOpt under this app's Uninstall
                    ' key is reused, with 1 as the default when none is stored.
                    If psttSetup.MenuOpt = 1 Then
                        MenuOpt.CheckState = CheckState.Checked
                        MenuOpt.Enabled = False
                    Else
                        pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
                        pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & psttSetup.AppKey
                        pclsREG.GetValue("MenuOpt", 1, psttSetup.MenuOpt)
                        ' Stored values other than 0 and 1 leave the check box in its designer
                        ' state.
                        Select Case psttSetup.MenuOpt
                            Case 0
                                MenuOpt.CheckState = CheckState.Unchecked
                            Case 1
                                MenuOpt.CheckState = CheckState.Checked
                        End Select
                    End If
                End If

                If psttSetup.StartupInfo = "" Then
                    StartupOpt.Visible = False
                Else
                    pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & psttSetup.AppKey
                    ' Reuses the previous choice in the same way as the menu option; OkKey_Click
                    ' writes StartupOpt back after a successful install.
                    pclsREG.GetValue("StartupOpt", 1, psttSetup.StartupOpt)
                    Select Case psttSetup.StartupOpt
                        Case 0
                            StartupOpt.CheckState = CheckState.Unchecked
                        Case 1
                            StartupOpt.CheckState = CheckState.Checked
                    End Select
                End If

                If psttSetup.ShortcutInfo = "" Then
                    ShortcutOpt.Visible = False
                Else
                    pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_LOCAL_MACHINE
                    pclsREG.SubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & psttSetup.AppKey
                    ' When no earlier choice is stored, the default is 1 for one specific title
                    ' and 0 for every other title. The desktop icon is therefore off unless the
                    ' user chose it before.
                    Select Case psttSetup.AppTitle
                        Case "秀丸アマゾンサーチ"
                            pclsREG.GetValue("ShortcutIconOpt", 1, psttSetup.ShortcutIconOpt)
                        Case Else
                            pclsREG.GetValue("ShortcutIconOpt", 0, psttSetup.ShortcutIconOpt)
                    End Select

                    Select Case psttSetup.ShortcutIconOpt
                        Case 0
                            ShortcutOpt.CheckState = CheckState.Unchecked
                        Case 1
                            ShortcutOpt.CheckState = CheckState.Checked
                    End Select
                End If

                ' Re-stacks the option boxes so hidden ones leave no gap: each visible box sits
                ' half a margin below the previous visible control, and CancelKey goes under the
                ' last one. Example: menu hidden, startup and shortcut shown → startup moves just
                ' below FolderGB and shortcut below it. With all three shown, the earlier
                ' positions already fit.
                If MenuOpt.Visible = True Then
                    If StartupOpt.Visible = True Then
                        If ShortcutOpt.Visible = False Then
                            pclsCONTROL.Move(CancelKey, InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCONTROL.FORMMARGIN), StartupOpt.Top + StartupOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)
                        End If
                    Else
                        If ShortcutOpt.Visible = True Then
                            pclsCONTROL.Move(ShortcutOpt, MenuOpt.Left, MenuOpt.Top + MenuOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, -1)
                            pclsCONTROL.Move(CancelKey, InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCONTROL.FORMMARGIN), ShortcutOpt.Top + ShortcutOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)
                        Else
                            pclsCONTROL.Move(CancelKey, InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCONTROL.FORMMARGIN), MenuOpt.Top + MenuOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)
                        End If
                    End If
                Else
                    If StartupOpt.Visible = True Then
                        If ShortcutOpt.Visible = True Then
                            pclsCONTROL.Move(StartupOpt, FolderGB.Left, FolderGB.Top + FolderGB.Height + pclsCONTROL.FORMMARGIN / 2, -1, -1)
                            pclsCONTROL.Move(ShortcutOpt, StartupOpt.Left, StartupOpt.Top + StartupOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, -1)
                            pclsCONTROL.Move(CancelKey, InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCONTROL.FORMMARGIN), ShortcutOpt.Top + ShortcutOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)
                        Else
                            pclsCONTROL.Move(StartupOpt, FolderGB.Left, FolderGB.Top + FolderGB.Height + pclsCONTROL.FORMMARGIN / 2, -1, -1)
                            pclsCONTROL.Move(CancelKey, InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCONTROL.FORMMARGIN), StartupOpt.Top + StartupOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)
                        End If
                    Else
                        If ShortcutOpt.Visible = True Then
                            pclsCONTROL.Move(ShortcutOpt, FolderGB.Left, FolderGB.Top + FolderGB.Height + pclsCONTROL.FORMMARGIN / 2, -1, -1)
                            pclsCONTROL.Move(CancelKey, InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCONTROL.FORMMARGIN), ShortcutOpt.Top + ShortcutOpt.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)
                        Else
                            pclsCONTROL.Move(CancelKey, InstallPanel.ClientRectangle.Width - (CancelKey.Width + pclsCONTROL.FORMMARGIN), FolderGB.Top + FolderGB.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)
                        End If
                    End If
                End If

                ' OkKey and the form height follow CancelKey's new row. InfoPanel and InfoLabel
                ' are fitted again because the client area changed.
                pclsCONTROL.Move(OkKey, CancelKey.Left - (OkKey.Width + pclsCONTROL.FORMMARGIN / 2), CancelKey.Top, -1, pclsCONTROL.BUTTONHEIGHT)
                Me.Height = OkKey.Top + OkKey.Height + pclsCONTROL.FORMMARGIN + pclsCONTROL.FORMMARGIN / 2 + pclsCONTROL.GetFormTitleHeight()
                pclsCONTROL.Move(InfoPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, Me.ClientRectangle.Height - pclsCONTROL.FORMMARGIN * 2)
                pclsCONTROL.Move(InfoLabel, pclsCONTROL.FORMMARGIN / 2, (InfoPanel.ClientRectangle.Height - InfoLabel.Height) / 2, InfoPanel.ClientRectangle.Width - pclsCONTROL.FORMMARGIN, -1)

                ' The install path from the INI goes through ConvMacro before it is shown as the
                ' default install folder.
                InstallFolder.Text = ConvMacro(psttSetup.InstallPath)

                Me.Text = psttSetup.AppTitle & " インストール"

                strMsg = "　" & psttSetup.AppTitle & " のインストールを開始します。" & vbCrLf
                strMsg = strMsg & "　インストール先のフォルダを変更する場合は、"
                strMsg = strMsg & "「フォルダの変更」ボタンを押して、インストール先フォルダ"
                strMsg = strMsg & "を変更してください。" & vbCrLf & vbCrLf
                strMsg = strMsg & "　「インストール開始」ボタンを押すとインストールを開始します。" & vbCrLf
                strMsg = strMsg & "　「終了」ボタンを押すとインストールを中断します。" & vbCrLf

                MessageLabel.Text = strMsg


                ' Add-in packages first need the programs handled by CheckHidemaru to be closed.
                ' If the user declines, every control is disabled, a closing message fills the
                ' form and the program ends. Non-add-in packages go only through CheckRunApp.
                If psttSetup.AddinFlg Then
                    If Not CheckHidemaru(0) Then
                        pclsCONTROL.Move(MainPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, Me.ClientRectangle.Height - pclsCONTROL.FORMMARGIN * 2)
                        MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                        MessageLabel.Text = "インストールの終了処理を行っています。"
                        InstallFolder.Enabled = False
                        FolderKey.Enabled = False
                        OkKey.Enabled = False
                        CancelKey.Enabled = False

                        Me.Close()
                        End
                    End If
                    ' One title also needs CheckRunApp after CheckHidemaru. APPTITLE_FOR_HMNETEX
                    ' and any other add-in title need no extra check.
                    Select Case psttSetup.AppTitle
                        Case APPTITLE_FOR_TKCSYNC
                            If Not CheckRunApp(0, psttSetup.AppTitle, psttSetup.SetupFilename) Then
                                pclsCONTROL.Move(MainPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, Me.ClientRectangle.Height - pclsCONTROL.FORMMARGIN * 2)
                                MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                                MessageLabel.Text = "インストールの終了処理を行っています。"
                                InstallFolder.Enabled = False
                                FolderKey.Enabled = False
                                OkKey.Enabled = False
                                CancelKey.Enabled = False

                                Me.Close()
                                End
                            End If
                        Case APPTITLE_FOR_HMNETEX
                    End Select
                Else
                    If Not CheckRunApp(0, psttSetup.AppTitle, psttSetup.SetupFilename) Then
                        pclsCONTROL.Move(MainPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, Me.ClientRectangle.Height - pclsCONTROL.FORMMARGIN * 2)
                        MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                        MessageLabel.Text = "インストールの終了処理を行っています。"
                        InstallFolder.Enabled = False
                        FolderKey.Enabled = False
                        OkKey.Enabled = False
                        CancelKey.Enabled = False

                        Me.Close()
                        End
                    End If
                End If

                '64bit版秀丸パブリッシャーと、VB版秀丸パブリッシャーの共存は出来ません。
                '64bit版をインストールした後に、誤ってVB版秀丸パブリッシャーを誤ってインストールすると
                '64bit版がエラーで起動できなくなります。
                '逆に64bit版秀丸パブリッシャーを、VB版秀丸パブリッシャーがインストールされているPCに
                'インストールすると、VB版秀丸パブリッシャーのアンインストールがエラーとなり、
                '正常にアンインストールを行うことが出来ないので、それについて警告を出します。
                Select Case psttSetup.AppTitle
                    Case APPTITLE_FOR_HMPV
                        ' VB6InstallFlg comes from LoadSetupIni. DefaultButton2 makes No the
                        ' default answer, and No ends the program after a notice.
                        If psttSetup.VB6InstallFlg Then
                            strMsg = "　VB版秀丸パブリッシャーがインストールされている可能性があります。" & vbCrLf
                            strMsg = strMsg & "　64bit版秀丸パブリッシャーをインストールすると、VB版秀丸パブリッシャーは動作しなくなります。" & vbCrLf
                            strMsg = strMsg & "　64bit版秀丸パブリッシャーのインストールを強行すると、VB版秀丸パブリッシャーの"
                            strMsg = strMsg & "アンインストールは正常に行えなくなります。" & vbCrLf & vbCrLf
                            strMsg = strMsg & "　64bit版秀丸パブリッシャーのインストールを行ってもよろしいですか？" & vbCrLf

                            If MsgBoxResult.No = (MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, My.Application.Info.Title)) Then
                                strMsg = "　64bit版秀丸パブリッシャーのインストール処理を中断します。"
                                MsgBox(strMsg, MsgBoxStyle.Information, My.Application.Info.Title)
                                Me.Close()
                                End
                            End If
                        End If

                    Case APPTITLE_FOR_HMNETEX
                        If psttSetup.VB6InstallFlg Then
                            strMsg = "　VB版Hidemarnet Explorerがインストールされている可能性があります。" & vbCrLf
                            strMsg = strMsg & "　Hidemarnet Explorer with FTPSをインストールすると、VB版Hidemarnet Explorerは動作しなくなります。" & vbCrLf
                            strMsg = strMsg & "　また、Hidemarnet Explorer with FTPSのインストールを行うと、VB版Hidemarnet Explorerの"
                            strMsg = strMsg & "アンインストールは正常に行えなくなります。" & vbCrLf & vbCrLf
                            strMsg = strMsg & "　Hidemarnet Explorer with FTPSのインストールを行ってもよろしいですか？" & vbCrLf

                            If MsgBoxResult.No = (MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, My.Application.Info.Title)) Then
                                strMsg = "　Hidemarnet Explorer with FTPSのインストール処理を中断します。"
                                MsgBox(strMsg, MsgBoxStyle.Information, My.Application.Info.Title)
                                Me.Close()
                                End
                            End If
                        End If
                End Select

            ' Uninstall mode. It is normally reached from the command line that the /u case
            ' builds: "/uninstall", an optional "/h", the quoted log path and the quoted path of
            ' the program that was first started.
            Case "/uninstall"
                ''***** インストール情報ファイルからインストール用の情報を取得する *****
                pclsCONTROL.Move(SubPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, 120)
                MessageLabel2.BorderStyle = BorderStyle.None
                pclsCONTROL.Move(MessageLabel2, pclsCONTROL.FORMMARGIN / 2, pclsCONTROL.FORMMARGIN / 2, SubPanel.ClientRectangle.Width - pclsCONTROL.FORMMARGIN, SubPanel.ClientRectangle.Height - pclsCONTROL.FORMMARGIN)
                CancelKey2.Text = "キャンセル"
                DummyLabel.Text = CancelKey2.Text
                CancelKey2.Width = DummyLabel.Width + pclsCONTROL.FORMMARGIN

                If CancelKey2.Width < pclsCONTROL.BUTTONWIDTH Then CancelKey2.Width = pclsCONTROL.BUTTONWIDTH
                pclsCONTROL.Move(CancelKey2, Me.ClientRectangle.Width - (CancelKey2.Width + pclsCONTROL.FORMMARGIN), SubPanel.Top + SubPanel.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)

                OkKey2.Text = "アンインストールの実行(&U)"
                DummyLabel.Text = OkKey2.Text
                OkKey2.Width = DummyLabel.Width + pclsCONTROL.FORMMARGIN

                If OkKey2.Width < pclsCONTROL.BUTTONWIDTH Then OkKey2.Width = pclsCONTROL.BUTTONWIDTH
                pclsCONTROL.Move(OkKey2, CancelKey2.Left - (OkKey2.Width + pclsCONTROL.FORMMARGIN / 2), CancelKey2.Top, -1, pclsCONTROL.BUTTONHEIGHT)
                Me.Height = OkKey2.Top + OkKey2.Height + pclsCONTROL.FORMMARGIN + pclsCONTROL.FORMMARGIN / 2 + pclsCONTROL.GetFormTitleHeight()
                Me.AcceptButton = OkKey2
                Me.CancelButton = CancelKey2

                ' Only UnInstallPanel is shown. Its own OK/Cancel pair is set as the form's Accept
                ' and Cancel buttons.
                UnInstallPanel.Visible = True
                InstallPanel.Visible = False
                InfoPanel.Visible = False
                pclsCONTROL.Move(InfoPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, Me.ClientRectangle.Height - pclsCONTROL.FORMMARGIN * 2)
                pclsCONTROL.Move(InfoLabel, pclsCONTROL.FORMMARGIN / 2, (InfoPanel.ClientRectangle.Height - InfoLabel.Height) / 2, InfoPanel.ClientRectangle.Width - pclsCONTROL.FORMMARGIN, -1)
                ' Only these three arrays are sized here; the uninstall reads its work from the
                ' log rather than from the INI menu entries.
                ReDim psttSetup.Files(MAXSETUPFILES)
                ReDim psttSetup.Regs(MAXSETUPFILES)
                ReDim psttSetup.RemoveRegs(MAXSETUPFILES)

                pstrRunPath = My.Application.Info.DirectoryPath

                If "\" = Microsoft.VisualBasic.Right(pstrRunPath, 1) Then
                    pstrRunPath = Microsoft.VisualBasic.Left(pstrRunPath, Len(pstrRunPath) - 1)
                End If

                ' "/h" marks an add-in install and moves the other arguments along by one. The log
                ' path is then argument 2 and the original program path argument 3, matching the
                ' two forms of UninstallString that OkKey_Click writes.
                If LCase(strArgv(1)) = "/h" Then
                    psttSetup.AddinFlg = True
                    ' An argument containing ":\" or starting with "/" is taken as an absolute
                    ' path. Anything else is joined to the program folder. For example, tool.log
                    ' becomes <program folder>\tool.log.
                    If InStr(1, strArgv(2), ":\") = 0 And Mid$(strArgv(2), 1, 1) <> "/" Then
                        pstrSetupLogFilename = pstrRunPath & "\" & strArgv(2)
                    Else
                        pstrSetupLogFilename = strArgv(2)
                    End If
                    ' The original program path is the last argument, which the /u relaunch
                    ' appended. It is deleted after a completed uninstall.
                    pstrORGSetupFilePath = strArgv(3)
                Else
                    psttSetup.AddinFlg = False
                    If InStr(1, strArgv(1), ":\") = 0 And Mid$(strArgv(1), 1, 1) <> "/" Then
                        pstrSetupLogFilename = pstrRunPath & "\" & strArgv(1)
                    Else
                        pstrSetupLogFilename = strArgv(1)
                    End If
                    pstrORGSetupFilePath = strArgv(2)
                End If

                ' Without the log nothing can be undone. The user may still remove the Uninstall
                ' registry entry so the program leaves the installed-programs list; the process
                ' ends either way.
                If pclsFiles.CheckFile(pstrSetupLogFilename) = False Then
                    strMsg = "　指定のアンインストール情報ファイルが見つかりませんでした。"
                    MsgBox(strMsg, vbCritical, "インストールプログラム")
                    strMsg = "　アンインストール情報を削除しますか？"
                    If MsgBoxResult.Yes = MsgBox(strMsg, vbQuestion Or vbYesNo, "インストールプログラム") Then
                        DeleteUninstallReg()
                        strMsg = "　アンインストール情報を削除しました。"
                        MsgBox(strMsg, vbInformation, "インストールプログラム")
                    End If
                    End
                End If

                intPos = 0

                intPos = InStrRev(pstrSetupLogFilename, "\")
                ' The install folder is taken to be the log's own folder, because OkKey_Click
                ' creates the log inside the install folder. For example,
                ' "C:\Apps\Tool\setup_s.log" gives "C:\Apps\Tool".
                psttSetup.InstallPath = Mid$(pstrSetupLogFilename, 1, intPos - 1)

                ' The log is read as Shift-JIS. An empty result is handled like a missing file.
                strLine = pclsFiles.TextFileReadAll(pstrSetupLogFilename, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                If Len(strLine) = 0 Then
                    strMsg = "　指定のアンインストール情報ファイルが読み込めませんでした。"
                    MsgBox(strMsg, vbCritical, "インストールプログラム")
                    strMsg = "　アンインストール情報を削除しますか？"
                    If MsgBoxResult.Yes = MsgBox(strMsg, vbQuestion Or vbYesNo, "インストールプログラム") Then
                        DeleteUninstallReg()
                        strMsg = "　アンインストール情報を削除しました。"
                        MsgBox(strMsg, vbInformation, "インストールプログラム")
                    End If

                    End
                End If

                ' strArgv is reused for the log's lines, so the command-line arguments are gone
                ' after this point. Each record must end with CRLF: the piece after the final CRLF
                ' is never read, and text with no CRLF at all (UBound 0) is rejected.
                strArgv = Split(strLine, vbCrLf)
                intArgc = UBound(strArgv)
                If intArgc = 0 Then
                    strMsg = "　指定のアンインストール情報ファイルが読み込めませんでした。"
                    MsgBox(strMsg, vbCritical, "インストールプログラム")
                    strMsg = "　アンインストール情報を削除しますか？"
                    If MsgBoxResult.Yes = MsgBox(strMsg, vbQuestion Or vbYesNo, "インストールプログラム") Then
                        DeleteUninstallReg()
                        strMsg = "　アンインストール情報を削除しました。"
                        MsgBox(strMsg, vbInformation, "インストールプログラム")
                    End If
                    End
                End If

                ' Scans from the end for the APPTITLE record, which OkKey_Click writes after all
                ' other records. Example: a log whose last line is "APPTITLE,Tool,tool.exe" + CRLF
                ' splits into n+1 pieces; the loop starts at piece n-1 and finds the record at
                ' once.
                For intArgc = intArgc - 1 To 0 Step -1
                    Dim strTmpArgv() As String = Nothing
                    strTmpArgv = Split(strArgv(intArgc), ",")
                    ' A line without a comma splits into one element and is skipped.
                    If UBound(strTmpArgv) <> 0 Then
                        If UCase(strTmpArgv(0)) = "APPTITLE" Then
                            psttSetup.AppTitle = strTmpArgv(1)
                            strLine = ""
                            strLine = strLine & psttSetup.AppTitle & " のアンインストール処理を行います。" & vbCrLf & vbCrLf
                            strLine = strLine & "　アンインストール後もインストール先フォルダにいくつかのファイルが残る場合があります。" & vbCrLf
                            strLine = strLine & "　残しておいても影響の無いものですが、気になるようでしたら手作業にて削除してください。" & vbCrLf
                            MessageLabel2.Text = strLine
                            ' Field 3 is the setup file name. AppKey is that name without its last
                            ' extension, e.g. "tool.exe" → "tool", which is the same key
                            ' OkKey_Click used for the Uninstall registry entry.
                            psttSetup.SetupFilename = strTmpArgv(2)
                            intPos = InStrRev(psttSetup.SetupFilename, ".")
                            If intPos = 0 Then
                                psttSetup.AppKey = psttSetup.SetupFilename
                            Else
                                psttSetup.AppKey = Mid$(psttSetup.SetupFilename, 1, intPos - 1)
                            End If
                            Exit For
                        End If
                    End If
                Next

                Me.Text = psttSetup.AppTitle & " アンインストール"

                If psttSetup.AddinFlg Then
                    ' Mode 1 tells CheckHidemaru that this is an uninstall. A refusal ends the
                    ' process before anything is removed.
                    If Not CheckHidemaru(1) Then
                        MessageLabel2.TextAlign = ContentAlignment.MiddleCenter
                        MessageLabel2.Text = "アンインストールの終了処理を行っています。"
                        OkKey2.Enabled = False
                        CancelKey2.Enabled = False

                        Me.Close()
                        End
                    End If

                    Select Case psttSetup.AppTitle
                        Case APPTITLE_FOR_TKCSYNC
                            If Not CheckRunApp(1, psttSetup.AppTitle, psttSetup.SetupFilename) Then
                                pclsCONTROL.Move(MainPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, Me.ClientRectangle.Height - pclsCONTROL.FORMMARGIN * 2)
                                MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                                MessageLabel.Text = "アンインストールの終了処理を行っています。"
                                InstallFolder.Enabled = False
                                FolderKey.Enabled = False
                                OkKey.Enabled = False
                                CancelKey.Enabled = False

                                Me.Close()
                                End
                            End If
                        Case APPTITLE_FOR_HMNETEX
                    End Select
                Else
                    ' Non-add-in packages check only with CheckRunApp, also in mode 1; a refusal
                    ' ends the process without changes.
                    If Not CheckRunApp(1, psttSetup.AppTitle, psttSetup.SetupFilename) Then
                        pclsCONTROL.Move(MainPanel, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, Me.ClientRectangle.Height - pclsCONTROL.FORMMARGIN * 2)
                        MessageLabel.TextAlign = ContentAlignment.MiddleCenter
                        MessageLabel.Text = "アンインストールの終了処理を行っています。"
                        InstallFolder.Enabled = False
                        FolderKey.Enabled = False
                        OkKey.Enabled = False
                        CancelKey.Enabled = False

                        Me.Close()
                        End
                    End If
                End If

            ' /asmreg runs without showing the form. It registers the assembly named by argument 1
            ' for COM, writes the result as one line to asmreg.log in the temp folder and ends;
            ' the uninstall's REGASM handling waits for that file.
            Case "/asmreg"
                Dim strLogFilename As String = ""
                Dim strAsmReg As String = strArgv(1)
                Dim asm As System.Reflection.Assembly = Nothing
                Dim objRegServices As New RegistrationServices()

                ' An earlier asmreg.log is deleted first, so a caller waiting for the file cannot
                ' pick up a result from a previous run.
                strLogFilename = pobjMF.GetTempPath(True) & "\asmreg.log"
                If pclsFiles.CheckFile(strLogFilename) Then pclsFiles.DeleteFile(strLogFilename, FileSystemHelper.FILEDELETEMODE.NoMessage)

                ' Result codes: "FALSE:NOT CCLINE(1)" means no path was given, "FALSE:NOT ASMFILE"
                ' a missing file, "FALSE:NOT ASMLOAD" a failed load, "FALSE:NOT REG" failed
                ' registration, and "TRUE:" success.
                If strAsmReg = "" Then
                    pclsFiles.TextFileWrite(strLogFilename, "FALSE:NOT CCLINE(1)", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                If pclsFiles.CheckFile(strAsmReg) = False Then
                    pclsFiles.TextFileWrite(strLogFilename, "FALSE:NOT ASMFILE", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                ' From here on, errors no longer reach ErrorHandle. A LoadFile exception leaves
                ' asm as Nothing, which the next test reports as NOT ASMLOAD.
                On Error Resume Next
                asm = System.Reflection.Assembly.LoadFile(strAsmReg)
                If asm Is Nothing Then
                    pclsFiles.TextFileWrite(strLogFilename, "FALSE:NOT ASMLOAD", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                ' SetCodeBase records the file path in the COM registration, so the assembly can
                ' be found where it lies rather than only through the GAC. A runtime that cannot
                ' register throws, and Resume Next then takes the FALSE:NOT REG branch.
                If objRegServices.RegisterAssembly(asm,
                   AssemblyRegistrationFlags.SetCodeBase) = False Then
                    pclsFiles.TextFileWrite(strLogFilename, "FALSE:NOT REG", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                pclsFiles.TextFileWrite(strLogFilename, "TRUE:", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                End

            ' Mirrors /asmreg with UnregisterAssembly and writes the same codes to the same
            ' asmreg.log, so both modes share one result file.
            Case "/unasmreg"
                Dim strLogFilename As String = ""
                Dim strAsmReg As String = strArgv(1)
                Dim asm As System.Reflection.Assembly = Nothing
                Dim objRegServices As New RegistrationServices()

                strLogFilename = pobjMF.GetTempPath(True) & "\asmreg.log"
                If pclsFiles.CheckFile(strLogFilename) Then pclsFiles.DeleteFile(strLogFilename, FileSystemHelper.FILEDELETEMODE.NoMessage)

                If strAsmReg = "" Then
                    pclsFiles.TextFileWrite(strLogFilename, "FALSE:NOT CCLINE(1)", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                If pclsFiles.CheckFile(strAsmReg) = False Then
                    pclsFiles.TextFileWrite(strLogFilename, "FALSE:NOT ASMFILE", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                On Error Resume Next
                asm = System.Reflection.Assembly.LoadFile(strAsmReg)
                If asm Is Nothing Then
                    pclsFiles.TextFileWrite(strLogFilename, "FALSE:NOT ASMLOAD", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                ' UnregisterAssembly returns False when the assembly has no types that it
                ' unregisters; that case is logged as NOT REG as well.
                If objRegServices.UnregisterAssembly(asm) = False Then
                    pclsFiles.TextFileWrite(strLogFilename, "FALSE:NOT REG", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                    End
                End If

                pclsFiles.TextFileWrite(strLogFilename, "TRUE:", True, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                End

            ' /u is what the UninstallString starts. That copy of the program lies in the install
            ' folder, which the uninstall must empty, and Windows keeps a running executable
            ' locked. This process therefore places a copy in the temp folder, starts that copy
            ' with /uninstall and ends.
            Case "/u"
                Dim strPath As String
                Dim intErrCount As Integer
                Dim bolRetValue As Boolean

                '文字列変数の初期化
                strPath = ""
                intErrCount = 0
                bolRetValue = False

                'アプリケーションのパスを取得する
                strPath = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileName)

                pstrRunPath = My.Application.Info.DirectoryPath

                ' Up to 100 copy attempts, stopping as soon as the copy is found in the temp
                ' folder.
                For intErrCount = 0 To 99
                    pclsFiles.CopyFile(pstrMyFilename, pstrRunPath, pstrTempFolder, True)
                    If pclsFiles.CheckFile(pstrTempFolder & "\" & pstrMyFilename) Then
                        bolRetValue = True
                        Exit For
                    End If
                Next
                Dim tempCmdLine As String = ""
                If bolRetValue Then
                    intErrCount = 0
                    ' Rebuilds the command line from the saved arguments: argument 0 becomes
                    ' "/uninstall", any argument containing a backslash is quoted, and the loop
                    ' stops at the first empty slot. Example: /u /h C:\App\setup_s.log gives
                    ' /uninstall /h "C:\App\setup_s.log", then the quoted path of the running
                    ' program.
                    Do While strArgv(intErrCount) <> ""
                        If intErrCount = 0 Then strArgv(intErrCount) = "/uninstall"
                        If InStr(1, strArgv(intErrCount), "\") <> 0 Then strArgv(intErrCount) = """" & strArgv(intErrCount) & """"
                        tempCmdLine = tempCmdLine & strArgv(intErrCount) & " "
                        intErrCount = intErrCount + 1
                    Loop
                    ' The program's own path, as GetMyFileInfo returns it, is appended last. The
                    ' uninstall mode keeps it in pstrORGSetupFilePath and deletes that file after
                    ' a completed uninstall.
                    tempCmdLine = tempCmdLine & " """ & strPath & """"
                End If

                ' The copy is started without waiting (False), so this process ends at once and
                ' its file is no longer in use.
                pobjMF.ShellEx(pstrTempFolder & "\" & pstrMyFilename, tempCmdLine, MyFunction.SHEX.shexWSNormal, False, 0)

                End

            Case "/swcode"
                ' Without a title argument, the user is told to reinstall and nothing is written.
                If strArgv(1) = "" Then
                    strLine = ""
                    strLine = "　レジストリ情報の修復はできませんでした。" & vbCrLf
                    strLine = strLine & "　一旦アンインストールした後に再インストールを行ってください。" & vbCrLf
                    strLine = strLine & "　それでも正常化しない場合はご連絡ください。"
                    MsgBox(strLine, vbCritical, "インストールプログラム")
                    End
                End If

                ' Applies the same SetSWCode call that a successful install makes for its title.
                SetSWCode(strArgv(1))

                strLine = ""
                strLine = "　レジストリ情報の修復が正常に完了しました。"
                MsgBox(strLine, vbInformation, "インストールプログラム")
                End

            ' /swsave needs two arguments and ends silently if either one is missing.
            Case "/swsave"
                If strArgv(1) = "" Then
                    End
                End If
                If strArgv(2) = "" Then
                    End
                End If

                SaveSWPass(strArgv(1), strArgv(2))
                End

            Case "/startup"
                If strArgv(1) = "" Then
                    End
                End If

                ' /startup hands argument 1 to StartupFunction in mode 0 and ends; with no
                ' argument it ends without calling it.
                StartupFunction(0, strArgv(1))

                End
            ' /unstartup has no action of its own. It falls through to the help texts below and
            ' leaves the form open with every panel hidden.
            Case "/unstartup"

            Case Else
                ' Any other switch, including a wrongly cased one, ends the program after a
                ' message.
                strMsg = ""
                strMsg = strMsg & "　処理不可能なコマンドラインパラメータが指定されています。"
                MsgBox(strMsg, vbCritical, "インストールプログラム")
                End
        End Select

        Dim strTip As String = ""
        ' Context help text for each control, read back by RequestPopupHelp when help is requested
        ' on that control.
        With HLPCtrl
            strTip = "インストールするフォルダを指定します。"
            .SetHelpString(InstallFolder, strTip)

            strTip = "インストール先フォルダを選択するダイアログが表示されます。"
            .SetHelpString(FolderKey, strTip)

            strTip = "印刷テンプレートを保存するフォルダを指定します。"
            .SetHelpString(TemplateFolder, strTip)

            strTip = "印刷テンプレートを保存するフォルダを選択するダイアログが表示されます。"
            .SetHelpString(FolderKey2, strTip)

            strTip = "このオプションをチェックすると、ウィンドウズのスタートメニューに"
            strTip = strTip & "アプリケーションのショートカットが登録されます。"
            .SetHelpString(MenuOpt, strTip)

            strTip = "このオプションをチェックすると、ウィンドウズのスタートアップに"
            strTip = strTip & "アプリケーションのショートカットが登録され、"
            strTip = strTip & "ウィンドウズ起動時に自動的にアプリケーションが実行されます。"
            .SetHelpString(StartupOpt, strTip)

            strTip = "このオプションをチェックすると、デスクトップにアプリケーションの"
            strTip = strTip & "ショートカットアイコンが作成されます。"
            .SetHelpString(ShortcutOpt, strTip)
        End With

        ' Enabled last, after every mode that ends early has already ended.
        CancelKey.Enabled = True
        OkKey.Enabled = True


        Exit Sub

ErrorHandle:
        ' Reached from any error while On Error GoTo is active. The process ends without running
        ' any cleanup.
        strMsg = ""
        strMsg = strMsg & "　インストールプログラムでエラーが発生しました。"
        MsgBox(strMsg, vbCritical, "インストールプログラム")
        End
    End Sub

    Private Sub RequestPopupHelp(
        ByVal sender As System.Object,
        ByVal hlpevent As System.Windows.Forms.HelpEventArgs)


        ' There is no Handles clause, so this runs only for controls whose HelpRequested event is
        ' attached to it with AddHandler. When a control has no help string, Handled stays False
        ' and default help handling goes on.
        Dim strHelp As String = HLPCtrl.GetHelpString(sender)
        If strHelp <> "" Then
            pobjMF.ShowPopupHelp(sender, strHelp)
            hlpevent.Handled = True
        End If
    End Sub

    Private Sub DeleteSetupFiles()
        ' Removes the installer's payload files and its INI from the running program's folder,
        ' ignoring every error. Each file gets at most three delete attempts: a locked file fails
        ' and the count becomes 1, it fails again and the count becomes 2, it fails a third time
        ' and the count of 3 ends the retries.
        On Error Resume Next

        Dim intI As Integer = 0
        Dim strFilename As String = ""
        Dim strRunPath As String = pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiPath)
        Dim intRetryCount As Integer

        ' Same list and stopping rule as the size check in OkKey_Click: entries from 1 up to the
        ' first empty Filename.
        For intI = 1 To MAXSETUPFILES
            If psttSetup.Files(intI).Filename = "" Then Exit For
            strFilename = strRunPath & "\" & psttSetup.Files(intI).Filename
            intRetryCount = 0
            Do
                If pclsFiles.CheckFile(strFilename) Then
                    pobjMF.FileDelete(strFilename, MyFunction.FILEDELETEMODE.NoMessage)
                    If pclsFiles.CheckFile(strFilename) Then
                        ' DoEvents between attempts lets pending window messages run before the
                        ' file is checked again.
                        My.Application.DoEvents()
                        intRetryCount = intRetryCount + 1
                        If intRetryCount < 3 Then Continue Do
                    End If
                End If
                Exit Do
            Loop
        Next

        ' The INI is the one named on the command line, or setup.ini by default, in the same
        ' folder.
        strFilename = strRunPath & "\" & pstrSetupIniFilename
        intRetryCount = 0
        Do
            If pclsFiles.CheckFile(strFilename) Then
                pobjMF.FileDelete(strFilename, MyFunction.FILEDELETEMODE.NoMessage)
                If pclsFiles.CheckFile(strFilename) Then
                    My.Application.DoEvents()
                    intRetryCount = intRetryCount + 1
                    If intRetryCount < 3 Then Continue Do
                End If
            End If
            Exit Do
        Loop

    End Sub

    Private Sub EndSetup(Optional ByVal EndMode As Integer = 0)
        ' Errors are ignored so that cleanup always reaches the end. EndMode 0 removes the setup
        ' files, 1 removes the install folder only when this run created it, and 2 undoes the
        ' install from its log.
        On Error Resume Next

        Dim strLogInfo As String = ""

        Select Case EndMode
            Case 0
                DeleteSetupFiles()
            Case 1
                If pbolMakeFolderFlg Then pobjMF.FolderDelete(InstallFolder.Text)

                Exit Sub
            Case 2
                ' In mode 2, a missing log, an empty log or one without a complete line makes the
                ' method return without doing anything.
                If pclsFiles.CheckFile(pstrSetupLogFilename) = False Then Exit Sub
                strLogInfo = pclsFiles.TextFileReadAll(pstrSetupLogFilename, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                If Len(strLogInfo) = 0 Then Exit Sub

                Dim strArgv() As String = Split(strLogInfo, vbCrLf)
                Dim intArgc As Integer = UBound(strArgv)

                If intArgc = 0 Then Exit Sub

                ' Records are undone newest first. The install folder's MKDIR is the oldest
                ' record, so that folder is considered only after every file inside it was
                ' handled.
                For intArgc = intArgc - 1 To 0 Step -1
                    Dim strTmpArgv() As String = Nothing
                    Dim intI As Integer = 0
                    strTmpArgv = Split(strArgv(intArgc), ",")
                    If UBound(strTmpArgv) <> 0 Then
                        Select Case UCase(strTmpArgv(0))
                            Case "MKDIR"
                                Dim strFileList As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
                                strFileList = My.Computer.FileSystem.GetFiles(strTmpArgv(1))
                                ' A logged folder is removed only when it holds no files and no
                                ' subfolders, so files left there by the user keep it.
                                If strFileList.Count = 0 And pclsFiles.GetFileCount(strTmpArgv(1), FileSystemHelper.FileCountMode.FolderOnly) = 0 Then pclsFiles.DeleteFolder(strTmpArgv(1))
                            Case "MAKESICON"
                                pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage)
                            Case "COPYFILE"
                                ' Copied and overwritten files get up to 10 delete attempts with
                                ' DoEvents between them. REG, REMOVEREG, APPTITLE, COPYCANCEL and
                                ' REGCOM lines cause no action during rollback.
                                For intI = 0 To 9
                                    If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) Then Exit For
                                    My.Application.DoEvents()
                                Next
                            Case "OVERWRITE"
                                For intI = 0 To 9
                                    If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) Then Exit For
                                    My.Application.DoEvents()
                                Next
                            Case "COPYCANCEL"
                            Case "BACKUPFILE"
                                ' Each BACKUPFILE line holds the installed file's full path and
                                ' the name of its backup in the same folder. Example:
                                ' "BACKUPFILE,C:\App\a.dll,a.dll.bak" deletes C:\App\a.dll; Mid$
                                ' from Len(folder) + 2 then yields "a.dll" as the new name for
                                ' C:\App\a.dll.bak.
                                If pclsFiles.CheckFile(strTmpArgv(1)) Then
                                    For intI = 0 To 9
                                        If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) Then
                                            Exit For
                                        End If
                                        My.Application.DoEvents()
                                    Next
                                End If
                                ' The logged backup beside the file is then renamed back to its name.
                                Dim strOrgFolder As String = Mid$(strTmpArgv(1), 1, InStrRev(strTmpArgv(1), "\") - 1)
                                pclsFiles.Rename(strOrgFolder & "\" & strTmpArgv(2), Mid$(strTmpArgv(1), Len(strOrgFolder) + 2))
                            Case "REGASM"
                                ' Unregisters a logged assembly by running the copy of this
                                ' program in the install folder with /unasmreg and waiting for it.
                                ' asmreg.log is then polled up to 10 times and deleted, so it
                                ' cannot satisfy a later poll.
                                Dim strAsmReg As String = pstrSetupPath & "\" & pstrMyFilename
                                If pclsFiles.CheckFile(strAsmReg) Then
                                    pobjMF.ShellEx(strAsmReg, " /unasmreg """ & strTmpArgv(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                    For intI = 0 To 9
                                        If pclsFiles.CheckFile(pstrTempFolder & "\asmreg.log") Then
                                            pclsFiles.DeleteFile(pstrTempFolder & "\asmreg.log", FileSystemHelper.FILEDELETEMODE.NoMessage)
                                            Exit For
                                        End If
                                        My.Application.DoEvents()
                                    Next
                                End If

                                ' On 64-bit Windows, the unregistration is repeated with the
                                ' "_x86" program named after the assembly name, when that file
                                ' exists in the install folder.
                                If pbolX64Flg Then
                                    strAsmReg = pstrSetupPath & "\" & My.Application.Info.AssemblyName & "_x86.exe"
                                    If pclsFiles.CheckFile(strAsmReg) Then
                                        pobjMF.ShellEx(strAsmReg, " /unasmreg """ & strTmpArgv(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                        For intI = 0 To 9
                                            If pclsFiles.CheckFile(pstrTempFolder & "\asmreg.log") Then
                                                pclsFiles.DeleteFile(pstrTempFolder & "\asmreg.log", FileSystemHelper.FILEDELETEMODE.NoMessage)
                                                Exit For
                                            End If
                                            My.Application.DoEvents()
                                        Next
                                    End If
                                End If

                            Case "REGCOM"
                        End Select
                    End If
                Next

                ' Finally the log and the helper programs in the install folder are deleted.
                ' pstrSetupPath must still hold the install folder, which OkKey_Click sets before
                ' any copy begins.
                pclsFiles.DeleteFile(pstrSetupLogFilename, FileSystemHelper.FILEDELETEMODE.NoMessage)
                pclsFiles.DeleteFile(pstrSetupPath & "\" & pstrMyFilename, FileSystemHelper.FILEDELETEMODE.NoMessage)
                pclsFiles.DeleteFile(pstrSetupPath & "\asmreg.exe", FileSystemHelper.FILEDELETEMODE.NoMessage)
                pclsFiles.DeleteFile(pstrSetupPath & "\asmreg32.exe", FileSystemHelper.FILEDELETEMODE.NoMessage)

        End Select
    End Sub

    Private Function EndHidemaru() As Boolean
        ' Returns True when no window of the class exists or all such windows have closed. Returns
        ' False when the user declines or cancels; the user is asked only once, before the first
        ' close attempt.
        Dim intRetValue As Integer
        Dim hwnd As Integer
        Dim strMsg As String
        Dim lngResult As Integer

        ' FindWindow returns 0 when no top-level window of this class exists.
        hwnd = FindWindow("Hidemaru32Class", Nothing)
        lngResult = 0

        If 0 <> hwnd Then
            strMsg = "　秀丸エディタが動作中です。今すぐ終了させてもよろしいですか？"
            If MsgBoxResult.Yes <> MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text) Then
                Return False
            End If
            Do
                '秀丸エディタが起動しているかを調べる
                hwnd = 0
                ' Each pass looks the window up again. SMTO_ABORTIFHUNG makes each send return at
                ' once to a hung window, and the 500 ms timeout limits it otherwise, so a window
                ' that does not answer cannot block this loop.
                hwnd = FindWindow("Hidemaru32Class", Nothing)
                If 0 = hwnd Then
                    Exit Do
                Else
                    '秀丸エディタを終了させる
                    SendMessageTimeout(hwnd, 1182, 0, 0, SMTO_ABORTIFHUNG Or SMTO_BLOCK, 500, lngResult)

                    ' ダイアログが表示されている場合を調べる
                    intRetValue = GetLastActivePopup(hwnd)
                    ' GetLastActivePopup returns another window when the target owns an active
                    ' popup such as a dialog. Closing is then left to the user, and only Cancel
                    ' ends the attempt.
                    If (intRetValue <> hwnd) And (intRetValue <> 0) Then
                        strMsg = "秀丸エディタが何かの作業中です。手動で終了させてから「再試行」ボタンを押してください。"
                        intRetValue = MsgBox(strMsg, MsgBoxStyle.RetryCancel Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, Me.Text)
                        If MsgBoxResult.Cancel = intRetValue Then
                            'FALSEを返す
                            Return False
                        End If
                        ' Continue Do starts again from FindWindow, so once the dialog is gone the
                        ' WM_CLOSE branch can run.
                        Continue Do
                    Else
                        ' WM_CLOSE is sent with a 500 ms timeout. The loop then looks the window
                        ' up again, so a second editor window is handled on the next pass.
                        SendMessageTimeout(hwnd, WM_CLOSE, 0, 0, SMTO_ABORTIFHUNG Or SMTO_BLOCK, 500, lngResult)
                    End If
                End If
            Loop
        End If
        ' Reached directly when nothing was running, or once the loop finds no window of the
        ' class.
        Return True
    End Function

    Private Function EndHidemaruMail() As Boolean
        ' Closes a running window of the second program's frame class by posting two WM_COMMAND
        ' messages and waiting up to 15 seconds. After a timeout or an open dialog the user may
        ' retry. Returns True when the window is gone or never existed.
        Dim hwnd As Integer
        Dim strWindowText As String
        Dim strMsg As String
        Dim intRetValue As Integer

        Do
            ' When no window exists, hwnd is 0 and IsWindow(0) is 0, so the Loop Until test ends
            ' the outer loop at once.
            hwnd = FindWindow("TurukameFrame", Nothing)
            If hwnd <> 0 Then
                ' The window's own title is used in the messages, so the user sees the program's
                ' real caption.
                strWindowText = GetWindowTitle(hwnd)

                strMsg = strWindowText & "が動作中です。今すぐ終了させてもよろしいですか？"
                If MsgBoxResult.Yes <> MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, Me.Text) Then
                    Return False
                End If

                ' Each pass of this inner loop checks for a dialog, posts the two commands 100 ms
                ' apart, then waits. Continue Do anywhere inside it, even within the While block,
                ' restarts the pass, so Retry posts both commands again.
                Do While True
                    If IsWindow(hwnd) <> 0 Then
                        If GetLastActivePopup(hwnd) <> hwnd Then
                            strMsg = strWindowText & "が何かの作業中です。手動で終了させてから「再試行」ボタンを押してください。"
                            intRetValue = MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.OkCancel, Me.Text)
                            If MsgBoxResult.Retry = intRetValue Then
                                Continue Do
                            Else
                                Return False
                            End If
                        End If
                    End If

                    ' IsWindow is checked before each post because the window may have closed
                    ' after the first command.
                    If IsWindow(hwnd) <> 0 Then PostMessage(hwnd, WM_COMMAND, 40157, 0)
                    Sleep(100)
                    If IsWindow(hwnd) <> 0 Then PostMessage(hwnd, WM_COMMAND, 40085, 0)
                    Sleep(100)

                    Dim intStartTick As Integer
                    ' GetTickCount counts milliseconds. Its difference from the start value is the
                    ' time waited, and 15000 means 15 seconds without the window closing.
                    intStartTick = GetTickCount()
                    'プロセスが秀丸メールを終了するまで待つ
                    While IsWindow(hwnd) <> 0

                        ' A dialog that opens during the wait stops the wait and passes the
                        ' decision to the user.
                        If GetLastActivePopup(hwnd) <> hwnd Then
                            strMsg = strWindowText & "が何かの作業中です。手動で終了させてから「再試行」ボタンを押してください。"
                            intRetValue = MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.OkCancel, Me.Text)
                            If intRetValue = MsgBoxResult.Retry Then
                                Continue Do
                            Else
                                Return False
                            End If
                        End If

                        If (GetTickCount() - intStartTick) >= 15000 Then
                            strMsg = strWindowText & " の終了に失敗しました。手動で終了させてから「再試行」ボタンを押してください。"
                            intRetValue = MsgBox(strMsg, MsgBoxStyle.Information Or MsgBoxStyle.YesNo Or MsgBoxStyle.OkCancel, Me.Text)
                            If intRetValue = MsgBoxResult.Retry Then
                                Continue Do
                            Else
                                Return False
                            End If
                        End If

                        ' DoEvents keeps this form responsive while it polls; there is no sleep
                        ' between checks.
                        My.Application.DoEvents()
                    End While
                    ' Leaves the inner loop once IsWindow reports the window gone. The outer Loop
                    ' Until then sees the same result and ends.
                    Exit Do
                Loop
            End If
        Loop Until Not IsWindow(hwnd)
        'ウィンドウが終了完了もしくは、そもそもウィンドウが無い

        '秀丸メールの秀丸メールウィンドウが終了できたら完了
        Return True
    End Function

    Private Function CheckHidemaru(ByVal Mode As Integer) As Boolean
        ' Mode is given as 0 for install and 1 for uninstall, but both paths close the same
        ' programs. One title needs only the second program closed; every other title needs both,
        ' EndHidemaru first. Any refusal returns False.
        On Error Resume Next
        Select Case Mode
            Case 0

            Case 1

        End Select

        Select Case psttSetup.AppTitle
            Case APPTITLE_FOR_TKCSYNC
                If Not EndHidemaruMail() Then Return False
            Case Else
                If Not EndHidemaru() Then Return False
                If Not EndHidemaruMail() Then Return False
        End Select

        Return True
    End Function

    Private Sub FolderKey_Click(
      ByVal sender As System.Object,
      ByVal e As System.EventArgs) _
      Handles FolderKey.Click

        ' Opens the folder dialog at the nearest existing ancestor of the typed path. Example:
        ' "C:\Apps\New\Sub", where only C:\Apps exists, tries ...\Sub, then ...\New, then C:\Apps,
        ' and opens there.
        Dim strFolder As String
        Dim intPos As Integer
        Dim intRet As DialogResult
        Dim dblFree As Double


        FBD.Description = "　インストール先のフォルダを指定してください。"
        strFolder = InstallFolder.Text

        Do While pobjMF.FolderCheck(strFolder, dblFree) = False
            intPos = InStrRev(strFolder, "\")
            ' A path with no backslash left, such as a bare drive or a typed name, ends the walk
            ' as it is.
            If intPos = 0 Then Exit Do
            strFolder = Microsoft.VisualBasic.Left(strFolder, intPos - 1)
        Loop

        FBD.SelectedPath = strFolder
        FBD.ShowNewFolderButton = True

        intRet = FBD.ShowDialog
        ' Cancel leaves the text box unchanged.
        If intRet <> Windows.Forms.DialogResult.OK Then Exit Sub

        InstallFolder.Text = FBD.SelectedPath
    End Sub

    '*******************************************************************************
    '* [機能]  OKボタン押下イベント
    '*
    '* [返値]  なし
    '*
    '*******************************************************************************
    Private Sub OkKey_Click(
      ByVal sender As System.Object,
      ByVal e As System.EventArgs) _
      Handles OkKey.Click
        ' An error jumps to ErrorHandle, which rolls back what the log names and says so.
        On Error GoTo ErrorHandle


        Dim dblFree As Double = 0
        Dim strMsg As String = ""
        Dim intI As Integer
        Dim strFilename As String


        ' The text box may hold a path the user typed, and it is taken as it is. It becomes the
        ' shared pstrSetupPath that the rest of this method and EndSetup use.
        pstrSetupPath = InstallFolder.Text

        'インストールフォルダがない場合、作る
        If pobjMF.FolderCheck(pstrSetupPath, dblFree) = False Then
            If pobjMF.FolderCreate(pstrSetupPath) = False Then
                strMsg = "　" & pstrSetupPath
                strMsg = strMsg & " の作成に失敗しました。"
                MsgBox(strMsg, vbCritical, Me.Text)
                Exit Sub
            End If

            pbolMakeFolderFlg = True
        End If

        pintAllFileSize = 0
        ' Sums the sizes of all payload files beside the program, aborting with a message if one
        ' is missing. Nothing has been copied at that point.
        For intI = 1 To MAXSETUPFILES
            If psttSetup.Files(intI).Filename = "" Then Exit For

            strFilename = psttSetup.Files(intI).Filename
            If pclsFiles.CheckFile(pstrRunPath & "\" & strFilename) = False Then
                strMsg = ""
                strMsg = strMsg & "　インストールファイルの" & vbCrLf & vbCrLf
                strMsg = strMsg & strFilename & vbCrLf & vbCrLf
                strMsg = strMsg & "が見つかりません。" & vbCrLf
                strMsg = strMsg & "　インストールを中断します。"
                MsgBox(strMsg, vbCritical, Me.Text)
                Exit Sub
            End If

            pintAllFileSize = pintAllFileSize + FileLen(pstrRunPath & "\" & strFilename)
        Next

        ' This program's own file is counted as well, because the UninstallString runs it from the
        ' install folder.
        pintAllFileSize = pintAllFileSize + FileLen(pstrRunPath & "\" & pstrMyFilename)

        Dim intFreeMB As Integer = pclsFiles.GetDriveFreeSpace(pstrSetupPath)

        ' Requires 1.5 times the total size in megabytes. Example: 40 MB of files needs 60 MB, so
        ' a drive reporting 50 free is refused and nothing is written.
        If pintAllFileSize / 1024 / 1024 * 1.5 > intFreeMB Then
            strMsg = ""
            strMsg = strMsg & "　指定されたインストール先ドライブの"
            strMsg = strMsg & "空き容量が足りません。" & vbCrLf

            MsgBox(strMsg, vbInformation, Me.Text)
            Exit Sub
        End If

        intI = 0
        ' Picks the first unused log name: head.log, then head1.log, head2.log and so on. Example:
        ' when setup_s.log exists from an earlier install, this run logs to setup_s1.log. Older
        ' logs of the same title are removed after a successful install.
        Do
            If intI = 0 Then
                pstrSetupLogFilename = pstrSetupPath & "\" & pstrLogHead & ".log"
            Else
                pstrSetupLogFilename = pstrSetupPath & "\" & pstrLogHead & intI & ".log"
            End If

            If pclsFiles.CheckFile(pstrSetupLogFilename) = False Then
                Exit Do
            End If
            intI = intI + 1
        Loop
        ' The install folder is the first record, so undo handles it last. It is logged even when
        ' the folder already existed, and undo removes it only when it is empty.
        InfoLog("MKDIR," & pstrSetupPath)


        InfoPanel.Visible = True
        InstallPanel.Visible = False

        ' Reset before CopyWin is shown; only a True value left afterwards counts as a successful
        ' copy.
        pbolCopyResult = False

        CopyWin.ShowDialog()

        ' On failure, the records logged so far are undone and the install panel comes back, so
        ' the user can change the folder and try again.
        If pbolCopyResult = False Then
            InfoLabel.Text = "インストールの復元処理中..."
            My.Application.DoEvents()
            EndSetup(2)
            InfoPanel.Visible = False
            InstallPanel.Visible = True
        Else
            Dim strLogInfo As String

            InfoLabel.Text = "レジストリ情報を設定しています..."
            My.Application.DoEvents()

            Dim intI2 As Integer
            Dim strRegValue As String
            Dim intRegValueNum As Integer
            Dim strValue As String

            strLogInfo = ""
            ' Applies each registry setting from the INI. A value is written only when it differs
            ' from the stored one; entries with a RegTitle ask the user first, and the others are
            ' written silently. Types other than REG_DWORD and REG_SZ never set bolChangeFlg, so
            ' they are never written.
            For intI = 1 To MAXSETUPFILES
                With psttSetup.Regs(intI)
                    If .RegHKey = "" Then Exit For

                    intI2 = 0
                    strRegValue = ""
                    intRegValueNum = 0
                    strValue = ""

                    strLogInfo = ""
                    Dim bolChangeFlg As Boolean = False

                    ' An entry needs a hive, a section and a type; an entry missing any of them is
                    ' skipped without a message.
                    If .RegHKey <> "" And .RegSection <> "" And .RegType <> "" Then
                        Select Case UCase(.RegHKey)
                            Case "HKEY_CLASSES_ROOT"
                                pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CLASSES_ROOT
                            Case "HKEY_CURRENT_USER"
                                pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_USER
                            Case "HKEY_LOCAL_MACHINE"
                                pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
                            Case "HKEY_USERS"
                                pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_USERS
                            Case "HKEY_PERFORMANCE_DATA"
                                pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_PERFORMANCE_DATA
                            Case "HKEY_CURRENT_CONFIG"
                                pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_CURRENT_CONFIG
                            Case "HKEY_DYN_DATA"
                                pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_DYN_DATA
                        End Select

                        ' A leading backslash in the section is dropped, e.g. "\Software\X" →
                        ' "Software\X". The stripped form is what the REG record logs.
                        If "\" = Microsoft.VisualBasic.Left(.RegSection, 1) Then
                            .RegSection = Mid(.RegSection, 2)
                        End If
                        pobjMF.RegSection = .RegSection

                        Select Case .RegType
                            Case "REG_DWORD"
                                intRegValueNum = pobjMF.RegistryGet(.RegKey, 0)
                                ' Val turns the INI text into a number, and text that does not
                                ' start with a number gives 0. Example: RegValue "1" with a stored
                                ' 0 marks a change.
                                intI2 = Val(.RegValue)
                                If intI2 <> intRegValueNum Then
                                    bolChangeFlg = True
                                End If
                            Case "REG_SZ"
                                strValue = pobjMF.RegistryGet(.RegKey, "")
                                strRegValue = .RegValue
                                If strRegValue <> strValue Then
                                    bolChangeFlg = True
                                End If
                        End Select

                        If bolChangeFlg Then
                            If .RegTitle <> "" Then
                                strMsg = ""
                                strMsg = strMsg & "　" & psttSetup.AppTitle & "を正常に動作させるためにレジストリに保存されている" & vbCrLf
                                strMsg = strMsg & "『" & .RegTitle & "』の設定値を変更する必要があります。" & vbCrLf & vbCrLf
                                strMsg = strMsg & "　レジストリの設定値を変更してもよろしいですか？"

                                If MsgBoxResult.Yes = MsgBox(strMsg, vbYesNo Or vbQuestion, Me.Text) Then
                                    strMsg = ""
                                    Select Case .RegType
                                        Case "REG_DWORD"
                                            If pobjMF.RegistrySave(.RegKey, intI2) Then
                                                ' The log keeps the value from before the change,
                                                ' not the new one; the uninstall does not replay REG
                                                ' lines.
                                                strLogInfo = "REG," & .RegHKey & "," & .RegSection & "," & .RegKey & "," & intRegValueNum
                                                InfoLog(strLogInfo)
                                                strMsg = strMsg & "　レジストリの変更を行いました。" & vbCrLf
                                            Else
                                                strMsg = strMsg & "　レジストリの変更が正常に行えませんでした。" & vbCrLf
                                            End If

                                        Case "REG_SZ"
                                            If pobjMF.RegistrySave(.RegKey, strRegValue) Then
                                                strLogInfo = "REG," & .RegHKey & "," & .RegSection & "," & .RegKey & "," & strValue
                                                InfoLog(strLogInfo)
                                                strMsg = strMsg & "　レジストリの変更を行いました。" & vbCrLf
                                            Else
                                                strMsg = strMsg & "　レジストリの変更が正常に行えませんでした。" & vbCrLf
                                            End If
                                    End Select

                                    ' One message reports the outcome of the write. A failed write
                                    ' is not logged, so undo has no record of it.
                                    MsgBox(strMsg, vbInformation, Me.Text)
                                Else
                                    ' When the user refuses, the value stays as it is and the user
                                    ' is told that a manual change may be needed.
                                    strMsg = ""
                                    strMsg = strMsg & "　レジストリ『" & .RegTitle & "』の変更がキャンセルされました。" & vbCrLf & vbCrLf
                                    strMsg = strMsg & "　インストール作業後に該当する設定項目の変更を手作業で行う必要があるかもしれません。" & vbCrLf
                                    MsgBox(strMsg, vbInformation, My.Application.Info.Title)
                                End If
                            Else
                                strMsg = ""
                                Select Case .RegType
                                    Case "REG_DWORD"
                                        If pobjMF.RegistrySave(.RegKey, intI2) Then
                                            strLogInfo = "REG," & .RegHKey & "," & .RegSection & "," & .RegKey & "," & intRegValueNum
                                            InfoLog(strLogInfo)
                                        End If

                                    Case "REG_SZ"
                                        If pobjMF.RegistrySave(.RegKey, strRegValue) Then
                                            strLogInfo = "REG," & .RegHKey & "," & .RegSection & "," & .RegKey & "," & strValue
                                            InfoLog(strLogInfo)
                                        End If
                                End Select
                            End If
                        End If
                    End If
                End With
            Next

            ' Keys to remove are only logged here, as REMOVEREG,hive,section,key. The removal
            ' happens during uninstall, once for the current context and once for each user
            ' profile that uses the same install folder.
            For intI = 1 To MAXSETUPFILES
                With psttSetup.RemoveRegs(intI)
                    If .RegHKey = "" Then Exit For
                    strLogInfo = "REMOVEREG," & .RegHKey & "," & .RegSection & "," & .RegKey
                    InfoLog(strLogInfo)
                End With
            Next

            Dim strStartUpTitle As String = ""
            Dim strStartUpTarget As String = ""
            Dim strStartUpCLine As String = ""
            Dim strStartUpIconFile As String = ""
            Dim strLine As String = ""
            Dim strStartupLink As String = ""

            If StartupOpt.CheckState = CheckState.Checked Then
                If psttSetup.StartupInfo <> "" Then
                    InfoLabel.Text = "スタートアップにショートカットを作成しています..."
                    My.Application.DoEvents()
                    Dim strArgv() As String
                    ' StartupInfo has the form title,target[,arguments[,icon file[,icon index]]].
                    ' Example: "Tool,C:\App\tool.exe,/s,C:\App\tool.exe,0" gives target
                    ' "C:\App\tool.exe", arguments "/s" and icon "C:\App\tool.exe,0".
                    strArgv = Split(psttSetup.StartupInfo, ",")
                    strStartUpTitle = strArgv(0)
                    strStartUpTarget = ConvMacro(strArgv(1))

                    If UBound(strArgv) > 1 Then
                        strStartUpCLine = strArgv(2)
                        If UBound(strArgv) > 2 Then
                            strStartUpIconFile = ConvMacro(strArgv(3))
                            If UBound(strArgv) > 3 Then strStartUpIconFile = strStartUpIconFile & "," & strArgv(4)
                        End If
                    End If

                    If psttSetup.AppTitle = APPTITLE_FOR_TKCSYNC Then
                        ' For this title, an existing startup link with arguments "/s" keeps them,
                        ' so reinstalling does not change that choice. WScript.Shell's
                        ' CreateShortcut opens the existing .lnk so its Arguments can be read.
                        strStartupLink = pclsSYSTEM.GetSpecialFolder(clsSystem.SpecialFolderKind.Startup, True) & "\" & strStartUpTitle & ".lnk"
                        If pclsFiles.CheckFile(strStartupLink) Then
                            With CreateObject("WScript.Shell")
                                With .CreateShortcut(strStartupLink)
                                    If .Arguments = "/s" Then strStartUpCLine = "/s"
                                End With
                            End With
                        End If

                        ' strLine receives the path of the new shortcut. It is logged as MAKESICON
                        ' so that uninstall deletes it; a failure is only reported.
                        If pclsFiles.MakeShortCutMenu(FileSystemHelper.ShortcutLocation.CURRENTUSERS_STARTUP, "", strStartUpTitle, strStartUpTarget, strStartUpCLine, strStartUpIconFile, True, strLine) = False Then
                            strMsg = ""
                            strMsg = strMsg & "　スタートアップメニューへの登録に失敗しました。" & vbCrLf
                            MsgBox(strMsg, MsgBoxStyle.Information, Me.Text)
                        Else
                            strLogInfo = "MAKESICON," & strLine
                            InfoLog(strLogInfo)
                        End If
                    Else
                        If pclsFiles.MakeShortCutMenu(FileSystemHelper.ShortcutLocation.CURRENTUSERS_STARTUP, "", strStartUpTitle, strStartUpTarget, strStartUpCLine, strStartUpIconFile, True, strLine) = False Then
                            strMsg = ""
                            strMsg = strMsg & "　スタートアップメニューへの登録に失敗しました。" & vbCrLf
                            MsgBox(strMsg, MsgBoxStyle.Information, Me.Text)
                        Else
                            strLogInfo = "MAKESICON," & strLine
                            InfoLog(strLogInfo)
                        End If
                    End If
                End If
            Else
                If psttSetup.StartupInfo <> "" Then
                    Dim strArgv() As String
                    strArgv = Split(psttSetup.StartupInfo, ",")
                    strStartUpTitle = strArgv(0)
                    ' With the option off, a link with the same title left by an earlier install
                    ' is deleted from the current user's startup folder. This deletion is not
                    ' logged.
                    strStartupLink = pclsSYSTEM.GetSpecialFolder(clsSystem.SpecialFolderKind.Startup, True) & "\" & strStartUpTitle & ".lnk"

                    If pclsFiles.CheckFile(strStartupLink) Then pclsFiles.DeleteFile(strStartupLink, FileSystemHelper.FILEDELETEMODE.NoMessage)
                End If
            End If

            Dim strMenuInfo As String
            Dim strMakeMenu As String
            Dim intPos As Integer
            Dim strMenuFolder As String
            If MenuOpt.CheckState = CheckState.Checked Then
                If psttSetup.MenuPath <> "" Then
                    InfoLabel.Text = "メニューを作成しています..."
                    My.Application.DoEvents()
                    strMakeMenu = ""

                    ' The literal value 無し means no subfolder, so shortcuts go straight into the
                    ' all-users programs folder. Otherwise leading and trailing backslashes are
                    ' trimmed, e.g. "\Tools\App\" → "Tools\App".
                    If psttSetup.MenuPath <> "無し" Then
                        strMakeMenu = psttSetup.MenuPath
                        If "\" = Mid$(strMakeMenu, 1, 1) Then strMakeMenu = Mid$(strMakeMenu, 2)
                        If "\" = Mid$(strMakeMenu, Len(strMakeMenu), 1) Then strMakeMenu = Mid$(strMakeMenu, 1, Len(strMakeMenu) - 1)
                    End If

                    strMenuInfo = ""
                    ' Successful shortcuts are collected in strMenuInfo and logged only after the
                    ' folder records below, so undo deletes the shortcuts before their folders.
                    For intI = 1 To MAXSETUPFILES
                        With psttSetup.MenuItem(intI)
                            If .Title = "" Then Exit For
                            strLine = ""
                            If pclsFiles.MakeShortCutMenu(FileSystemHelper.ShortcutLocation.ALLUSERS_PROGRAMS, strMakeMenu, .Title, ConvMacro(.AppPath), ConvMacro(.CLine), ConvMacro(.IconInfo), True, strLine) Then
                                strLogInfo = "MAKESICON," & strLine
                                strMenuInfo = strMenuInfo & strLogInfo & vbCrLf
                            End If
                        End With
                    Next

                    ' Finds where MenuPath begins in the path of the last shortcut made, which
                    ' gives the programs folder, then logs one MKDIR for each level. Example:
                    ' "…\Programs\Tools\App\Tool.lnk" with MenuPath "Tools\App" logs
                    ' …\Programs\Tools, then …\Programs\Tools\App, so undo removes App before
                    ' Tools.
                    intPos = InStr(1, strLine, psttSetup.MenuPath, CompareMethod.Text)
                    If intPos <> 0 Then
                        strMenuFolder = Mid$(strLine, 1, intPos - 1)
                        Dim strLogFolder() As String
                        strLogFolder = Split(psttSetup.MenuPath, "\")
                        For intI = 0 To strLogFolder.Length - 1
                            strMenuFolder = strMenuFolder & strLogFolder(intI)
                            InfoLog("MKDIR," & strMenuFolder)
                            strMenuFolder = strMenuFolder & "\"
                        Next
                    End If
                    ' The collected shortcut records go into the log last, after their folders.
                    InfoLog(strMenuInfo)
                End If
            End If

            If ShortcutOpt.CheckState = CheckState.Checked Then
                If psttSetup.ShortcutInfo <> "" Then
                    InfoLabel.Text = "ショートカットを作成しています..."
                    My.Application.DoEvents()
                    Dim strArgv() As String
                    strArgv = Nothing
                    ' The desktop shortcut is made for all users, and its path is logged like the
                    ' other shortcuts.
                    strArgv = Split(psttSetup.ShortcutInfo, ",")
                    strLine = ""
                    ' ShortcutInfo needs at least four comma-separated fields: title, target,
                    ' arguments and icon. With fewer, reading strArgv(3) raises, and ErrorHandle
                    ' rolls the install back.
                    If pclsFiles.MakeShortCutMenu(FileSystemHelper.ShortcutLocation.ALLUSERS_DESKTOP, "", strArgv(0), ConvMacro(strArgv(1)), ConvMacro(strArgv(2)), ConvMacro(strArgv(3)), True, strLine) Then
                        strLogInfo = "MAKESICON," & strLine
                        InfoLog(strLogInfo)
                    End If
                End If
            End If

            Dim strKey As String
            InfoLabel.Text = "アンインストール情報を設定しています..."
            My.Application.DoEvents()
            strKey = psttSetup.SetupFilename
            intI = InStrRev(strKey, ".")
            ' strKey is the setup file name without its extension, e.g. "tool.exe" → "tool". It
            ' names the Uninstall subkey and equals AppKey as the uninstall mode derives it.
            If intI Then strKey = Strings.Left(strKey, intI - 1)

            pobjMF.RegTopKey = MyFunction.REGHKEY.HKEY_LOCAL_MACHINE
            pobjMF.RegSection = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & strKey

            Dim strDisplayName As String = ""

            ' The version comes from the installed setup file. Major is the text before the first
            ' dot and minor everything after it, e.g. "1.2.3" → "1" and "2.3"; a version without
            ' dots leaves both empty.
            Dim strVersion As String = pclsFiles.GetFileVersion(pstrSetupPath & "\" & psttSetup.SetupFilename)
            Dim strVersionMajor As String = ""
            Dim strVersionMinor As String = ""
            If strVersion <> "" Then
                intI = InStr(1, strVersion, ".", CompareMethod.Text)
                If intI Then
                    strVersionMajor = Mid$(strVersion, 1, intI - 1)
                    strVersionMinor = Mid$(strVersion, intI + 1)
                End If
            End If

            Dim strTmpPath As String
            Dim strTmpVer As String
            Dim intKariPos As Integer

            strTmpPath = My.Application.Info.DirectoryPath
            strTmpVer = strVersion.Replace(".", "")
            ' Adds a beta or alpha suffix taken from the program's folder path. The version
            ' without dots is searched for in that path, and a following "b" or "a" with up to
            ' three digits is appended. Example: version "1.23" and folder "…\tool123b4" give
            ' "1.23β4", while "tool123" alone adds nothing.
            intKariPos = InStrRev(strTmpPath, strTmpVer)
            '0番目が「b」の時
            If intKariPos <> 0 Then
                Dim strRemainString As String
                Dim strVerStr As String
                Dim i As Integer
                If "b" = LCase(Mid$(strTmpPath, intKariPos + Len(strTmpVer), 1)) Then
                    strRemainString = Mid$(strTmpPath, intKariPos + Len(strTmpVer) + 1)
                    strVerStr = ""
                    For i = 1 To 3
                        If Not Mid$(strRemainString, i, 1) Like "[0-9]" Then Exit For
                        strVerStr = strVerStr & Mid$(strRemainString, i, 1)
                    Next
                    If strVerStr <> "" Then
                        strVersion = strVersion & "β" & strVerStr
                    End If

                ElseIf "a" = LCase(Mid$(strTmpPath, intKariPos + Len(strTmpVer), 1)) Then
                    strRemainString = Mid$(strTmpPath, intKariPos + Len(strTmpVer) + 1)
                    strVerStr = ""
                    For i = 1 To 3
                        If Not Mid$(strRemainString, i, 1) Like "[0-9]" Then Exit For
                        strVerStr = strVerStr & Mid$(strRemainString, i, 1)
                    Next
                    If strVerStr <> "" Then
                        strVersion = strVersion & "α" & strVerStr
                    End If
                End If
            End If


            ' Example: title "Tool" with version "1.23β4" gives DisplayName "Tool (1.23β4)".
            strDisplayName = psttSetup.AppTitle & " (" & strVersion & ")"

            pobjMF.RegistrySave("DisplayName", strDisplayName)
            pobjMF.RegistrySave("InstallLocation", pstrSetupPath)
            pobjMF.RegistrySave("Publisher", psttSetup.PublisherName)
            pobjMF.RegistrySave("DisplayVersion", strVersion)
            pobjMF.RegistrySave("VersionMajor", strVersionMajor)
            pobjMF.RegistrySave("VersionMinor", strVersionMinor)
            ' Each version part is stored under two value names.
            pobjMF.RegistrySave("MajorVersion", strVersionMajor)
            pobjMF.RegistrySave("MinorVersion", strVersionMinor)

            ' The saved option states are what the next install reads as defaults when Load sets
            ' up the check boxes.
            If StartupOpt.CheckState = CheckState.Checked Then pobjMF.RegistrySave("StartupOpt", 1) Else pobjMF.RegistrySave("StartupOpt", 0)
            If MenuOpt.CheckState = CheckState.Checked Then pobjMF.RegistrySave("MenuOpt", 1) Else pobjMF.RegistrySave("MenuOpt", 0)
            If ShortcutOpt.CheckState = CheckState.Checked Then pobjMF.RegistrySave("ShortcutIconOpt", 1) Else pobjMF.RegistrySave("ShortcutIconOpt", 0)

            ' The APPTITLE record is written after every other record. The uninstall mode finds it
            ' by scanning from the end, and the same text identifies older logs of this title
            ' below.
            strLogInfo = "APPTITLE," & psttSetup.AppTitle & "," & psttSetup.SetupFilename
            InfoLog(strLogInfo)

            Dim strLogFilename As String = pclsFiles.GetFileInfo(pstrSetupLogFilename, FileSystemHelper.FileInfoItem.Name)
            If psttSetup.AddinFlg = True Then
                ' The UninstallString runs the installed copy of this program with /u, plus /h for
                ' add-ins, and the quoted log path; the /u mode then starts again from the temp
                ' folder. FormClosed also searches these strings to decide whether system-folder
                ' files are still in use.
                pobjMF.RegistrySave(REGKEY_UNINSTALLSTRING, pstrSetupPath & "\" & pstrMyFilename & " /u /h """ & pstrSetupLogFilename & """")
            Else
                pobjMF.RegistrySave(REGKEY_UNINSTALLSTRING, pstrSetupPath & "\" & pstrMyFilename & " /u """ & pstrSetupLogFilename & """")
            End If

            pobjMF.RegistrySave("DisplayIcon", pstrSetupPath & "\" & pstrMyFilename)

            ' SetSKLIB receives the same key and install folder as the Uninstall entry.
            SetSKLIB(strKey, pstrSetupPath)

            InfoLabel.Text = "アンインストール用の情報ファイルを用意しています..."
            My.Application.DoEvents()
            Dim strReminderStartupLink As String
            ' A fixed all-users startup link path, deleted only when an older log of this title
            ' mentions it.
            strReminderStartupLink = CreateObject("WScript.Shell").SpecialFolders.Item("AllUsersStartup") & "\秀丸リマインダ.lnk"
            Dim strTempLogText As String = ""
            ' Older logs in the install folder, head.log to head99.log, are checked, skipping the
            ' current one. Those that contain this run's APPTITLE record are deleted, so each
            ' title keeps one log there.
            For intI = 0 To 99
                strLogFilename = ""
                If intI = 0 Then
                    strLogFilename = pstrSetupPath & "\" & pstrLogHead & ".log"
                Else
                    strLogFilename = pstrSetupPath & "\" & pstrLogHead & intI & ".log"
                End If

                If LCase(strLogFilename) <> LCase(pstrSetupLogFilename) Then
                    If pclsFiles.CheckFile(strLogFilename) Then
                        strTempLogText = ""
                        strTempLogText = pclsFiles.TextFileReadAll(strLogFilename, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                        If InStr(1, strTempLogText, strLogInfo) <> 0 Then
                            If InStr(1, strTempLogText, strReminderStartupLink, CompareMethod.Text) <> 0 Then pclsFiles.DeleteFile(strReminderStartupLink, FileSystemHelper.FILEDELETEMODE.NoMessage)
                            pclsFiles.DeleteFile(strLogFilename, FileSystemHelper.FILEDELETEMODE.NoMessage)
                        End If
                    End If
                End If
            Next

            strTempLogText = ""
            ' Same cleanup for setup.log to setup99.log, the names this program's logs get when
            ' its own file is named setup.exe.
            For intI = 0 To 99
                strLogFilename = ""
                If intI = 0 Then
                    strLogFilename = pstrSetupPath & "\" & "setup.log"
                Else
                    strLogFilename = pstrSetupPath & "\" & "setup" & intI & ".log"
                End If

                If LCase(strLogFilename) <> LCase(pstrSetupLogFilename) Then
                    If pclsFiles.CheckFile(strLogFilename) Then
                        strTempLogText = ""
                        strTempLogText = pclsFiles.TextFileReadAll(strLogFilename, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
                        If InStr(1, strTempLogText, strLogInfo) <> 0 Then
                            pclsFiles.DeleteFile(strLogFilename, FileSystemHelper.FILEDELETEMODE.NoMessage)
                        End If
                    End If
                End If
            Next

            ' Registry follow-up for the installed title, the same call as the /swcode mode.
            SetSWCode(psttSetup.AppTitle)
            SetSkyDriveFlg()

            InfoLabel.Text = "インストールは正常に完了しました。"
            My.Application.DoEvents()
            strMsg = ""
            strMsg = strMsg & "　" & psttSetup.AppTitle & " のインストールは正常に完了しました。" & vbCrLf & vbCrLf
            ' The final message depends on whether the package is an add-in. One add-in title gets
            ' no extra line.
            If psttSetup.AddinFlg = True Then
                Select Case psttSetup.AppTitle
                    Case APPTITLE_FOR_TKCSYNC
                    Case Else
                        strMsg = strMsg & "　秀丸エディタを起動してご確認ください。" & vbCrLf
                End Select
            Else
                strMsg = strMsg & "　スタートボタンから" & psttSetup.AppTitle & "を起動してご利用ください。" & vbCrLf
            End If
            MsgBox(strMsg, MsgBoxStyle.Information, Me.Text)

            ' Some titles add a second message with the settings the user still needs to make.
            Select Case psttSetup.AppTitle
                Case APPTITLE_FOR_HMPV
                    strMsg = ""
                    strMsg = strMsg & "　秀丸パブリッシャーを使用するには、秀丸エディタの動作環境ダイアログの"
                    strMsg = strMsg & "「印刷」にて「秀丸パブリッシャーを使用」と言うオプションの設定を行ってください。" & vbCrLf & vbCrLf
                    strMsg = strMsg & "　オプションの設定後、秀丸エディタの印刷コマンドを実行して印刷ダイアログとして"
                    strMsg = strMsg & "秀丸パブリッシャーのダイアログが表示されることを確認してください。"
                    MsgBox(strMsg, MsgBoxStyle.Information, Me.Text)
                Case APPTITLE_FOR_HMNETEX
                    strMsg = ""
                    strMsg = strMsg & "　Hidemarnet Explorer with FTPSを使用するには、秀丸エディタの動作環境ダイアログの"
                    strMsg = strMsg & "「ファイル」にて「Hidemarnet Explorerを使う」と言うオプションの設定を行ってください。" & vbCrLf
                    strMsg = strMsg & "　更に、詳細ボタンを押して「「ファイル」メニューに「Web」サブメニューを入れる」"
                    strMsg = strMsg & "オプションも設定しておくと便利です。" & vbCrLf & vbCrLf
                    strMsg = strMsg & "　「バージョン」ボタンを押して「Hidemarnet Explorer with FTPSについて」というダイアログが"
                    strMsg = strMsg & "表示されれば正常にインストールされています。"
                    MsgBox(strMsg, MsgBoxStyle.Information, Me.Text)
                Case "秀丸アマゾンサーチ"
                    strMsg = ""
                    strMsg = strMsg & "　秀丸アマゾンサーチを利用するには、スタートメニュー内の「秀丸アマゾンサーチ」から実行してください。" & vbCrLf
                    MsgBox(strMsg, MsgBoxStyle.Information, Me.Text)
                Case APPTITLE_FOR_TKCSYNC
                    strMsg = ""
                    strMsg = strMsg & "　" & psttSetup.AppTitle & "を利用するには、Googleアカウントに、"
                    strMsg = strMsg & psttSetup.AppTitle & "を登録する必要があります。" & vbCrLf & vbCrLf
                    strMsg = strMsg & "　登録方法につきましては、インストール後にスタートメニューから"
                    strMsg = strMsg & psttSetup.AppTitle & "を起動して、設定ダイアログの「Googleアカウント」"
                    strMsg = strMsg & "の説明で確認してください。"
                    MsgBox(strMsg, MsgBoxStyle.Information, Me.Text)
            End Select

            ' After success, Close and End stop the process; the lines after this block run only
            ' on the failure path.
            Me.Close()

            End

        End If


        Exit Sub


ErrorHandle:
        ' Reached on any runtime error during the install. The records logged so far are undone
        ' through EndSetup(2) before the error text is shown, and the install panel comes back for
        ' another try.
        strMsg = "　インストール中にエラーが発生しました。" & vbCrLf & "　" & Err.Description & vbCrLf & "　インストールを中断します。"
        InfoLabel.Text = "インストールの復元処理中..."
        My.Application.DoEvents()
        EndSetup(2)
        InfoPanel.Visible = False
        InstallPanel.Visible = True
        MsgBox(strMsg, vbCritical, Me.Text)
    End Sub

    ''' <summary>
    ''' Keeps MessageLabel filling MainPanel, with half-margin insets, whenever the panel is
    ''' resized, such as when a closing message takes over the whole form.
    ''' </summary>
    Private Sub MainPanel_Resize(sender As Object, e As EventArgs) Handles MainPanel.Resize
        pclsCONTROL.Move(MessageLabel, pclsCONTROL.FORMMARGIN / 2, pclsCONTROL.FORMMARGIN / 2, MainPanel.ClientRectangle.Width - pclsCONTROL.FORMMARGIN, MainPanel.ClientRectangle.Height - pclsCONTROL.FORMMARGIN)
    End Sub

    ''' <summary>
    ''' CancelKey is also the form's CancelButton, so Esc closes the form too.
    ''' </summary>
    Private Sub CancelKey_Click(sender As Object, e As EventArgs) Handles CancelKey.Click
        Me.Close()
    End Sub

    Private Sub CancelKey2_Click(sender As Object, e As EventArgs) Handles CancelKey2.Click
        Me.Close()
    End Sub

    Private Sub OkKey2_Click(
         ByVal sender As System.Object,
         ByVal e As System.EventArgs) _
         Handles OkKey2.Click
        ' Every failing statement is skipped, so the uninstall always reaches the summary message.
        ' Failures are reported only through strErrorList.
        On Error Resume Next

        ' アンインストール処理
        Dim strLine As String
        Dim strArgv() As String
        Dim strTmpArgv() As String
        Dim strTmpArgv2() As String
        Dim intArgc As Integer
        Dim bolDeleted As Boolean = False
        Dim strErrorList As String = ""
        Dim intErrCount As Integer = 0
        Dim strOtherRegPath As String = ""
        Dim strRunPath As String = ""
        Dim intPos As Integer = 0

        ' Before anything is undone, finds other user profiles that use this install. Each
        ' HKEY_USERS child whose name contains S-1-5-21 is checked for the app's stored path, and
        ' matching SIDs are kept for removing per-user registry data later.
        Dim strSubkeys() As String = New String() {}
        Dim strOtherSIDKeys() As String = New String() {}

        pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_USERS
        pclsREG.SubKey = ""

        intPos = pclsREG.GetSubkeys(strSubkeys)

        intErrCount = 0

        ' Sized from GetSubkeys' return value. Unused slots stay Nothing, and the REMOVEREG loop
        ' stops at the first empty one.
        ReDim strOtherSIDKeys(intPos)

        For intArgc = 0 To strSubkeys.Length - 1
            If InStr(1, strSubkeys(intArgc), "S-1-5-21", CompareMethod.Text) <> 0 Then
                strOtherRegPath = ""
                pclsREG.HKEY = RegistryHelper.REGTOPKEY.HKEY_USERS
                strLine = ""
                ' The value holding the path differs for one title (Conf, AppPath) from all others
                ' (Config, MyPath).
                Select Case psttSetup.AppTitle
                    Case APPTITLE_FOR_HMPV
                        pclsREG.SubKey = strSubkeys(intArgc) & "\Software\Evdeza\" & psttSetup.AppKey & "\Conf"
                        strLine = "AppPath"
                    Case Else
                        pclsREG.SubKey = strSubkeys(intArgc) & "\Software\Evdeza\" & psttSetup.AppKey & "\Config"
                        strLine = "MyPath"
                End Select
                If pclsREG.GetValue(strLine, "", strOtherRegPath) Then
                    If strOtherRegPath <> "" Then
                        ' The stored path must equal the install folder taken from the log's
                        ' location, ignoring case.
                        If LCase(psttSetup.InstallPath) = LCase(strOtherRegPath) Then
                            strOtherSIDKeys(intErrCount) = strSubkeys(intArgc)
                            intErrCount = intErrCount + 1
                        End If
                    End If
                End If
            End If
        Next
        strOtherRegPath = ""

        pbolUninstallFlg = False

        ' Without a usable log the handler returns silently, and the uninstall panel stays up.
        If pclsFiles.CheckFile(pstrSetupLogFilename) = False Then
            Exit Sub
        End If

        strLine = pclsFiles.TextFileReadAll(pstrSetupLogFilename, FileSystemHelper.FILEENCODETYPE.SHIFTJIS)
        If Len(strLine) = 0 Then
            Exit Sub
        End If

        strArgv = Split(strLine, vbCrLf)
        intArgc = UBound(strArgv)

        If 0 = intArgc Then
            Exit Sub
        End If
        ' 取得した構成の数だけループを行う
        InfoLabel.Text = "アンインストールの実行中..."
        ' InfoPanel replaces the uninstall panel while the records are processed.
        InfoPanel.Visible = True
        UnInstallPanel.Visible = False
        My.Application.DoEvents()

        ' Records are undone newest first, so files are removed before the folders logged ahead of
        ' them and shortcuts before their menu folders.
        For intArgc = (intArgc - 1) To 0 Step -1
            strTmpArgv = Nothing

            strTmpArgv = Split(strArgv(intArgc), ",")
            If UBound(strTmpArgv) <> 0 Then

                Select Case UCase(strTmpArgv(0))

                    Case "MKDIR"
                        intErrCount = 0
                        Do
                            ' A folder is removed only when it holds nothing at all. Up to 10
                            ' tries with DoEvents between them give earlier deletions time to
                            ' complete. A folder that stays is not added to strErrorList.
                            If pclsFiles.GetFileCount(strTmpArgv(1), FileSystemHelper.FileCountMode.All) = 0 Then
                                If pclsFiles.DeleteFolder(strTmpArgv(1)) = True Then
                                    intErrCount = 0
                                    Exit Do
                                End If
                            End If

                            intErrCount = intErrCount + 1
                            If 10 = intErrCount Then
                                Exit Do
                            Else
                                My.Application.DoEvents()
                            End If

                        Loop

                    Case "MAKESICON"
                        ' Shortcut deletion gets up to 10 attempts. A failure adds a line to
                        ' strErrorList for the final summary.
                        intErrCount = 0
                        bolDeleted = False
                        Do
                            If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) = True Then
                                bolDeleted = True
                                Exit Do
                            End If

                            My.Application.DoEvents()
                            intErrCount = intErrCount + 1
                            If 10 = intErrCount Then
                                Exit Do
                            Else
                                My.Application.DoEvents()
                            End If
                        Loop
                        If bolDeleted = False Then
                            strErrorList = strErrorList & "・" & "インストール時に作成したショートカットファイル「" & strTmpArgv(1) & "」"
                            strErrorList = strErrorList & "が削除できませんでした。" & vbCrLf
                        End If
                    Case "COPYFILE"
                        intErrCount = 0
                        bolDeleted = False
                        Dim strFilename As String
                        strFilename = pclsFiles.GetFileInfo(strTmpArgv(1), FileSystemHelper.FileInfoItem.Name)

                        ' The shared library file is matched case-sensitively anywhere in the path
                        ' by IndexOf, and it is deleted only when IsDeleteSKLIB agrees. All other
                        ' files are deleted directly.
                        If Not strTmpArgv(1).IndexOf("sk.lib.dll") <> -1 Then
                            Do
                                If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) = True Then
                                    bolDeleted = True
                                    Exit Do
                                End If

                                My.Application.DoEvents()
                                intErrCount = intErrCount + 1
                                If 10 = intErrCount Then
                                    Exit Do
                                Else
                                    My.Application.DoEvents()
                                End If
                            Loop
                        Else
                            If IsDeleteSKLIB(strTmpArgv(1)) Then
                                Do
                                    If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) = True Then
                                        bolDeleted = True
                                        Exit Do
                                    End If

                                    My.Application.DoEvents()
                                    intErrCount = intErrCount + 1
                                    If 10 = intErrCount Then
                                        Exit Do
                                    Else
                                        My.Application.DoEvents()
                                    End If
                                Loop
                            End If
                        End If
                        ' Deleting the file whose name equals the setup file name sets
                        ' pbolUninstallFlg. That flag counts as a completed uninstall and gates
                        ' the final cleanup.
                        If bolDeleted Then
                            If LCase(psttSetup.SetupFilename) = LCase(strFilename) Then pbolUninstallFlg = True
                        Else
                            strErrorList = strErrorList & "・" & "インストール時にコピーしたファイル「" & strTmpArgv(1) & "」"
                            strErrorList = strErrorList & "が削除できませんでした。" & vbCrLf
                        End If

                    Case "OVERWRITE"
                        intErrCount = 0
                        bolDeleted = False
                        Dim strFilename As String
                        strFilename = pclsFiles.GetFileInfo(strTmpArgv(1), FileSystemHelper.FileInfoItem.Name)
                        ' Overwritten files are removed like copied ones; the Loop While form
                        ' gives the same maximum of 10 attempts.
                        If Not strTmpArgv(1).IndexOf("sk.lib.dll") <> -1 Then
                            Do
                                If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) = True Then
                                    bolDeleted = True
                                    Exit Do
                                End If

                                My.Application.DoEvents()
                                intErrCount = intErrCount + 1
                            Loop While 10 <> intErrCount
                        Else
                            If IsDeleteSKLIB(strTmpArgv(1)) Then
                                Do
                                    If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) = True Then
                                        bolDeleted = True
                                        Exit Do
                                    End If

                                    My.Application.DoEvents()
                                    intErrCount = intErrCount + 1
                                Loop While 10 <> intErrCount
                            End If
                        End If
                        If bolDeleted Then
                            If LCase(psttSetup.SetupFilename) = LCase(strFilename) Then pbolUninstallFlg = True
                        Else
                            strErrorList = strErrorList & "・" & "インストール時に上書きコピーしたファイル「" & strTmpArgv(1) & "」"
                            strErrorList = strErrorList & "が削除できませんでした。" & vbCrLf
                        End If

                    ' Files from cancelled copies are deleted with the same retries, but a failure
                    ' is not reported and does not affect pbolUninstallFlg.
                    Case "COPYCANCEL"
                        intErrCount = 0
                        bolDeleted = False
                        Dim strFilename As String
                        strFilename = pclsFiles.GetFileInfo(strTmpArgv(1), FileSystemHelper.FileInfoItem.Name)

                        If Not strTmpArgv(1).IndexOf("sk.lib.dll") <> -1 Then
                            Do
                                If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) = True Then
                                    bolDeleted = True
                                    Exit Do
                                End If

                                My.Application.DoEvents()
                                intErrCount = intErrCount + 1
                            Loop While 10 <> intErrCount
                        Else
                            If IsDeleteSKLIB(strTmpArgv(1)) Then
                                Do
                                    If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) = True Then
                                        bolDeleted = True
                                        Exit Do
                                    End If

                                    My.Application.DoEvents()
                                    intErrCount = intErrCount + 1
                                Loop While 10 <> intErrCount
                            End If
                        End If

                    Case "BACKUPFILE"

                        intErrCount = 0
                        bolDeleted = False
                        Dim bolRestore As Boolean = False
                        Dim strFilename As String

                        strFilename = pclsFiles.GetFileInfo(strTmpArgv(1), FileSystemHelper.FileInfoItem.Name)

                        ' If the copied file is still present, it is deleted (up to 10 tries) and
                        ' the logged backup beside it is then renamed back to the file's name. If
                        ' it is absent, only the Rename runs. A failed Rename is reported.
                        If pclsFiles.CheckFile(strTmpArgv(1)) Then
                            ' On success the folder and the new name are split from the logged
                            ' path, as in EndSetup, and the Rename result goes into bolRestore.
                            Do
                                If pclsFiles.DeleteFile(strTmpArgv(1), FileSystemHelper.FILEDELETEMODE.NoMessage) = True Then
                                    bolDeleted = True
                                    Dim strOrgFolder As String = Mid$(strTmpArgv(1), 1, InStrRev(strTmpArgv(1), "\") - 1)
                                    bolRestore = pclsFiles.Rename(strOrgFolder & "\" & strTmpArgv(2), Mid$(strTmpArgv(1), Len(strOrgFolder) + 2))
                                    Exit Do
                                End If
                                My.Application.DoEvents()
                                intErrCount = intErrCount + 1
                            Loop While 10 <> intErrCount

                            If bolDeleted Then
                                If LCase(psttSetup.SetupFilename) = LCase(strFilename) Then pbolUninstallFlg = True
                            Else
                                strErrorList = strErrorList & "・" & "インストール時にコピーしたファイル「" & strTmpArgv(1) & "」"
                                strErrorList = strErrorList & "が削除できませんでした。" & vbCrLf
                            End If
                            If bolRestore = False Then
                                strErrorList = strErrorList & "・" & "インストール時にバックアップしたファイル「" & strTmpArgv(2) & "」"
                                strErrorList = strErrorList & "を復元できませんでした。" & vbCrLf
                            End If
                        Else
                            Dim strOrgFolder As String = Mid$(strTmpArgv(1), 1, InStrRev(strTmpArgv(1), "\") - 1)
                            bolRestore = pclsFiles.Rename(strOrgFolder & "\" & strTmpArgv(2), Mid$(strTmpArgv(1), Len(strOrgFolder) + 2))

                            If bolRestore = False Then
                                strErrorList = strErrorList & "・" & "インストール時にバックアップしたファイル「" & strTmpArgv(2) & "」"
                                strErrorList = strErrorList & "を復元できませんでした。" & vbCrLf
                            End If
                        End If

                    Case "REMOVEREG"
                        ' Removes the key in the logged hive, then again under each matching user
                        ' profile. Example: "REMOVEREG,HKEY_CURRENT_USER,Software\X,Val" becomes,
                        ' for a profile S-1-5-21-…, hive "HKEY_USERS", section
                        ' "S-1-5-21-…\Software\X" and key "Val".
                        RemoveReg(strTmpArgv)

                        For intErrCount = 0 To strOtherSIDKeys.Length - 1
                            If strOtherSIDKeys(intErrCount) = "" Then Exit For
                            ReDim strTmpArgv2(strTmpArgv.Length)
                            strTmpArgv2(1) = "HKEY_USERS"
                            strTmpArgv2(2) = strOtherSIDKeys(intErrCount) & "\" & strTmpArgv(2)
                            If UBound(strTmpArgv2) > 2 Then strTmpArgv2(3) = strTmpArgv(3)

                            RemoveReg(strTmpArgv2)
                            strTmpArgv2 = Nothing
                        Next

                        ' RemoveRegSKLIB receives the whole list of profile SIDs once for each
                        ' REMOVEREG record.
                        RemoveRegSKLIB(strOtherSIDKeys)

                    Case "REGASM"
                        ' The installed copy of this program unregisters the assembly with
                        ' /unasmreg and is waited for. asmreg.log is deleted before the run and
                        ' polled up to 10 times afterwards, so only this run's result ends the
                        ' poll. The shared library is unregistered only when IsDeleteSKLIB agrees.
                        Dim strAsmReg As String = psttSetup.InstallPath & "\" & pstrMyFilename
                        If pclsFiles.CheckFile(strAsmReg) Then
                            If pclsFiles.CheckFile(pstrTempFolder & "\asmreg.log") Then pclsFiles.DeleteFile(pstrTempFolder & "\asmreg.log", FileSystemHelper.FILEDELETEMODE.NoMessage)
                            If Not strTmpArgv(1).IndexOf("sk.lib.dll") <> -1 Then
                                pobjMF.ShellEx(strAsmReg, " /unasmreg """ & strTmpArgv(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                intErrCount = 0
                                Do
                                    If pclsFiles.CheckFile(pstrTempFolder & "\asmreg.log") Then
                                        pclsFiles.DeleteFile(pstrTempFolder & "\asmreg.log", FileSystemHelper.FILEDELETEMODE.NoMessage)
                                        Exit Do
                                    End If
                                    My.Application.DoEvents()
                                    intErrCount = intErrCount + 1
                                Loop While 10 <> intErrCount
                            Else
                                If IsDeleteSKLIB(strTmpArgv(1)) Then
                                    pobjMF.ShellEx(strAsmReg, " /unasmreg """ & strTmpArgv(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                    intErrCount = 0
                                    Do
                                        If pclsFiles.CheckFile(pstrTempFolder & "\asmreg.log") Then
                                            pclsFiles.DeleteFile(pstrTempFolder & "\asmreg.log", FileSystemHelper.FILEDELETEMODE.NoMessage)
                                            Exit Do
                                        End If
                                        My.Application.DoEvents()
                                        intErrCount = intErrCount + 1
                                    Loop While 10 <> intErrCount
                                End If
                            End If
                        End If

                        If pbolX64Flg Then
                            ' The _x86 helper's name drops the last four characters of this
                            ' program's file name and adds "_x86.exe", e.g. "setup_s.exe" →
                            ' "setup_s_x86.exe".
                            strAsmReg = psttSetup.InstallPath & "\" & pstrMyFilename.Substring(0, pstrMyFilename.Length - 4) & "_x86.exe"
                            If pclsFiles.CheckFile(strAsmReg) Then
                                If pclsFiles.CheckFile(pstrTempFolder & "\asmreg.log") Then pclsFiles.DeleteFile(pstrTempFolder & "\asmreg.log", FileSystemHelper.FILEDELETEMODE.NoMessage)
                                If Not strTmpArgv(1).IndexOf("sk.lib.dll") <> -1 Then
                                    pobjMF.ShellEx(strAsmReg, " /unasmreg """ & strTmpArgv(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                    intErrCount = 0
                                    Do
                                        If pclsFiles.CheckFile(pstrTempFolder & "\asmreg.log") Then
                                            pclsFiles.DeleteFile(pstrTempFolder & "\asmreg.log", FileSystemHelper.FILEDELETEMODE.NoMessage)
                                            Exit Do
                                        End If
                                        My.Application.DoEvents()
                                        intErrCount = intErrCount + 1
                                    Loop While 10 <> intErrCount
                                Else
                                    If IsDeleteSKLIB(strTmpArgv(1)) Then
                                        pobjMF.ShellEx(strAsmReg, " /unasmreg """ & strTmpArgv(1) & """", MyFunction.SHEX.shexWSNormal, True, 0)
                                        intErrCount = 0
                                        Do
                                            If pclsFiles.CheckFile(pstrTempFolder & "\asmreg.log") Then
                                                pclsFiles.DeleteFile(pstrTempFolder & "\asmreg.log", FileSystemHelper.FILEDELETEMODE.NoMessage)
                                                Exit Do
                                            End If
                                            My.Application.DoEvents()
                                            intErrCount = intErrCount + 1
                                        Loop While 10 <> intErrCount
                                    End If
                                End If
                            End If
                        End If

                    Case "REGCOM"
                        Dim strRegSvr As String = "regsvr32.exe"

                        ' COM servers are unregistered silently and hidden with regsvr32 /u /s,
                        ' first by plain name and then with the SysWOW64 copy when it exists, so
                        ' the 32-bit view of the registry on 64-bit Windows is covered as well.
                        pobjMF.ShellEx(strRegSvr, " /u /s """ & strTmpArgv(1) & """", MyFunction.SHEX.shexWSHidden, True, 0)

                        Dim strWow32Folder As String = ""

                        strWow32Folder = pobjMF.GetWindowsFolder() & "\SysWOW64"
                        strRegSvr = strWow32Folder & "\regsvr32.exe"

                        If pclsFiles.CheckFile(strRegSvr) Then pobjMF.ShellEx(strRegSvr, " /u /s """ & strTmpArgv(1) & """", MyFunction.SHEX.shexWSHidden, True, 0)
                End Select
            End If
        Next

        Select Case psttSetup.AppTitle
            Case APPTITLE_FOR_HMPV

            Case APPTITLE_FOR_TKCSYNC
                Dim strStartupLink As String = ""
                ' For this title, the current user's startup link named after the title is also
                ' deleted, whether or not a record named it.
                strStartupLink = pclsSYSTEM.GetSpecialFolder(clsSystem.SpecialFolderKind.Startup, True) & "\" & psttSetup.AppTitle & ".lnk"
                If pclsFiles.CheckFile(strStartupLink) Then pclsFiles.DeleteFile(strStartupLink, FileSystemHelper.FILEDELETEMODE.NoMessage)
            Case Else
        End Select


        ' Final cleanup runs only when the main program file was deleted. It removes the log, the
        ' asmreg helpers in the temp and install folders, the installed copy of this program, the
        ' original program path from the command line and the Uninstall registry entry. The
        ' install folder goes too when it is empty.
        If pbolUninstallFlg Then
            pclsFiles.DeleteFile(pstrSetupLogFilename, FileSystemHelper.FILEDELETEMODE.NoMessage)
            pclsFiles.DeleteFile(strRunPath, FileSystemHelper.FILEDELETEMODE.NoMessage)
            pclsFiles.DeleteFile(pstrRunPath & "\asmreg.exe", FileSystemHelper.FILEDELETEMODE.NoMessage)
            pclsFiles.DeleteFile(psttSetup.InstallPath & "\asmreg.exe", FileSystemHelper.FILEDELETEMODE.NoMessage)
            pclsFiles.DeleteFile(pstrRunPath & "\asmreg32.exe", FileSystemHelper.FILEDELETEMODE.NoMessage)
            pclsFiles.DeleteFile(psttSetup.InstallPath & "\asmreg32.exe", FileSystemHelper.FILEDELETEMODE.NoMessage)
            pclsFiles.DeleteFile(psttSetup.InstallPath & "\" & pstrMyFilename, FileSystemHelper.FILEDELETEMODE.NoMessage)
            pclsFiles.DeleteFile(pstrORGSetupFilePath, FileSystemHelper.FILEDELETEMODE.NoMessage)
            DeleteUninstallReg()
            If pclsFiles.GetFileCount(psttSetup.InstallPath, FileSystemHelper.FileCountMode.All) = 0 Then
                pclsFiles.DeleteFolder(psttSetup.InstallPath)
            End If
            ' This running copy lies in the temp folder and is in use, so its deletion is
            ' scheduled for the next restart.
            pclsFiles.DeleteFileForReboot(pobjMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileName))
        End If

        Me.Enabled = True
        ' The form is hidden before the summary, so only the message boxes remain on screen.
        Me.Hide()

        strLine = ""
        strLine = strLine & "　" & psttSetup.AppTitle & " のアンインストールを実行しました。" & vbCrLf & vbCrLf

        ' Three outcomes: completed with no problems, completed with listed problems, or not
        ' completed because the main file was not removed, also with the list.
        If pbolUninstallFlg Then
            If Len(strErrorList) = 0 Then
                strLine = strLine & "　アンインストール処理は正常に完了しました。" & vbCrLf
            Else
                strLine = strLine & "　アンインストール処理は正常に完了しましたが次の問題が発生しました。" & vbCrLf & vbCrLf
                strLine = strLine & strErrorList & vbCrLf
            End If
        Else
            strLine = strLine & "　アンインストール処理は正常に完了出来ませんでした。" & vbCrLf
            strLine = strLine & "アンインストール時に次の問題が発生しました。" & vbCrLf & vbCrLf
            strLine = strLine & strErrorList & vbCrLf
        End If

        MsgBox(strLine, vbInformation, Me.Text)

        ' Two titles also tell the user that their data folder was left in place.
        Select Case psttSetup.AppTitle
            Case APPTITLE_FOR_HMREMINDER
                strLine = ""
                strLine = "　秀丸リマインダのデータフォルダは削除されずに残っています。" & vbCrLf & vbCrLf
                strLine = strLine & "　そのまま残しておいて問題ありませんが、削除する場合は手作業で削除をお願いします。" & vbCrLf
                MsgBox(strLine, vbInformation, Me.Text)
            Case APPTITLE_FOR_HMPV
                strLine = ""
                strLine = "　秀丸パブリッシャーの印刷テンプレートフォルダは削除されずに残っています。" & vbCrLf
                strLine = strLine & "　そのまま残しておいても問題ありませんが、削除する場合は"
                strLine = strLine & "手作業で削除をお願いします。" & vbCrLf
                MsgBox(strLine, vbInformation, Me.Text)
        End Select
        Me.Close()

        End

    End Sub

    ''' <summary>
    ''' Lets the user choose the print-template folder. Its last component must be Template in any
    ''' case; any other folder can be accepted with \Template appended, or the dialog opens again.
    ''' Example: "D:\Docs" becomes "D:\Docs\Template" after Yes.
    ''' </summary>
    Private Sub FolderKey2_Click(sender As Object, e As EventArgs) Handles FolderKey2.Click
        Dim strFolder As String
        Dim intPos As Integer
        Dim intRet As DialogResult
        Dim dblFree As Double

        Do
            FBD.Description = "　印刷テンプレート保存フォルダを指定してください。" & vbCrLf
            FBD.Description = FBD.Description & "　選択フォルダ名は「Template」としてください。" & vbCrLf
            strFolder = TemplateFolder.Text

            ' Same walk to the nearest existing ancestor as in FolderKey_Click, starting from the
            ' current template folder text.
            Do While pobjMF.FolderCheck(strFolder, dblFree) = False
                intPos = InStrRev(strFolder, "\")
                If intPos = 0 Then Exit Do
                strFolder = Microsoft.VisualBasic.Left(strFolder, intPos - 1)
            Loop

            FBD.SelectedPath = strFolder
            FBD.ShowNewFolderButton = True

            intRet = FBD.ShowDialog

            If intRet <> Windows.Forms.DialogResult.OK Then Exit Sub
            strFolder = FBD.SelectedPath
            intPos = InStrRev(strFolder, "\")
            strFolder = Mid$(strFolder, intPos + 1)


            ' Only the last path component is compared, ignoring case, so "TEMPLATE" is accepted
            ' as it is.
            Select Case LCase(strFolder)
                Case "template"
                    TemplateFolder.Text = FBD.SelectedPath
                    Exit Sub
                Case Else
                    If MsgBoxResult.Yes = MsgBox("　フォルダ名が「Template」では無いので" & vbCrLf & vbCrLf & "　" & FBD.SelectedPath & "\Template" & vbCrLf & vbCrLf & "に設定されますがよろしいですか？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) Then
                        TemplateFolder.Text = FBD.SelectedPath & "\Template"
                        Exit Sub
                    Else
                        ' No opens the dialog again from the start, using the unchanged text box
                        ' value.
                        Continue Do
                    End If
            End Select
            Exit Sub
        Loop

    End Sub

End Class
