Imports System.Reflection
Imports Microsoft.Win32
Imports TorteZa

''' <summary>
''' The log replayed backwards: T7 by OkKey2_Click of the uninstall window, and the rollback of a
''' failed copy by EndSetup(2). Both restore a backed-up file and remove what the log names.
''' </summary>
Public Class UninstallTests
    Inherits TorteZaTestBase

    Private ReadOnly mstrDir As String

    Public Sub New()
        mstrDir = Path.Combine(PackageFolder, "inst")
        Directory.CreateDirectory(mstrDir)
        For Each strName As String In {"sample.exe", "readme.txt", "readme.org", "TorteZa.exe"}
            File.WriteAllText(Path.Combine(mstrDir, strName), strName)
        Next
        pstrMyFilename = "TorteZa.exe"
        pstrSetupPath = mstrDir
        pstrSetupLogFilename = mstrDir & "\TorteZa.log"
    End Sub

    Private Sub WriteLog(ByVal ParamArray Lines() As String)
        File.WriteAllText(pstrSetupLogFilename, String.Join(vbCrLf, Lines) & vbCrLf, Text.Encoding.GetEncoding(932))
    End Sub

    <Fact>
    Public Sub UninstallRemovesWhatTheLogNamesAndRestoresTheBackup()
        Dim strMenu As String = Path.Combine(PackageFolder, "menu")
        Directory.CreateDirectory(strMenu)
        File.WriteAllText(strMenu & "\Sample.lnk", "")
        Registry.CurrentUser.CreateSubKey("Software\Example\Sample").SetValue("Greeting", "hello")
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\sample").SetValue("DisplayName", "Sample")
        WriteLog("MKDIR," & mstrDir, "COPYFILE," & mstrDir & "\sample.exe", "BACKUPFILE," & mstrDir & "\readme.txt,readme.org",
                 "COPYFILE," & mstrDir & "\readme.txt", "REMOVEREG,HKEY_CURRENT_USER,Software\Example\Sample,",
                 "MKDIR," & strMenu, "MAKESICON," & strMenu & "\Sample.lnk", "APPTITLE,Sample,sample.exe")
        psttSetup.AppTitle = "Sample"
        psttSetup.SetupFilename = "sample.exe"
        psttSetup.AppKey = "sample"
        psttSetup.InstallPath = mstrDir

        Dim strMsg As String = RunUntilMessage(Sub() Click(New MainWin(), "OkKey2_Click"))

        Assert.Contains("アンインストール処理は正常に完了しました", strMsg)
        Assert.Equal({"readme.txt"}, Directory.GetFiles(mstrDir).Select(AddressOf Path.GetFileName))
        Assert.Equal("readme.org", File.ReadAllText(Path.Combine(mstrDir, "readme.txt")))
        Assert.False(Directory.Exists(strMenu))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Example\Sample"))
        Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\sample"))
    End Sub

    <Fact>
    Public Sub RollbackRemovesCopiedAndOverwrittenFilesAndRestoresTheBackup()
        WriteLog("MKDIR," & mstrDir, "OVERWRITE," & mstrDir & "\sample.exe", "BACKUPFILE," & mstrDir & "\readme.txt,readme.org",
                 "COPYFILE," & mstrDir & "\readme.txt")

        GetType(MainWin).GetMethod("EndSetup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New MainWin(), {2})

        Assert.Equal({"readme.txt"}, Directory.GetFiles(mstrDir).Select(AddressOf Path.GetFileName))
        Assert.Equal("readme.org", File.ReadAllText(Path.Combine(mstrDir, "readme.txt")))
    End Sub
End Class
