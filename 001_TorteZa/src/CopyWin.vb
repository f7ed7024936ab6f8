' Copies every file listed in psttSetup.Files from the setup's run folder into its install folder,
' then registers the copied .NET assemblies or COM components, all inside one timer tick that
' starts after the dialog has loaded. The copy pass resolves name clashes by each entry's CopyFlg,
' which may open OverWriteWin and read the choice back through the shared pintOverWriteResult. It
' then writes one log line per action through InfoLog and advances the progress bar by bytes. The
' registration pass walks the same list again, and the outcome is reported to the rest of the
' program through pbolCopyResult.
Option Explicit On 

Imports System.Runtime.InteropServices

Public Class CopyWin
    ''' <summary>
    ''' Set only by CancelKey_Click and reset at the start of the tick. It is tested only in the
    ''' registration pass, so a cancel pressed while files are copying is acted on when registration
    ''' begins.
    ''' </summary>
    Dim mbolCancelFlg As Boolean


    Private Sub CopyWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'コントロールの表示位置
        pclsCONTROL.Move(CopyFileName, pclsCONTROL.FORMMARGIN, pclsCONTROL.FORMMARGIN, -1, -1)
        ' The bar is placed one half-margin below the file-name label and spans the client width
        ' minus a margin on each side, with a height of two margins.
        pclsCONTROL.Move(PB, CopyFileName.Left, CopyFileName.Top + CopyFileName.Height + pclsCONTROL.FORMMARGIN / 2, Me.ClientRectangle.Width - pclsCONTROL.FORMMARGIN * 2, pclsCONTROL.FORMMARGIN * 2)
        ' The caption is set before the width is fixed, because its length decides how wide the
        ' button must be.
        CancelKey.Text = "キャンセル"
        CancelKey.Width = pclsCONTROL.BUTTONWIDTH
        ' The label is borrowed to measure the caption. Its width after taking the button text is
        ' used to widen the button when the text plus two margins would not fit in BUTTONWIDTH,
        ' and the label is then cleared.
        CopyFileName.Text = CancelKey.Text
        If CopyFileName.Width + pclsCONTROL.FORMMARGIN * 2 >= pclsCONTROL.BUTTONWIDTH Then

            CancelKey.Width = CopyFileName.Width + pclsCONTROL.FORMMARGIN * 2
        End If

        CopyFileName.Text = ""
        ' The button is right-aligned to the bar's right edge and sits one half-margin below it.
        pclsCONTROL.Move(CancelKey, Me.ClientRectangle.Width - (pclsCONTROL.FORMMARGIN + CancelKey.Width), PB.Top + PB.Height + pclsCONTROL.FORMMARGIN / 2, -1, pclsCONTROL.BUTTONHEIGHT)

        'フォームの高さ
        Me.Height = CancelKey.Top + CancelKey.Height + pclsCONTROL.FORMMARGIN + pclsCONTROL.FORMMARGIN / 2 + pclsCONTROL.GetFormTitleHeight()

        ' Assigning CancelButton lets the Esc key raise CancelKey_Click, which only sets the
        ' cancel flag.
        Me.CancelButton = CancelKey
        Me.Text = "ファイルのコピー"

        'フォームの表示位置
        Me.Left = MainWin.Left
        ' The dialog opens at the main window's top-left corner rather than being centred.
        Me.Top = MainWin.Top

        'コピータイマーの設定
        CopyTimer.Interval = 100
        ' The copy work is deferred to the first timer tick, so the dialog is already on screen
        ' when copying begins.
        CopyTimer.Enabled = True

    End Sub

    ''' <summary>
    ''' Runs once per dialog: the timer is switched off at entry and never re-enabled. Every exit
    ''' path closes the form. Failures found by the copy or registration calls set pbolCopyResult to
    ''' False before closing, except a failed folder creation, which closes without touching it.
    ''' Only a full run to the end sets it to True.
    ''' </summary>
    Private Sub CopyTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyTimer.Tick

        Dim InstallPathver As String
        Dim i As Integer
        Dim strMsg As String
        Dim errmsg As String
        Dim folderattr As Double
        Dim bodyfilename As String
        Dim firstpathpoint As Integer
        Dim movepathname As String
        Dim j As Integer
        Dim sizeverup As Integer
        Dim systempath As String
        Dim strAsmReg As String

        ' With Resume Next, a runtime error in any statement is skipped and execution continues.
        ' For example, if Assembly.LoadFile throws, asm stays Nothing and the Is Nothing check
        ' below reports the failure.
        On Error Resume Next

        'タイマーを停止
        CopyTimer.Enabled = False
        '次にタイマーが動作する間隔を設定
        CopyTimer.Interval = 100

        'プログレスバーの初期化
        PB.Minimum = 0
        ' The bar is scaled in bytes, so pintAllFileSize must already hold the combined size of
        ' the listed files before this tick runs.
        PB.Maximum = pintAllFileSize
        mbolCancelFlg = False

        InstallPathver = ""

        strMsg = ""
        errmsg = ""
        folderattr = 0

        bodyfilename = ""
        firstpathpoint = 0
        movepathname = ""

        sizeverup = 0

        ' Re-read for each COM entry in the registration pass, because systempath is reused there
        ' for the SysWOW64 path.
        systempath = pobjMF.GetSystemFolder

        'セットアッププログラムを自分自身のフォルダにコピー
        pclsFiles.CopyFile(pstrMyFilename, pstrRunPath, pstrSetupPath, True)

        ' The list is 1-based and ends either at MAXSETUPFILES or at the first entry with an empty
        ' Filename, so entries after a blank one are never processed.
        For i = 1 To MAXSETUPFILES

            ' Reset for every file. An existing file whose CopyFlg is not 0, 1 or 2 falls through
            ' as 0 and gets the non-overwriting copy.
            pintOverWriteResult = 0

            With psttSetup.Files(i)

                'ファイル名のチェック
                If .Filename = "" Then
                    Exit For
                End If

                CopyFileName.Text = .Filename & " のコピー中..."

                ' DoEvents repaints the label and lets the cancel button be clicked while this
                ' long handler runs on the UI thread.
                My.Application.DoEvents()

                'インストールフォルダをマクロコンバート
                InstallPathver = ConvMacro(.InstallPath)

                'インストールフォルダのチェック
                If pobjMF.FolderCheck(InstallPathver, folderattr) = False Then

                    'フォルダがない場合は作成を試みます
                    If pobjMF.FolderCreate(InstallPathver) = False Then

                        errmsg = ""
                        errmsg = "　インストールファイルの" & vbCrLf
                        errmsg = errmsg & .Filename & vbCrLf
                        errmsg = errmsg & "をインストールするフォルダ" & vbCrLf
                        errmsg = errmsg & InstallPathver & vbCrLf
                        errmsg = errmsg & "が作成できませんでした。" & vbCrLf
                        errmsg = errmsg & "　インストールを中断します。"

                        MsgBox(errmsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MainWin.Text)

                        Me.Close()
                        Exit Sub
                    End If
                    ' Logged only when the folder had to be created, so the log records folders
                    ' this setup made.
                    strMsg = "MKDIR," & InstallPathver
                    InfoLog(strMsg)

                End If

                'File copy
                If pclsFiles.CheckFile(InstallPathver & "\" & .Filename) = True Then

                    ' Applies only when a file of the same name is already in the install folder.
                    ' 0 asks the user, 1 always overwrites, and 2 overwrites only when the
                    ' installed copy is older.
                    Select Case .CopyFlg

                        Case 0
                            '上書きの確認
                            OverWriteWin.Text = "ファイルコピーの確認"

                            errmsg = ""
                            errmsg = "　コピーしようとしているファイルは、コピー先にすでに" & _
                                        "同名のファイルが存在します。" & vbCrLf
                            errmsg = errmsg & "　「上書きする」ボタンを押すと上書きコピーを行います。" & vbCrLf
                            errmsg = errmsg & "　「コピーしない」ボタンを押すとコピーせずに次のファイルの処理に移行します。" & vbCrLf
                            errmsg = errmsg & "　「バックアップ」ボタンを押すと元のファイルをバックアップしてコピーを行います。"
                            OverWriteWin.InfoLabel.Text = errmsg

                            OverWriteWin.SFilename.Text = .Filename
                            OverWriteWin.DFilename.Text = .Filename

                            errmsg = ""
                            Dim datesrc As Date
                            ' The source details come from pstrRunPath, the same folder FileCopy
                            ' reads from, so the dialog compares the two files that the copy would
                            ' actually touch.
                            datesrc = CDate(pclsFiles.GetFileInfo(pstrRunPath & "\" & .Filename, FileSystemHelper.FileInfoItem.LastWriteTime))
                            errmsg = "日付　 ： " & datesrc & vbCrLf
                            Dim ssrc As Integer
                            ssrc = CInt(pclsFiles.GetFileInfo(pstrRunPath & "\" & .Filename, FileSystemHelper.FileInfoItem.Length))
                            errmsg = errmsg & "サイズ ： " & Format(ssrc, "###,###,###,###") & "byte" & vbCrLf
                            OverWriteWin.SFileInfo.Text = errmsg

                            errmsg = ""
                            Dim datedest As Date
                            datedest = CDate(pclsFiles.GetFileInfo(InstallPathver & "\" & .Filename, FileSystemHelper.FileInfoItem.LastWriteTime))
                            errmsg = "日付　 ： " & datedest & vbCrLf
                            Dim ssdest As Integer
                            ssdest = CInt(pclsFiles.GetFileInfo(InstallPathver & "\" & .Filename, FileSystemHelper.FileInfoItem.Length))
                            errmsg = errmsg & "サイズ ： " & Format(ssdest, "###,###,###,###") & "byte" & vbCrLf
                            OverWriteWin.DFileInfo.Text = errmsg

                            ' pintOverWriteResult is cleared just before the modal dialog. After
                            ' ShowDialog returns, the Select below acts on whatever value the
                            ' dialog left there, and a value left at 0 means the non-overwriting
                            ' copy.
                            OverWriteWin.RemoveControl()

                            pintOverWriteResult = 0
                            OverWriteWin.ShowDialog()

                        Case 1
                            pintOverWriteResult = 1
                            '上書き

                        Case 2
                            '日付の新しいもの上書き
                            Dim datesrc As Date
                            Dim datedest As Date
                            datesrc = CDate(pclsFiles.GetFileInfo(pstrRunPath & "\" & .Filename, FileSystemHelper.FileInfoItem.LastWriteTime))
                            datedest = CDate(pclsFiles.GetFileInfo(InstallPathver & "\" & .Filename, FileSystemHelper.FileInfoItem.LastWriteTime))

                            ' DateDiff returns the destination time minus the source time in
                            ' seconds. Source 10:00:00 with destination 10:00:05 gives 5, so the
                            ' file is skipped as result 2. Equal times also skip, while a
                            ' destination one second older gives -1 and overwrites as result 1.
                            If DateDiff(DateInterval.Second, datesrc, datedest) >= 0 Then
                                pintOverWriteResult = 2
                            Else
                                pintOverWriteResult = 1
                            End If

                    End Select

                Else
                    pintOverWriteResult = 0
                End If

                ' 0 is a plain copy, 1 an overwrite, 2 a skip, and 3 a rename-then-copy backup.
                ' Each branch writes a log line whose first comma-separated field names the action
                ' taken.
                Select Case pintOverWriteResult

                    Case 0
                        '新規
                        If pobjMF.FileCopy(.Filename, pstrRunPath, InstallPathver, False) = False Then
                            errmsg = ""
                            errmsg = "　インストールファイルの" & vbCrLf
                            errmsg = errmsg & .Filename & vbCrLf
                            errmsg = errmsg & "を指定フォルダにコピーしようとして失敗しました。" & vbCrLf
                            MsgBox(errmsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MainWin.Text)
                            pbolCopyResult = False
                            Me.Close()
                            Exit Sub
                        End If
                        strMsg = "COPYFILE," & InstallPathver & "\" & .Filename
                        InfoLog(strMsg)

                    Case 1
                        '上書き
                        If pobjMF.FileCopy(.Filename, pstrRunPath, InstallPathver, True) = False Then
                            errmsg = ""
                            errmsg = "　インストールファイルの" & vbCrLf
                            errmsg = errmsg & .Filename & vbCrLf
                            errmsg = errmsg & "を指定フォルダにコピーしようとして失敗しました。" & vbCrLf
                            MsgBox(errmsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MainWin.Text)
                            pbolCopyResult = False
                            Me.Close()
                            Exit Sub
                        End If
                        strMsg = "OVERWRITE," & InstallPathver & "\" & .Filename
                        InfoLog(strMsg)

                    ' Nothing is copied, but the skip is still logged, and the progress step below
                    ' still counts the size of the file already installed.
                    Case 2
                        'キャンセル
                        strMsg = "COPYCANCEL," & InstallPathver & "\" & .Filename
                        InfoLog(strMsg)

                    Case 3
                        'バックアップ後コピー
                        j = 0
                        movepathname = ""

                        ' InStrRev finds the last dot, so "a.b.dll" gives the stem "a.b". A name
                        ' with no dot keeps its whole name as the stem.
                        firstpathpoint = InStrRev(.Filename, ".")
                        If firstpathpoint <> 0 Then
                            bodyfilename = Strings.Left(.Filename, firstpathpoint - 1)
                        Else
                            bodyfilename = .Filename
                        End If

                        ' Probes "stem.org", then "stem.org1", "stem.org2" and so on in the
                        ' install folder, and keeps the first name that is not taken. An existing
                        ' backup is never reused or overwritten.
                        Do
                            If j = 0 Then
                                movepathname = bodyfilename & ".org"
                                If pclsFiles.CheckFile(InstallPathver & "\" & movepathname) = False Then
                                    Exit Do
                                End If
                            Else
                                movepathname = bodyfilename & ".org" & j
                                If pclsFiles.CheckFile(InstallPathver & "\" & movepathname) = False Then
                                    Exit Do
                                End If
                            End If

                            j = j + 1
                        Loop
                        ' The existing file is moved aside under the chosen name, which frees its
                        ' original name for the non-overwriting copy below.
                        If pclsFiles.Rename(InstallPathver & "\" & .Filename, movepathname) = False Then
                            errmsg = ""
                            errmsg = "　指定ファイルのバックアップができませんでした。" & vbCrLf
                            MsgBox(errmsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MainWin.Text)
                            pbolCopyResult = False
                            Me.Close()
                            Exit Sub
                        End If
                        ' The log line carries both the original path and the backup name, so the
                        ' backup can be traced to the file it replaced.
                        strMsg = "BACKUPFILE," & InstallPathver & "\" & .Filename & "," & movepathname
                        InfoLog(strMsg)

                        If pobjMF.FileCopy(.Filename, pstrRunPath, InstallPathver, False) = False Then
                            errmsg = ""
                            errmsg = "　インストールファイルの" & vbCrLf
                            errmsg = errmsg & .Filename & vbCrLf
                            errmsg = errmsg & "を指定フォルダにコピーしようとして失敗しました。" & vbCrLf
                            MsgBox(errmsg, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MainWin.Text)
                            pbolCopyResult = False
                            Me.Close()
                            Exit Sub
                        End If
                        strMsg = "COPYFILE," & InstallPathver & "\" & .Filename
                        InfoLog(strMsg)

                End Select

                ' Progress is measured from the file now in the install folder, using FileLen. The
                ' bar therefore grows by the installed size, which for a skipped file is the old
                ' file's size.
                sizeverup = sizeverup + FileLen(InstallPathver & "\" & .Filename)
                PB.Value = sizeverup
                PB.Refresh()
                My.Application.DoEvents()

            End With
        Next

        ' Whatever the summed sizes reached, the bar is forced to full before the dialog is hidden
        ' for the registration pass.
        PB.Value = PB.Maximum
        PB.Refresh()
        My.Application.DoEvents()

        ' Hiding rather than closing keeps the handler running. From here on, status is shown in
        ' MainWin's InfoLabel.
        Me.Hide()
        MainWin.Activate()
        My.Application.DoEvents()

        '未登録のアセンブリがあればアセンブリを登録
        Dim strRegTarget As String
        strRegTarget = ""
        ' One RegistrationServices instance is shared by all the assembly registrations in this
        ' pass.
        Dim rs As New RegistrationServices
        MainWin.InfoLabel.Text = "インストールファイル情報を設定しています..."
        My.Application.DoEvents()
        For i = 1 To MAXSETUPFILES
            MainWin.InfoLabel.Text = "インストールファイル情報を設定しています(" & i & ")"
            ' Checked once per entry before that entry's work. Answering No clears the flag, so
            ' the question is asked again only if cancel is pressed a second time.
            If mbolCancelFlg = True Then
                errmsg = ""
                errmsg = errmsg & "　インストール処理が完了していません。" & vbCrLf & vbCrLf
                errmsg = errmsg & "　本当にインストール処理を途中でキャンセルしてよろしいですか？"
                Dim ret As MsgBoxResult
                ret = MsgBox(errmsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, MainWin.Text)
                If ret = MsgBoxResult.Yes Then
                    pbolCopyResult = False
                    Me.Close()
                    Exit Sub
                End If
                mbolCancelFlg = False
            End If
            With psttSetup.Files(i)
                If .Filename = "" Then
                    Exit For
                End If

                InstallPathver = ConvMacro(.InstallPath)

                ' RegFlg 1 marks a .NET assembly to register for COM, and RegFlg 2 a native COM
                ' server for regsvr32. Any other value registers nothing.
                If .RegFlg = 1 Then
                    strRegTarget = InstallPathver & "\" & .Filename
                    MainWin.InfoLabel.Text = "インストールファイル情報を設定しています(" & i & ") - " & strRegTarget
                    Dim asm As System.Reflection.Assembly = Nothing
                    asm = System.Reflection.Assembly.LoadFile(strRegTarget)
                    'アセンブリをロードできない場合の処理
                    If asm Is Nothing Then
                        MsgBox("アセンブリがロードできません。対象ファイル = " & strRegTarget, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    End If
                    'アセンブリを登録する
                    If rs.RegisterAssembly(asm, System.Runtime.InteropServices.AssemblyRegistrationFlags.SetCodeBase) = False Then
                        MsgBox("アセンブリの登録に失敗しました。対象ファイル = " & strRegTarget, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, MainWin.Text)
                        pbolCopyResult = False
                        Me.Close()
                        Exit Sub
                    End If
                    strMsg = "REGASM," & InstallPathver & "\" & .Filename
                    InfoLog(strMsg)

                    '64BitOS判定
                    If pbolX64Flg = True Then

                        '32bit判定プロセスをキックしてtempに書かせる
                        MainWin.InfoLabel.Text = "インストールファイル情報を設定しています(" & i & ") - 32bit - " & strRegTarget

                        'セットアッププログラムのフルパスを64→32に変換する
                        Dim buf1 As String
                        ' The running program's own path is taken from its CodeBase URI. Dropping
                        ' the last four characters assumes an ".exe" ending: "C:\s\setup.exe"
                        ' gives "C:\s\setup_x86.exe".
                        buf1 = New Uri(System.Reflection.Assembly.GetExecutingAssembly().CodeBase).LocalPath
                        strAsmReg = buf1.Substring(0, buf1.Length - 4) & "_x86.exe"

                        'ファイルチェック
                        If pclsFiles.CheckFile(strAsmReg) = False Then
                            ' A missing helper program skips only the 32-bit step for this entry.
                            ' The 64-bit registration and its log line have already been done.
                            GoTo NEXTJOBFRK
                        End If

                        ' The helper is passed /asmreg and the quoted path of the installed
                        ' assembly. Its completion is not judged by this call, but by the log file
                        ' polled for below.
                        pobjMF.ShellEx(strAsmReg, " /asmreg """ & InstallPathver & "\" & .Filename & """", MyFunction.SHEX.shexWSNormal, True, 10000)

                        'asmreg.logができるまで待つ
                        Dim timecnt As Integer
                        timecnt = System.Environment.TickCount
                        ' Polls the temp folder for asmreg.log and deletes it once it appears, so
                        ' the next assembly's wait cannot be satisfied by an old file. DoEvents
                        ' keeps the UI alive during the busy wait.
                        Do
                            If pclsFiles.CheckFile(pstrTempFolder & "\asmreg.log") = True Then
                                pclsFiles.DeleteFile(pstrTempFolder & "\asmreg.log", FileSystemHelper.FILEDELETEMODE.NoMessage)
                                Exit Do
                            Else
                                My.Application.DoEvents()
                                '指定秒数経過してもファイルがダメならおわり
                                If System.Environment.TickCount - timecnt > 10000 Then
                                    Dim ret As MsgBoxResult = MsgBox("32bit用のアセンブリ登録プログラムからの応答がありません。再試行するか、または無視して続行させてください。ファイル = " & strRegTarget, MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question Or MsgBoxStyle.Critical, MainWin.Text)
                                    If ret = MsgBoxResult.Ignore Then
                                        Exit Do
                                    ElseIf ret = MsgBoxResult.Abort Then
                                        pbolCopyResult = False
                                        Me.Close()
                                        Exit Sub
                                    Else
                                        timecnt = System.Environment.TickCount
                                    End If
                                End If
                            End If
                        Loop

                    End If


                ElseIf .RegFlg = 2 Then
                    '未登録のCOMコンポーネントがあればCOMコンポーネントを登録

                    strRegTarget = InstallPathver & "\" & .Filename
                    Dim buffolder As String
                    buffolder = ""
                    systempath = pobjMF.GetSystemFolder

                    '32bit用プロセス起動
                    Dim ssRegComp As String
                    ssRegComp = systempath & "\regsvr32.exe"
                    'regsvr32.exe ファイルチェック
                    If pclsFiles.CheckFile(ssRegComp) Then
                        ' /s suppresses regsvr32's message boxes, so the result is not shown or
                        ' checked here.
                        pobjMF.ShellEx(ssRegComp, " /s " & """" & strRegTarget & """", MyFunction.SHEX.shexWSHidden, True, 0)
                    End If

                    '64bit用プロセス起動
                    buffolder = pobjMF.GetWindowsFolder
                    ' The SysWOW64 copy of regsvr32 is run only if it exists. Where both folders
                    ' exist, the component is registered once by each copy.
                    systempath = buffolder & "\SysWOW64"
                    ssRegComp = systempath & "\regsvr32.exe"
                    'regsvr32.exe ファイルチェック
                    If pclsFiles.CheckFile(ssRegComp) Then
                        pobjMF.ShellEx(ssRegComp, " /s " & """" & strRegTarget & """", MyFunction.SHEX.shexWSHidden, True, 0)
                    End If


                    ' REGCOM is logged whether or not either regsvr32 run succeeded.
                    strMsg = "REGCOM," & InstallPathver & "\" & .Filename
                    InfoLog(strMsg)

                End If
' Target of the GoTo used when the 32-bit helper is missing. It continues with the next entry.
NEXTJOBFRK:
            End With
        Next

        MainWin.InfoLabel.Text = "レジストリ情報の設定を行っています..."
        My.Application.DoEvents()

        ' Reached only when every listed file has been copied or skipped and every registration
        ' step has finished without an abort.
        pbolCopyResult = True

        Me.Close()

    End Sub

    Private Sub CancelKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelKey.Click

        ' Only raises the flag. The running tick notices it at the next registration entry, during
        ' one of its DoEvents calls.
        mbolCancelFlg = True
    End Sub
End Class
