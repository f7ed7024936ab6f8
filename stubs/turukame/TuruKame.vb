''' <summary>
''' Stand-in for the mail client (TuruKame.exe) that HmReminder drives; the real client is a host
''' program this machine lacks. setup.sh installs it as the client's own setup would: this exe in
''' the TuruKameDir folder, a HomeDir with one account and the HKCU Config values.
''' Each job of the client is one switch on the command line; with none it only says what it is.
''' </summary>
Module TuruKame

    Function Main(ByVal Args() As String) As Integer
        Dim strSwitch As String = ""

        If Args.Length > 0 Then strSwitch = LCase(Args(0))
        Select Case strSwitch
            Case Else
                Console.WriteLine("TuruKame (mail client stand-in) " & Join(Args, " "))
                Return 0
        End Select
    End Function

End Module
