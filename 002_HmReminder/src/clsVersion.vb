''' <summary>
''' Holds public settings that a caller fills in, and shows an OK/Cancel notice before opening a
''' version-check web page. On OK, CheckNewVersion builds a query from SoftwareNowVersion and
''' SoftwareBetaFlg and hands the URL to ShellEx, which starts it through Process.Start without
''' waiting. Cancel and any other dialog result are mapped to CHECKRET values. CheckProperty and
''' CheckFile validate the paths and fields, requiring the script and help files to exist and the
''' version to be at most five characters long.
''' </summary>
Public Class clsVersion

    ''' <summary>
    ''' CheckNewVersionの戻り値
    ''' </summary>
    Public Enum CHECKRET
        ''' <summary>
        ''' These values are returned through an Integer by CheckNewVersion.
        ''' </summary>
        checkError = 0              '失敗
        checkNewVersionExists = 1   '更新
        continuation = 2            'キャンセル
    End Enum

    '''<summary>
    ''' スクリプトのパス
    ''' </summary>
    Public VersionCheckScriptPath As String = ""

    ''' <summary>
    ''' ソフトウェア名称
    ''' </summary>
    Public SoftwareTitle As String = ""

    ''' <summary>
    ''' ソフトウェアバージョン
    ''' </summary>
    Public SoftwareNowVersion As String = ""

    ''' <summary>
    ''' ソフトウェアのダウンロードＵＲＬ
    ''' </summary>
    Public SoftwareDownloadURL As String = ""

    ''' <summary>
    ''' ソフトウェアのヘルプのパス
    ''' </summary>
    Public SoftwareHelpFilePath As String = ""

    ''' <summary>
    ''' ソフトウェアのヘルプのトピック
    ''' </summary>
    Public SoftwareHelpTopic As String = ""

    ''' <summary>
    ''' ベータ開示フラグ
    ''' </summary>
    Public SoftwareBetaFlg As Boolean = False

    ''' <summary>
    ''' スクリプト実行のモード
    ''' </summary>
    Public ScriptRunMode As Boolean = False

    ''' <summary>
    ''' The notice text shown in the OK/Cancel box before the browser is opened.
    ''' </summary>
    Private Const MESSAGE As String = "最新バージョンの確認のために、" & vbCrLf & _
                                      "https://www.software.example" & vbCrLf & _
                                      "配下のURLをWebブラウザで開きます。"

    ''' <summary>
    ''' 更新確認メッセージを表示する
    ''' </summary>
    ''' <returns>0：失敗、1：更新、2：キャンセル</returns>
    Public Function CheckNewVersion() As Integer

        Dim strCLine As String = ""
        Dim eResult As DialogResult = Windows.Forms.DialogResult.OK

        strCLine = """" & SoftwareTitle & """" & " """ & _
                          SoftwareNowVersion & """" & " """ & _
                          SoftwareDownloadURL & """"

        If SoftwareBetaFlg = True Then
            strCLine = strCLine & " """ & "True" & """"
        Else
            If ScriptRunMode = True Then
                strCLine = strCLine & " """""
            End If
        End If

        If ScriptRunMode = True Then
            strCLine = strCLine & " """ & "True" & """"
        End If

        ' No owner window is passed, and the OK button is the default.
        eResult = MessageBox.Show(MESSAGE, _
                                  SoftwareTitle, _
                                  MessageBoxButtons.OKCancel, _
                                  MessageBoxIcon.Information, _
                                  MessageBoxDefaultButton.Button1, _
                                  CType(0, MessageBoxOptions))

        Select Case eResult

            Case DialogResult.OK

                ' Foreground focus is moved to the desktop handle from pclsSYS before the page is
                ' opened.
                SetForegroundWindow(pclsSYS.GetDesktopHandle)

                ' ver= takes SoftwareNowVersion without encoding, and beta= takes the lowercase
                ' word true or false from SoftwareBetaFlg.
                strCLine = "https://www.software.example/software/hmvc.html?" & _
                           "appcode=hmrem&ver=" & SoftwareNowVersion & "&beta="
                If SoftwareBetaFlg = True Then
                    strCLine = strCLine & "true"
                Else
                    strCLine = strCLine & "false"
                End If

                ' The PID returned by ShellEx is ignored, so checkNewVersionExists is returned
                ' even if the start fails and ShellEx gives 0.
                ShellEx(strCLine, "", SHEX.shexWSNormal, False, 0)
                Return CHECKRET.checkNewVersionExists

            Case DialogResult.Cancel
                SetForegroundWindow(pclsSYS.GetDesktopHandle)
                Return CHECKRET.continuation

            ' Any result other than OK or Cancel is reported as checkError.
            Case Else
                Return CHECKRET.checkError

        End Select

    End Function

    ''' <summary>
    ''' パラメーターが正しく登録されているか確認する
    ''' </summary>
    Private Function CheckProperty() As Boolean

        ' Every check must pass: the script path and help path must be set and the files must
        ' exist, the title must be set, and the version must be 1 to 5 characters long. For
        ' example, "1.234" passes and "1.2345" fails.
        If VersionCheckScriptPath = "" Then
            Return False
        End If

        If CheckFile(VersionCheckScriptPath) = False Then
            Return False
        End If

        If SoftwareTitle = "" Then
            Return False
        End If

        If SoftwareNowVersion = "" Then
            Return False
        Else
            If Len(SoftwareNowVersion) > 5 Then
                Return False
            End If
        End If

        If SoftwareHelpFilePath = "" Then
            Return False
        End If

        If CheckFile(SoftwareHelpFilePath) = False Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' ファイル存在チェック
    ''' </summary>
    ''' <param name="Filename">ファイル名称</param>
    ''' <returns>True:ファイルは存在する、False：ファイルは存在しない</returns>
    Private Function CheckFile(ByVal Filename As String) As Boolean

        ' Resume Next keeps a FileExists exception from reaching the caller.
        On Error Resume Next

        If My.Computer.FileSystem.FileExists(Filename) = True Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Hmﾊﾞｰｼﾞｮﾝチェック用のマクロを実行する
    ''' </summary>
    ''' <param name="Filename">実行するマクロのファイル名称</param>
    ''' <param name="CLine">マクロに渡すコマンドライン</param>
    ''' <param name="WaitFlg">処理が終了を待つフラグ</param>
    ''' <param name="WaitTime">マクロの終了待ち時間</param>
    ''' <returns>0:ファイルが存在しない｜ｴﾗｰ発生 / 0以外：起動したPID</returns>
    Private Function ShellEx(ByVal Filename As String, ByVal CLine As String, ByVal WindowStyle As SHEX, ByVal WaitFlg As Boolean, ByVal WaitTime As Integer) As Integer

        ' ps refers to the StartInfo of objProcess, so the settings made through ps are the ones
        ' Process.Start uses. Process.Start returns Nothing when no new process is started.
        Dim objProcess As System.Diagnostics.Process = New System.Diagnostics.Process()
        Dim ps As System.Diagnostics.ProcessStartInfo = objProcess.StartInfo
        ' A failed start (no program for the URL) gives 0, as the summary says.
        On Error GoTo ERR_SHELL

        ps.FileName = Filename
        ps.Arguments = CLine
        ps.CreateNoWindow = False
        ps.ErrorDialog = True
        ps.WindowStyle = CType(WindowStyle, System.Diagnostics.ProcessWindowStyle)
        objProcess = System.Diagnostics.Process.Start(objProcess.StartInfo)

        If objProcess Is Nothing Then
            Return 0
        End If

        ' When waiting is requested, a WaitTime of 0 waits without limit; any other value is a
        ' wait in milliseconds.
        If WaitFlg = True Then

            If WaitTime = 0 Then
                objProcess.WaitForExit()
            Else
                objProcess.WaitForExit(WaitTime)
            End If

        End If

        ' The PID is read before Dispose so that it can still be returned.
        ShellEx = objProcess.Id
        objProcess.Dispose()
        Exit Function
ERR_SHELL:
        Return 0
    End Function

    ''' <summary>
    '''  ShellEx関数用パラメーター定数
    ''' </summary>
    Private Enum SHEX
        ''' <summary>
        ''' The values are cast directly to ProcessWindowStyle, whose Normal, Hidden, Minimized and
        ''' Maximized are also 0 to 3.
        ''' </summary>
        shexWSNormal = 0
        shexWSHidden = 1
        shexWSMinimized = 2
        shexWSMaximized = 3
    End Enum

End Class
