Imports HmReminder

''' <summary>
''' A fresh machine for each test: the mail client stand-in installed as its setup would (exe,
''' HomeDir with account acc1, HKCU Config values), the data folder in the registry, and an
''' optional hmreminder.ini; then Main runs as MainWin's Load does.
''' </summary>
Public MustInherit Class HmReminderTestBase
    Implements IDisposable

    ''' <summary>
    ''' Two reminders in the future; the weekly one is suspended.
    ''' </summary>
    Protected Const TwoReminders As String =
        "[List]" & vbCrLf &
        "20250107090000=""acc1,boss@example.com,週報,1,2,2/0 9:0,2099/01/05 09:00:00,1,0,0""" & vbCrLf &
        "20250107100000=""acc1,team@example.com,月次請求,2,3,15/0/1 10:30,2099/01/15 10:30:00,0,1,2""" & vbCrLf &
        "[BodyFileList]" & vbCrLf &
        "20250107100000=""<data>\20250107100000.TXT""" & vbCrLf &
        "[RemState]" & vbCrLf &
        "20250107090000=1" & vbCrLf &
        "[RemRunDate]" & vbCrLf &
        "20250107100000=2098/12/13" & vbCrLf

    Protected ReadOnly BaseFolder As String
    Protected ReadOnly DataFolder As String

    Protected Sub New()
        Dim strConfig As String = "Software\Evdeza\TuruKame\Config"

        BaseFolder = Path.Combine(Path.GetTempPath(), "hmr" & Guid.NewGuid().ToString("N"))
        DataFolder = Path.Combine(BaseFolder, "data")
        Directory.CreateDirectory(Path.Combine(BaseFolder, "Program"))
        Directory.CreateDirectory(Path.Combine(BaseFolder, "Home", "acc1", "受信"))
        Directory.CreateDirectory(DataFolder)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TuruKame.exe"), Path.Combine(BaseFolder, "Program", "TuruKame.exe"))
        File.WriteAllText(Path.Combine(BaseFolder, "Home", "acc1", "account.bin"), "Name=acc1" & vbCrLf)
        ' The key is closed after use so the mail client stand-in reads these values and its
        ' LastError is read back fresh (Mono keeps an open key's values as first read).
        Using objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(strConfig)
            objKey.SetValue("TuruKameDir", Path.Combine(BaseFolder, "Program"))
            objKey.SetValue("HomeDir", Path.Combine(BaseFolder, "Home"))
            objKey.SetValue("DefaultUser", "acc1")
        End Using
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\Evdeza\HmReminder\Conf", "DataFolder", DataFolder)
    End Sub

    ''' <summary>
    ''' Writes hmreminder.ini (Shift-JIS, "&lt;data&gt;" standing for the data folder) with the body file
    ''' it names, and runs Main.
    ''' </summary>
    Protected Sub StartWith(ByVal IniText As String)
        If IniText <> "" Then
            File.WriteAllText(Path.Combine(DataFolder, "hmreminder.ini"), IniText.Replace("<data>", DataFolder), Text.Encoding.GetEncoding(932))
            File.WriteAllText(Path.Combine(DataFolder, "20250107100000.TXT"), "請求書", Text.Encoding.GetEncoding(932))
        End If
        basMainCode.Main()
    End Sub

    Protected Function ReadIni() As String
        Return File.ReadAllText(Path.Combine(DataFolder, "hmreminder.ini"), Text.Encoding.GetEncoding(932))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        With HmReminder.My.MyProject.Forms
            .frmRemListWin = Nothing
            .frmRemWin = Nothing
            .frmEditWin = Nothing
        End With
        Directory.Delete(BaseFolder, True)
    End Sub
End Class
