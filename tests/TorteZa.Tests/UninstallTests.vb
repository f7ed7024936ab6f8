Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports TorteZa

''' <summary>
''' The log replayed backwards: the uninstall by OkKey2_Click of the uninstall window, and the rollback of a
''' failed copy by EndSetup(2). Both restore a backed-up file and remove what the log names.
''' </summary>
Public Class UninstallTests
    Inherits TorteZaTestBase

    ''' <summary>
    ''' Install folder under PackageFolder; every path in the tests' logs lies inside it.
    ''' </summary>
    Private ReadOnly mstrDir As String

    ''' <summary>
    ''' Seeds the folder with four files whose text equals their own names, so reading a file
    ''' afterwards shows which original now sits under that name, then points the setup path, own
    ''' filename and log path at the folder.
    ''' </summary>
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

    ''' <summary>
    ''' Writes each argument as one CRLF-terminated log line in code page 932 (Shift_JIS); each line
    ''' is a comma-separated record whose first field is the action.
    ''' </summary>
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
        ' readme.txt is recorded as backed up to readme.org before being copied over, so undoing
        ' the log should leave readme.txt holding the backup's text "readme.org".
        WriteLog("MKDIR," & mstrDir, "COPYFILE," & mstrDir & "\sample.exe", "BACKUPFILE," & mstrDir & "\readme.txt,readme.org",
                 "COPYFILE," & mstrDir & "\readme.txt", "REMOVEREG,HKEY_CURRENT_USER,Software\Example\Sample,",
                 "MKDIR," & strMenu, "MAKESICON," & strMenu & "\Sample.lnk", "APPTITLE,Sample,sample.exe")
        ' These fields match the APPTITLE record and the HKLM uninstall key created above, which
        ' the uninstall is expected to delete.
        psttSetup.AppTitle = "Sample"
        psttSetup.SetupFilename = "sample.exe"
        psttSetup.AppKey = "sample"
        psttSetup.InstallPath = mstrDir

        ' OkKey2_Click is driven directly, and RunUntilMessage returns the text of the message
        ' shown when the uninstall finishes.
        Dim strMsg As String = RunUntilMessage(Sub() Click(New MainWin(), "OkKey2_Click"))

        Assert.Contains("アンインストール処理は正常に完了しました", strMsg)
        ' Of the four seeded files only readme.txt may remain; because a file remains, the folder
        ' itself must still exist.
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

        ' EndSetup is not public, so it is reached by reflection; per the class summary, argument
        ' 2 is the rollback of a failed copy, which also removes the file the OVERWRITE record
        ' names.
        GetType(MainWin).GetMethod("EndSetup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(New MainWin(), {2})

        Assert.Equal({"readme.txt"}, Directory.GetFiles(mstrDir).Select(AddressOf Path.GetFileName))
        Assert.Equal("readme.org", File.ReadAllText(Path.Combine(mstrDir, "readme.txt")))
    End Sub

    ''' <summary>
    ''' The uninstall of 秀丸リマインダ as a user runs it: the UninstallString starts the TorteZa.exe in the
    ''' install folder, which has no config or Win32 stand-in beside it, and the uninstall button
    ''' of the window it opens is clicked, on an X display of the test's own.
    ''' </summary>
    <Fact>
    Public Sub HmReminderUninstallsFromTheCopyInItsFolder()
        ' Overwrites the seeded TorteZa.exe with the built assembly under test, so the uninstall
        ' runs from the copy in the install folder.
        File.Copy(GetType(MainWin).Assembly.Location, Path.Combine(mstrDir, "TorteZa.exe"), True)
        File.WriteAllText(Path.Combine(mstrDir, "HmReminder.exe"), "")
        WriteLog("MKDIR," & mstrDir, "COPYFILE," & mstrDir & "\HmReminder.exe", "COPYFILE," & mstrDir & "\sample.exe", "COPYFILE," & mstrDir & "\readme.txt",
                 "COPYFILE," & mstrDir & "\readme.org", "APPTITLE," & MainCode.APPTITLE_FOR_HMREMINDER & ",HmReminder.exe")

        ' With -displayfd 1, Xvfb picks a free display number and prints it on stdout, which the
        ' next line reads to build the DISPLAY value.
        Dim psiXvfb As New ProcessStartInfo("Xvfb", "-displayfd 1 -screen 0 1024x768x24") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using xvfb As Process = Process.Start(psiXvfb)
            Dim strDisplay As String = ":" & xvfb.StandardOutput.ReadLine()
            Try
                ' The /u switch with the log path starts the uninstall mode; the test then waits
                ' for this process to exit before polling for the window.
                Dim psiUninstall As New ProcessStartInfo("mono", """" & mstrDir & "\TorteZa.exe"" /u """ & pstrSetupLogFilename & """") With {.UseShellExecute = False}
                psiUninstall.EnvironmentVariables("DISPLAY") = strDisplay
                Process.Start(psiUninstall).WaitForExit()
                Dim intStart As Integer = Environment.TickCount
                Dim mtcButton As Match
                Do
                    ' Fails the test if the window's button has not appeared within 60 seconds of
                    ' intStart.
                    Assert.True(Environment.TickCount - intStart < 60000, "no uninstall window")
                    Threading.Thread.Sleep(500)
                    ' The button "アンインストールの実行(&U)": its size, then its place on the screen.
                    mtcButton = Regex.Match(RunOnDisplay(strDisplay, "xwininfo", "-root -tree"), "\(&U\)"": \(\)\s+(\d+)x(\d+)\S+\s+\+(\d+)\+(\d+)")
                Loop Until mtcButton.Success
                Threading.Thread.Sleep(1000)
                ' Clicks the button's centre: offset plus half the size, so a 120x30 button at
                ' +400+300 is clicked at 460,315.
                RunOnDisplay(strDisplay, "xdotool", String.Format("mousemove {0} {1} click 1", CInt(mtcButton.Groups(3).Value) + CInt(mtcButton.Groups(1).Value) \ 2,
                                                                   CInt(mtcButton.Groups(4).Value) + CInt(mtcButton.Groups(2).Value) \ 2))
                ' Polls until the uninstall deletes the whole folder, sharing the same 60-second
                ' budget counted from intStart.
                Do While Directory.Exists(mstrDir) AndAlso Environment.TickCount - intStart < 60000
                    Threading.Thread.Sleep(200)
                Loop
            Finally
                ' Runs in Finally so Xvfb is stopped even when an assertion above fails.
                xvfb.Kill()
            End Try
        End Using

        Assert.False(Directory.Exists(mstrDir))
    End Sub

    ''' <summary>
    ''' Runs an X client on the given display and returns its stdout, read fully before WaitForExit
    ''' so a filled pipe cannot block the child.
    ''' </summary>
    Private Shared Function RunOnDisplay(ByVal Display As String, ByVal Program As String, ByVal Args As String) As String
        Dim psi As New ProcessStartInfo(Program, Args) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("DISPLAY") = Display
        Using p As Process = Process.Start(psi)
            Dim strOut As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return strOut
        End Using
    End Function
End Class
