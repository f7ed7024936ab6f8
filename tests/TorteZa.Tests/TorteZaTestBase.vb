Imports TorteZa

''' <summary>
''' A fresh package folder for each test, with the setup state reset as MainWin_Load does.
''' </summary>
Public MustInherit Class TorteZaTestBase
    Implements IDisposable

    Protected Const SampleIni As String =
        "[Info]" & vbCrLf & "Ver=1" & vbCrLf &
        "[Setup]" & vbCrLf & "Title=サンプルツール" & vbCrLf & "SetupFilename=sample.exe" & vbCrLf &
        "DefaultFolder=$(APPPATH)\sample" & vbCrLf & "HidemaruAddin=0" & vbCrLf &
        "[Files]" & vbCrLf & "File1=sample.exe,$(APPPATH),0,1" & vbCrLf & "File2=readme.txt,$(APPPATH),0,0" & vbCrLf &
        "[Regs]" & vbCrLf & "Reg1=,HKEY_CURRENT_USER,Software\Example\Sample,Greeting,こんにちは,REG_SZ" & vbCrLf &
        "RemoveReg1=HKEY_CURRENT_USER,Software\Example\Sample" & vbCrLf

    Protected ReadOnly PackageFolder As String

    Protected Sub New()
        PackageFolder = Path.Combine(Path.GetTempPath(), "tz" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(PackageFolder)
        pstrRunPath = PackageFolder
        pstrSetupIniFilename = "setup.ini"
        psttSetup = New MainCode.SetupIni()
        ReDim psttSetup.Files(1000)
        ReDim psttSetup.Regs(1000)
        ReDim psttSetup.RemoveRegs(1000)
        ReDim psttSetup.MenuItem(1000)
    End Sub

    Protected Sub WriteSetupIni(ByVal Text As String)
        File.WriteAllText(Path.Combine(PackageFolder, "setup.ini"), Text, System.Text.Encoding.GetEncoding(932))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(PackageFolder, True)
    End Sub
End Class
