Imports System.Reflection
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
        ReDim psttSetup.Files(MAXSETUPFILES)
        ReDim psttSetup.Regs(MAXSETUPFILES)
        ReDim psttSetup.RemoveRegs(MAXSETUPFILES)
        ReDim psttSetup.MenuItem(MAXSETUPFILES)
    End Sub

    Protected Sub WriteSetupIni(ByVal Text As String)
        File.WriteAllText(Path.Combine(PackageFolder, "setup.ini"), Text, System.Text.Encoding.GetEncoding(932))
    End Sub

    ''' <summary>
    ''' Copies TorteZa.exe and the example files beside setup.ini, and sets the names that
    ''' MainWin_Load sets.
    ''' </summary>
    Protected Sub CopyPackage()
        Dim strExe As String = GetType(MainWin).Assembly.Location
        File.Copy(strExe, Path.Combine(PackageFolder, "TorteZa.exe"))
        For Each strName As String In {"sample.exe", "readme.txt"}
            File.Copy(Path.Combine(Path.GetDirectoryName(strExe), strName), Path.Combine(PackageFolder, strName))
        Next
        pstrMyFilename = "TorteZa.exe"
        pstrLogHead = "TorteZa"
        pstrTempFolder = Path.GetTempPath()
    End Sub

    ''' <summary>
    ''' Runs a job that ends with a message box and End on a thread of its own, and returns the
    ''' message text once the box is open. The box is left open on that background thread, so End
    ''' (which would end the test host) is never reached.
    ''' </summary>
    Protected Shared Function RunUntilMessage(ByVal Job As Action) As String
        Dim strText As String = Nothing
        Dim thr As New Threading.Thread(
            Sub()
                Dim tmr As New System.Windows.Forms.Timer With {.Interval = 50}
                AddHandler tmr.Tick,
                    Sub()
                        For Each frm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                            Dim fld = frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                            If fld IsNot Nothing AndAlso Not frm.InvokeRequired Then
                                tmr.Stop()
                                strText = fld.GetValue(frm)
                            End If
                        Next
                    End Sub
                tmr.Start()
                Job()
            End Sub) With {.IsBackground = True}
        thr.Start()
        Do While strText Is Nothing AndAlso thr.Join(50) = False
        Loop
        Return strText
    End Function

    ''' <summary>
    ''' Calls a Private event handler of a form, as a click on its button does.
    ''' </summary>
    Protected Shared Sub Click(ByVal Target As Object, ByVal Handler As String)
        Target.GetType().GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, {Nothing, EventArgs.Empty})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(PackageFolder, True)
    End Sub
End Class
