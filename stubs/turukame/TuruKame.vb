''' <summary>
''' Stand-in for the mail client (TuruKame.exe) that HmReminder drives; the real client is a host
''' program this machine lacks. setup.sh installs it as the client's own setup would: this exe in
''' the TuruKameDir folder, a HomeDir with one account and the HKCU Config values.
''' Each job of the client is one switch on the command line; with none it only says what it is.
'''   send|save|edit &lt;account&gt; "&lt;to&gt;" "&lt;subject&gt;" "&lt;body file&gt;" "&lt;attachments ;-separated&gt;" &lt;wrap 0|1&gt;
''' send writes the mail into &lt;HomeDir&gt;\&lt;account&gt;\送信済み, save and edit into \未送信 (edit
''' also says the mail is open for editing). A job it cannot do sets the Config value LastError
''' and exits with 1.
''' </summary>
Module TuruKame

    Private Const CONFIG As String = "HKEY_CURRENT_USER\Software\Evdeza\TuruKame\Config"

    Function Main(ByVal Args() As String) As Integer
        Dim strSwitch As String = ""

        If Args.Length > 0 Then strSwitch = LCase(Args(0))
        Select Case strSwitch
            Case "send", "save", "edit"
                If Args.Length < 7 Then Return Fail("コマンドラインの処理が実行できません。")
                Return WriteMail(strSwitch, Args(1), Args(2), Args(3), Args(4), Args(5), Args(6))
            Case Else
                Console.WriteLine("TuruKame (mail client stand-in) " & Join(Args, " "))
                Return 0
        End Select
    End Function

    Private Function WriteMail(ByVal Mode As String, ByVal Account As String, ByVal ToAddress As String, ByVal Subject As String,
                               ByVal BodyFile As String, ByVal Attach As String, ByVal Wrap As String) As Integer
        Dim strAccount As String = IO.Path.Combine(CStr(My.Computer.Registry.GetValue(CONFIG, "HomeDir", "")), Account)
        Dim strNames As String = ""
        Dim strBody As String = ""
        Dim bytBody() As Byte

        If Account = "" Or Not IO.File.Exists(IO.Path.Combine(strAccount, "account.bin")) Then
            Return Fail("アカウント「" & Account & "」が見つかりません。")
        End If
        For Each strFile As String In Split(Attach, ";")
            If strFile = "" Then Continue For
            Try
                IO.File.ReadAllBytes(strFile)
            Catch ex As Exception
                Return Fail("添付ファイル「" & strFile & "」が読み込めません。")
            End Try
            strNames = strNames & If(strNames = "", "", "; ") & IO.Path.GetFileName(strFile)
        Next
        If BodyFile <> "" Then
            Try
                bytBody = IO.File.ReadAllBytes(BodyFile)
            Catch ex As Exception
                Return Fail("本文ファイル「" & BodyFile & "」が読み込めません。")
            End Try
            ' The body is UTF-8 when it decodes as such, else Shift-JIS.
            Try
                strBody = New Text.UTF8Encoding(False, True).GetString(bytBody)
            Catch ex As Text.DecoderFallbackException
                strBody = Text.Encoding.GetEncoding(932).GetString(bytBody)
            End Try
        End If

        Dim strFolder As String = IO.Path.Combine(strAccount, If(Mode = "send", "送信済み", "未送信"))
        Dim strMail As String = IO.Path.Combine(strFolder, Format(Now, "yyyyMMddHHmmssfff") & ".txt")
        IO.Directory.CreateDirectory(strFolder)
        IO.File.WriteAllText(strMail, "To: " & ToAddress & vbCrLf & "Subject: " & Subject & vbCrLf &
                             "Date: " & Format(Now, "yyyy/MM/dd HH:mm:ss") & vbCrLf & "Attachments: " & strNames & vbCrLf &
                             "Wrap: " & Wrap & vbCrLf & vbCrLf & strBody)
        If Mode = "edit" Then Console.WriteLine("TuruKame: opened for editing: " & strMail)
        Return 0
    End Function

    Private Function Fail(ByVal Message As String) As Integer
        My.Computer.Registry.SetValue(CONFIG, "LastError", Message)
        Console.Error.WriteLine("TuruKame: " & Message)
        Return 1
    End Function

End Module
