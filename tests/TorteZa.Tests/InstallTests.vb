Imports TorteZa

''' <summary>
''' OkKey_Click of the install window, with the folder and options a user would set.
''' </summary>
Public Class InstallTests
    Inherits TorteZaTestBase

    <Fact>
    Public Sub InstallCopiesLogsRegistersAndLinks()
        WriteSetupIni(SampleIni.Replace("[Files]", "Startup=サンプルツール,$(APPPATH)\sample.exe,/s," & vbCrLf & "[Files]"))
        CopyPackage()
        Assert.True(MainCode.LoadSetupIni())
        Dim strDir As String = Path.Combine(PackageFolder, "inst")

        Dim strMsg As String = RunInstall(strDir, Sub(win) win.StartupOpt.Checked = True)

        Assert.Contains("インストールは正常に完了しました", strMsg)
        Assert.True(File.Exists(Path.Combine(strDir, "sample.exe")))
        Dim strLog As String = File.ReadAllText(Path.Combine(strDir, "TorteZa.log"), Text.Encoding.GetEncoding(932))
        Assert.Contains("COPYFILE," & strDir & "\readme.txt", strLog)
        Assert.Contains("REG,HKEY_CURRENT_USER,Software\Example\Sample,Greeting,", strLog)
        Assert.Contains("APPTITLE,サンプルツール,sample.exe", strLog)
        Assert.Equal("こんにちは", Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Example\Sample").GetValue("Greeting"))
        Dim key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\sample")
        Assert.Equal(strDir & "\TorteZa.exe /u """ & strDir & "\TorteZa.log""", key.GetValue("UninstallString"))
        Dim strLink As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart", "サンプルツール.lnk")
        Assert.Contains("Arguments=/s", File.ReadAllText(strLink))
    End Sub

    <Fact>
    Public Sub InstallStopsWhenAPackageFileIsMissing()
        WriteSetupIni(SampleIni.Replace("File2=readme.txt", "File2=missing.txt"))
        CopyPackage()
        Assert.True(MainCode.LoadSetupIni())

        Dim strMsg As String = RunInstall(Path.Combine(PackageFolder, "inst"))

        Assert.Contains("missing.txt" & vbCrLf & vbCrLf & "が見つかりません。", strMsg)
        Assert.False(File.Exists(Path.Combine(PackageFolder, "inst", "sample.exe")))
    End Sub

    ''' <summary>
    ''' A desktop shortcut setting with two fields fails after the copy and the menu: the install
    ''' is rolled back from its log and says so.
    ''' </summary>
    <Fact>
    Public Sub InstallRollsBackWhenAStepAfterTheCopyFails()
        WriteSetupIni(SampleIni.Replace("[Files]", "ShortcutIcon=サンプルツール,$(APPPATH)\sample.exe" & vbCrLf & "[Files]") &
                      "[Menu]" & vbCrLf & "MenuPath=サンプルツール" & vbCrLf & "MenuItem1=サンプルツール,$(APPPATH)\sample.exe,," & vbCrLf)
        CopyPackage()
        Assert.True(MainCode.LoadSetupIni())
        Dim strDir As String = Path.Combine(PackageFolder, "inst")
        Dim strMenu As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "applications", "サンプルツール")

        Dim strMsg As String = RunInstall(strDir,
            Sub(win)
                win.MenuOpt.Checked = True
                win.ShortcutOpt.Checked = True
            End Sub)

        Assert.Contains("インストールを中断します", strMsg)
        Assert.False(File.Exists(Path.Combine(strDir, "sample.exe")))
        Assert.False(Directory.Exists(strMenu))
        Assert.Null(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\sample"))
    End Sub

    ''' <summary>
    ''' RegFlg 1: the install registers the COM classes of WScriptStub.dll and logs REGASM; the
    ''' uninstall removes them again through /unasmreg of the TorteZa.exe it put into the folder.
    ''' </summary>
    <Fact>
    Public Sub ComRegistrationOfTheInstallIsUndoneByTheUninstall()
        WriteSetupIni(SampleIni.Replace("File2=readme.txt,$(APPPATH),0,0", "File2=WScriptStub.dll,$(APPPATH),1,1"))
        CopyPackage()
        File.Copy(Path.Combine(Path.GetDirectoryName(GetType(MainWin).Assembly.Location), "WScriptStub.dll"), Path.Combine(PackageFolder, "WScriptStub.dll"))
        Assert.True(MainCode.LoadSetupIni())
        Dim strDir As String = Path.Combine(PackageFolder, "inst")

        Dim strMsg As String = RunInstall(strDir)

        Assert.Contains("インストールは正常に完了しました", strMsg)
        Assert.Contains("REGASM," & strDir & "\WScriptStub.dll", File.ReadAllText(Path.Combine(strDir, "TorteZa.log"), Text.Encoding.GetEncoding(932)))
        Assert.NotNull(Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("WScript.Shell\CLSID"))

        psttSetup.InstallPath = strDir
        strMsg = RunUntilMessage(Sub() Click(New MainWin(), "OkKey2_Click"))

        Assert.Contains("アンインストール処理は正常に完了しました", strMsg)
        Assert.Null(Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("WScript.Shell"))
    End Sub

    ''' <summary>
    ''' RegFlg 1 on a file that is no assembly, after one that is (the test library): the install
    ''' stops at that file with the code's own message.
    ''' </summary>
    <Fact>
    Public Sub InstallStopsAtARegFlgFileThatIsNoAssembly()
        Dim strLibrary As String = GetType(InstallTests).Assembly.Location
        WriteSetupIni(SampleIni.Replace("File2=readme.txt,$(APPPATH),0,0", "File2=" & Path.GetFileName(strLibrary) & ",$(APPPATH),1,1" & vbCrLf & "File3=readme.txt,$(APPPATH),1,1"))
        CopyPackage()
        File.Copy(strLibrary, Path.Combine(PackageFolder, Path.GetFileName(strLibrary)))
        Assert.True(MainCode.LoadSetupIni())
        Dim strDir As String = Path.Combine(PackageFolder, "inst")

        Dim strMsg As String = RunInstall(strDir)

        Assert.Equal("アセンブリがロードできません。対象ファイル = " & strDir & "\readme.txt", strMsg)
    End Sub

    ''' <summary>
    ''' CopyWin on a folder that already holds readme.txt (CopyFlg 0); the user picks
    ''' バックアップ in OverWriteWin.
    ''' </summary>
    <Fact>
    Public Sub CopyBacksUpAnExistingFileWhenAsked()
        WriteSetupIni(SampleIni)
        CopyPackage()
        Assert.True(MainCode.LoadSetupIni())
        pstrSetupPath = Path.Combine(PackageFolder, "inst")
        Directory.CreateDirectory(pstrSetupPath)
        File.WriteAllText(Path.Combine(pstrSetupPath, "readme.txt"), "old")
        pstrSetupLogFilename = pstrSetupPath & "\TorteZa.log"
        Dim dlg As OverWriteWin = Global.TorteZa.My.MyProject.Forms.OverWriteWin
        AddHandler dlg.Shown, Sub() dlg.BackupKey.PerformClick()

        Global.TorteZa.My.MyProject.Forms.CopyWin.ShowDialog()

        Assert.True(pbolCopyResult)
        Assert.Equal("old", File.ReadAllText(Path.Combine(pstrSetupPath, "readme.org")))
        Assert.Equal("COPYFILE," & pstrSetupPath & "\sample.exe" & vbCrLf &
                     "BACKUPFILE," & pstrSetupPath & "\readme.txt,readme.org" & vbCrLf &
                     "COPYFILE," & pstrSetupPath & "\readme.txt" & vbCrLf,
                     File.ReadAllText(pstrSetupLogFilename, Text.Encoding.GetEncoding(932)))
    End Sub

    <Fact>
    Public Sub CheckRunAppGoesOnWhenTheProductIsNotRunning()
        Assert.True(MainCode.CheckRunApp(0, MainCode.APPTITLE_FOR_HMREMINDER, "HmReminder.exe"))
    End Sub

    ''' <summary>
    ''' Clicks インストール開始 of the install window on the folder given, with the options a user
    ''' ticks, and returns the message the install ends with.
    ''' </summary>
    Private Shared Function RunInstall(ByVal Folder As String, Optional ByVal Options As Action(Of MainWin) = Nothing) As String
        Return RunUntilMessage(
            Sub()
                ' CopyWin works with the default instance, as the program does.
                Dim win As MainWin = Global.TorteZa.My.MyProject.Forms.MainWin
                win.InstallFolder.Text = Folder
                If Options IsNot Nothing Then Options(win)
                Click(win, "OkKey_Click")
            End Sub)
    End Function
End Class
