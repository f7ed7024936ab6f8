Imports TorteZa

''' <summary>
''' Reading the setup definition file through inicls, as MainWin's /install start does, and the
''' $(...) placeholders its paths use.
''' </summary>
Public Class SetupIniTests
    Inherits TorteZaTestBase

    ''' <summary>
    ''' The arrays are filled from index 1, so Files(1) comes from File1 and Regs(1) from Reg1.
    ''' </summary>
    <Fact>
    Public Sub LoadSetupIniReadsTitleKeyFilesAndRegs()
        WriteSetupIni(SampleIni)

        Assert.True(MainCode.LoadSetupIni())

        Assert.Equal("サンプルツール", psttSetup.AppTitle)
        Assert.Equal("sample", psttSetup.AppKey)
        Assert.Equal("sample.exe", psttSetup.Files(1).Filename)
        Assert.Equal("readme.txt", psttSetup.Files(2).Filename)
        Assert.Equal("HKEY_CURRENT_USER", psttSetup.Regs(1).RegHKey)
        Assert.Equal("Software\Example\Sample", psttSetup.Regs(1).RegSection)
        Assert.Equal("Greeting", psttSetup.Regs(1).RegKey)
        Assert.Equal("こんにちは", psttSetup.Regs(1).RegValue)
    End Sub

    ''' <summary>
    ''' Each row changes one line of SampleIni: a Ver other than 1, an empty SetupFilename, no File1
    ''' entry, or a File1 line with two of its four fields. Any one of these must make LoadSetupIni
    ''' return False.
    ''' </summary>
    <Theory>
    <InlineData("Ver=1", "Ver=2")>
    <InlineData("SetupFilename=sample.exe", "SetupFilename=")>
    <InlineData("File1=", "Other1=")>
    <InlineData("File1=sample.exe,$(APPPATH),0,1", "File1=sample.exe,$(APPPATH)")>
    Public Sub LoadSetupIniRejects(ByVal Line As String, ByVal Replacement As String)
        WriteSetupIni(SampleIni.Replace(Line, Replacement))

        Assert.False(MainCode.LoadSetupIni())
    End Sub

    ''' <summary>
    ''' The two rows check that a trailing backslash on TuruKameDir does not double the separator,
    ''' since both must expand to "/opt/TuruKame\Macro".
    ''' </summary>
    <Theory>
    <InlineData("/opt/TuruKame")>
    <InlineData("/opt/TuruKame\")>
    Public Sub ConvMacroExpandsAppPathAndMailFolder(ByVal TuruKameDir As String)
        pstrSetupPath = "/opt/sample"
        ' ConvMacro reads the mail folder from this per-user registry value.
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Evdeza\TuruKame\Config").SetValue("TuruKameDir", TuruKameDir)

        ' $(APPPATH) is replaced by pstrSetupPath as it stands.
        Assert.Equal("/opt/sample\a.dll", MainCode.ConvMacro("$(APPPATH)\a.dll"))
        Assert.Equal("/opt/TuruKame\Macro", MainCode.ConvMacro("$(HIDEMARUMAILPATH)\Macro"))
        ' No editor uninstall entry: the mail folder is the fallback.
        Assert.Equal("/opt/TuruKame\Macro", MainCode.ConvMacro("$(HIDEMARUPATH)\Macro"))
    End Sub
End Class
