Imports Microsoft.Win32
Imports TorteZa

''' <summary>
''' Jobs started by a switch on TorteZa's command line, run as their own process.
''' </summary>
Public Class CommandLineTests
    Inherits TorteZaTestBase

    ''' <summary>
    ''' Builds the command line as the assembly path followed by each argument, every one wrapped in
    ''' double quotes, so an argument holding spaces or commas reaches TorteZa as one switch value.
    ''' If the process has not exited within 60 seconds, the test fails, and leaving the Using block
    ''' does not kill it.
    ''' </summary>
    Private Shared Sub RunTorteZa(ByVal ParamArray Args() As String)
        Dim psi As New ProcessStartInfo("mono", """" & GetType(MainWin).Assembly.Location & """ """ & String.Join(""" """, Args) & """")
        psi.UseShellExecute = False
        Using p As Process = Process.Start(psi)
            Assert.True(p.WaitForExit(60000))
        End Using
    End Sub

    ''' <summary>
    ''' /asmreg registers the COM classes of an assembly (here TorteZa.exe's own) in HKCR,
    ''' /unasmreg removes them; a file that is no assembly gets the code's own failure line.
    ''' </summary>
    <Fact>
    Public Sub AsmRegRegistersAndUnregistersTheComClasses()
        ' The assertions after each run expect this file to hold only the latest result, so each
        ' run must replace its content rather than append to it.
        Dim strLog As String = Path.Combine(Path.GetTempPath(), "asmreg.log")
        Dim strExe As String = GetType(MainWin).Assembly.Location

        RunTorteZa("/asmreg", strExe)

        ' The result is written as RESULT:reason. Success leaves the reason empty, while the
        ' failure at the end gives "FALSE:NOT ASMLOAD".
        Assert.Equal("TRUE:", File.ReadAllText(strLog))
        ' The ProgID key's default value gives the CLSID, and under that CLSID the InprocServer32
        ' key must name the class and point to the exe as a file URI.
        Dim strClsid As String = Registry.ClassesRoot.OpenSubKey("TorteZa.MainWin\CLSID").GetValue("")
        Dim key As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\" & strClsid & "\InprocServer32")
        Assert.Equal("TorteZa.MainWin", key.GetValue("Class"))
        Assert.Equal(New Uri(strExe).AbsoluteUri, key.GetValue("CodeBase"))

        RunTorteZa("/unasmreg", strExe)

        Assert.Equal("TRUE:", File.ReadAllText(strLog))
        ' Unregistering must remove the whole CLSID and ProgID keys, not just their values.
        Assert.Null(Registry.ClassesRoot.OpenSubKey("CLSID\" & strClsid))
        Assert.Null(Registry.ClassesRoot.OpenSubKey("TorteZa.MainWin"))

        ' readme.txt beside the exe is a file that exists but is no assembly.
        RunTorteZa("/asmreg", Path.Combine(Path.GetDirectoryName(strExe), "readme.txt"))

        Assert.Equal("FALSE:NOT ASMLOAD", File.ReadAllText(strLog))
    End Sub

    ''' <summary>
    ''' /swsave stores the password; SetSWCode, which /swcode runs, writes it back;
    ''' ClearSWData, which the uninstall runs, removes the file and both values.
    ''' </summary>
    <Fact>
    Public Sub SavedPasswordRepairsTheRegistryValuesAndTheUninstallClearsThem()
        ' Finally deletes this file even when an assertion fails, and File.Delete does not throw
        ' if the file is already gone.
        Dim strDat As String = pclsSYSTEM.GetSpecialFolder(clsSystem.SpecialFolderKind.SystemFolder, True) & "\HEInst.pdb"
        Try
            RunTorteZa("/swsave", MainCode.APPTITLE_FOR_HMNETEX, "pa55word")
            Assert.True(File.Exists(strDat))

            ' SetSWCode runs in the test's own process and reads the file that the child process
            ' wrote.
            MainCode.SetSWCode(MainCode.APPTITLE_FOR_HMNETEX)

            Dim strCode As String = Registry.CurrentUser.OpenSubKey("Software\Evdeza\hmnetex\Config").GetValue("UninstallKey")
            ' The value is stored encoded, and decoding it must give back the plain password.
            Assert.Equal("pa55word", pclsSYSTEM.ConvPassword2(strCode, clsSystem.PasswordCipherMode.DECODE))
            Assert.Equal(strCode, Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\hmnetex").GetValue("UninstallKey"))

            MainCode.ClearSWData(MainCode.APPTITLE_FOR_HMNETEX)

            Assert.False(File.Exists(strDat))
            ' OpenSubKey must still find both keys, or GetValue would be called on Nothing, so
            ' ClearSWData has to remove only the values.
            Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Evdeza\hmnetex\Config").GetValue("UninstallKey"))
            Assert.Null(Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\hmnetex").GetValue("UninstallKey"))
        Finally
            File.Delete(strDat)
        End Try
    End Sub

    <Fact>
    Public Sub StartupWritesTheShortcutAndItsLog()
        RunTorteZa("/startup", "Sample Tool,/opt/sample\sample.exe,/s,")

        Dim strLink As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart", "Sample Tool.lnk")
        ' The link is a plain text file of Key=value lines, and here IconLocation and Hotkey stay
        ' empty.
        Assert.Equal({"TargetPath=/opt/sample\sample.exe", "Arguments=/s", "IconLocation=", "Hotkey="}, File.ReadAllLines(strLink))
        ' startup.log beside the assembly holds the link path, joined to its folder with a
        ' backslash.
        Assert.Equal(Path.GetDirectoryName(strLink) & "\Sample Tool.lnk", File.ReadAllText(Path.Combine(Path.GetDirectoryName(GetType(MainWin).Assembly.Location), "startup.log")))
    End Sub
End Class
