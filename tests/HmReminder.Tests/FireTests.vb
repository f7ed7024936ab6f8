Imports HmReminder

''' <summary>
''' MainWin's RemTimer tick hands the due reminders to the mail client stand-in, and the
''' routines it rests on (MakeNextRunDate, CheckSkip, CheckRunDate, the retry count).
''' </summary>
Public Class FireTests
    Inherits HmReminderTestBase

    ''' <summary>
    ''' A due time: the last whole minute.
    ''' </summary>
    Private ReadOnly mdateDue As Date = Now.Date.AddHours(Now.Hour).AddMinutes(Now.Minute - 1)

    ''' <summary>
    ''' Starts the program on a data file with [Conf] Conf and one reminder "R1" (List: its [List]
    ''' value with &lt;due&gt; for the due time), whose body file holds "本文です。".
    ''' </summary>
    Private Sub StartWithReminder(ByVal Conf As String, ByVal List As String, Optional ByVal Attach As String = "")
        ' The body is written in Shift-JIS (code page 932). The client reads a body as UTF-8 only
        ' when it decodes without error, and as code page 932 otherwise, so the mail must end in
        ' "本文です。" in either case.
        Dim strBody As String = Path.Combine(DataFolder, "R1.TXT")

        File.WriteAllText(strBody, "本文です。", Text.Encoding.GetEncoding(932))
        ' Conf must end in vbCrLf, or its last line runs into "[List]". Each "<due>" in List
        ' becomes the due time as yyyy/MM/dd HH:mm:ss, which is the form the next-run checks below
        ' search for.
        StartWith("[Conf]" & vbCrLf & Conf & "[List]" & vbCrLf &
                  "R1=""" & List.Replace("<due>", mdateDue.ToString("yyyy/MM/dd HH:mm:ss")) & """" & vbCrLf &
                  "[BodyFileList]" & vbCrLf & "R1=""" & strBody & """" & vbCrLf &
                  "[AttachFileList]" & vbCrLf & "R1=""" & Attach & """" & vbCrLf)
    End Sub

    ''' <summary>
    ''' One tick of MainWin's RemTimer.
    ''' </summary>
    Private Sub Tick()
        Using objWin As New MainWin
            ' OnTick is protected, so it is called through reflection. RemTimer's Tick handlers
            ' then run at once, with no message loop and no wait for the interval, and the window
            ' is disposed when they return.
            GetType(Windows.Forms.Timer).GetMethod("OnTick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(objWin.RemTimer, {EventArgs.Empty})
        End Using
    End Sub

    Private Function Mails(ByVal Folder As String) As String()
        ' The client writes one file per mail under <HomeDir>\<account>\<folder>, and the base
        ' class sets HomeDir to BaseFolder\Home. The folder appears only with the first mail, so a
        ' missing folder means no mail.
        Dim strFolder As String = Path.Combine(BaseFolder, "Home", "acc1", Folder)
        If Not Directory.Exists(strFolder) Then Return {}
        Return Directory.GetFiles(strFolder).Select(Function(f) File.ReadAllText(f)).ToArray()
    End Function

    ''' <summary>
    ''' Run type 1 must land in the client's send folder 送信済み, and types 2 and 3 in 未送信, where save
    ''' and edit write. NextDays is the step to the next run; "" means the entry must be gone from
    ''' the file.
    ''' </summary>
    <Theory>
    <InlineData("1", "1", "送信済み", "")>
    <InlineData("2", "2", "未送信", "7")>
    <InlineData("3", "5", "未送信", "1")>
    Public Sub TickRunsEachRunTypeThroughTheMailClient(ByVal RunType As String, ByVal DateType As String, ByVal Folder As String, ByVal NextDays As String)
        Dim strAttach As String = Path.Combine(DataFolder, "report.csv")
        ' The schedule text depends on the date type: 1 takes a full date, 2 a weekday and a time,
        ' 5 a time only; 3 and 4 are used by no row. Weekday counts Sunday as 1, so 9:05 on a
        ' Wednesday gives "4/0 9:5".
        Dim strSchedule As String = Choose(CInt(DateType), mdateDue.ToString("yyyy/M/d H:m"), Weekday(mdateDue) & "/0 " & mdateDue.ToString("H:m"), "", "", mdateDue.ToString("H:m"))

        File.WriteAllText(strAttach, "1,2")
        ' After the next-run field come 0,1,0, and their single 1 is what the mail's "Wrap: 1"
        ' line is checked against.
        StartWithReminder("", "acc1,boss@example.com,週報," & RunType & "," & DateType & "," & strSchedule & ",<due>,0,1,0", strAttach)

        Tick()

        ' Single also requires exactly one mail. The Date line holds the client's clock, so only
        ' the text before it is compared.
        Assert.StartsWith("To: boss@example.com" & vbCrLf & "Subject: 週報" & vbCrLf & "Date: ", Mails(Folder).Single())
        Assert.EndsWith("Attachments: report.csv" & vbCrLf & "Wrap: 1" & vbCrLf & vbCrLf & "本文です。", Mails(Folder)(0))
        If NextDays = "" Then
            Assert.DoesNotContain("R1=", ReadIni())
        Else
            ' The commas pin the match to a whole field, so weekly must move the next run by
            ' exactly 7 days and daily by exactly 1.
            Assert.Contains("," & mdateDue.AddDays(CInt(NextDays)).ToString("yyyy/MM/dd HH:mm:ss") & ",", ReadIni())
        End If
        ' The log path is joined with backslashes; turning them into slashes lets File open it
        ' where "/" separates folders.
        Assert.Contains("リマインダを実行しました。", File.ReadAllText(pstrLogFilename.Replace("\", "/")))
    End Sub

    <Fact>
    Public Sub TickSkipsOverdueReminderOrSavesItUnsent()
        Dim strLine As String = "acc1,boss@example.com,週報,1,5," & mdateDue.ToString("H:m") & ",<due>,0,0,0"

        ' strLine already holds the date, so StartWithReminder finds no "<due>" left to replace.
        ' The due time is 30 to 31 minutes past.
        StartWithReminder("SkipOpt=1" & vbCrLf & "Minute=10" & vbCrLf, strLine.Replace("<due>", mdateDue.AddMinutes(-30).ToString("yyyy/MM/dd HH:mm:ss")))

        ' These two checks place the Minute=10 limit: 15 minutes overdue is skipped and 5 minutes
        ' is not.
        Assert.True(CheckSkip(Now.AddMinutes(-15)))
        Assert.False(CheckSkip(Now.AddMinutes(-5)))
        Tick()
        Assert.Empty(Mails("送信済み"))
        ' Skipped means not sent, yet the daily reminder's next run still advances one day from
        ' its old due time.
        Assert.Contains("," & mdateDue.AddMinutes(-30).AddDays(1).ToString("yyyy/MM/dd HH:mm:ss") & ",", ReadIni())

        ' Main runs again on a rewritten file. With SkipUnsentMail=1 the same overdue reminder
        ' goes into 未送信 instead of being dropped.
        StartWithReminder("SkipOpt=1" & vbCrLf & "SkipUnsentMail=1" & vbCrLf, strLine.Replace("<due>", mdateDue.AddMinutes(-30).ToString("yyyy/MM/dd HH:mm:ss")))
        Tick()
        Assert.Empty(Mails("送信済み"))
        Assert.Single(Mails("未送信"))
    End Sub

    <Fact>
    Public Sub TickRunsNothingOutsideTheRunWindow()
        Dim dateStart As Date = Now.AddHours(2)
        Dim dateEnd As Date = Now.AddHours(3)

        StartWithReminder("RunDateOpt=1" & vbCrLf & "RunDateStart=" & dateStart.ToString("H:m") & vbCrLf & "RunDateEnd=" & dateEnd.ToString("H:m") & vbCrLf,
                          "acc1,boss@example.com,週報,1,1,x,<due>,0,0,0")

        ' The window opens two hours ahead, so the current time falls outside it and the tick must
        ' leave R1 untouched.
        Assert.False(CheckRunDate(Now))
        Assert.True(CheckRunDate(dateStart.AddMinutes(30)))
        Tick()
        Assert.Empty(Mails("送信済み"))
        Assert.Contains("R1=", ReadIni())

        ' A window over midnight, 22:00 to 6:00, holds 23:00 and 3:00 but not 12:00.
        psttEnvInfo.RunDateStartH = 22
        psttEnvInfo.RunDateEndH = 6
        psttEnvInfo.RunDateStartN = 0
        psttEnvInfo.RunDateEndN = 0
        ' These literals carry Date's default day, so only the time of day decides.
        Assert.True(CheckRunDate(#11:00:00 PM#))
        Assert.True(CheckRunDate(#3:00:00 AM#))
        Assert.False(CheckRunDate(#12:00:00 PM#))
    End Sub

    <Fact>
    Public Sub TickLogsClientErrorAndCountsRetries()
        StartWithReminder("", "nobody,boss@example.com,週報,1,5," & mdateDue.ToString("H:m") & ",<due>,0,0,0")
        ' Account nobody has no folder under HomeDir, so every call fails and the client stores
        ' its message as LastError. The log must then hold that message once per tick.
        psttEnvInfo.RetryTimeOpt = 0

        Tick()
        Tick()

        ' Both ticks reached the client with RetryTimeOpt at 0, so two failures are counted.
        Assert.Equal(2, GetRetryCount("R1"))
        Assert.True(CheckRetry("R1"))
        ' Splitting by the message leaves one piece more than there are matches: a log holding it
        ' twice splits into 3.
        Assert.Equal(2, Split(File.ReadAllText(pstrLogFilename.Replace("\", "/")), "アカウント「nobody」が見つかりません。").Length - 1)
        ' A failed run leaves the next run date as it was.
        Assert.Contains("," & mdateDue.ToString("yyyy/MM/dd HH:mm:ss") & ",", ReadIni())
        Assert.Empty(Mails("送信済み"))
        ' The third failure ends the retries (and shows the message).
        SetRetry("R1")
        Assert.False(CheckRetry("R1"))
        ClearRetry("R1")
    End Sub

    <Fact>
    Public Sub MakeNextRunDateStepsEachDateType()
        StartWith("")

        Assert.Equal(mdateDue.AddDays(7), MakeNextRunDate(2, Weekday(mdateDue), 0, mdateDue, 0))
        Assert.Equal(mdateDue.AddMonths(2), MakeNextRunDate(3, 0, 2, mdateDue, 0))
        Assert.Equal(mdateDue.AddYears(1), MakeNextRunDate(4, 0, 0, mdateDue, 0))
        Assert.Equal(mdateDue.AddDays(1), MakeNextRunDate(5, 0, 0, mdateDue, 0))
        ' A one-shot reminder has no next run and yields Date's default value.
        Assert.Equal(CDate(Nothing), MakeNextRunDate(1, 0, 0, mdateDue, 0))
        ' Month end every second month: from last month's end to the end of next month.
        Dim dateEnd As Date = Now.Date.AddDays(-Now.Day).AddHours(10)
        ' dateEnd is the last day of last month at 10:00. The expected date is the first of this
        ' month, plus two months, less one day. On 15 March that goes from the end of February to
        ' 30 April.
        Assert.Equal(Now.Date.AddDays(1 - Now.Day).AddMonths(2).AddDays(-1).AddHours(10), MakeNextRunDate(3, 1, 2, dateEnd, 0))
    End Sub

    <Fact>
    Public Sub MakeNextRunDateHolidayRule()
        StartWith("")
        ' The holiday list sits in the Program folder, which is the TuruKameDir of the base class,
        ' and is written in Shift-JIS.
        File.WriteAllText(Path.Combine(BaseFolder, "Program", "Holiday.txt"), "2099/01/06 祝日" & vbCrLf, Text.Encoding.GetEncoding(932))

        ' Weekly on Tuesday 2099/01/06, a holiday: the next weekday.
        Assert.Equal(#1/7/2099 9:00:00 AM#, MakeNextRunDate(2, 3, 0, #1/6/2099 9:00:00 AM#, 1))
        ' Rule 0 keeps the run on the holiday itself.
        Assert.Equal(#1/6/2099 9:00:00 AM#, MakeNextRunDate(2, 3, 0, #1/6/2099 9:00:00 AM#, 0))
        ' Month end on Saturday 2099/02/28: the Friday before.
        Assert.Equal(#2/27/2099 9:00:00 AM#, MakeNextRunDate(3, 1, 1, #2/10/2099 9:00:00 AM#, 1))
    End Sub
End Class
