Imports TorteZa

''' <summary>
''' Reading the setup definition file through inicls, as MainWin's /install start does.
''' </summary>
Public Class SetupIniTests
    Inherits TorteZaTestBase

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
End Class
