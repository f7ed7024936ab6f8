Imports HmReminder
Imports HmReminder.My

''' <summary>
''' The jobs of the resident program through its own code: the INI members, the start (Main),
''' the reminder list, creating, deleting, suspending a reminder and the body editor.
''' </summary>
Public Class ReminderTests
    Inherits HmReminderTestBase

    <Fact>
    Public Sub IniMembersReadWriteAndListShiftJisFile()
        Dim strFile As String = Path.Combine(DataFolder, "t.ini")
        Dim objValue As Object = Nothing
        Dim strSection As String = ""

        File.WriteAllText(strFile, "[List]" & vbCrLf & "A=""件名,宛先""" & vbCrLf & "[Conf]" & vbCrLf & "Interval=10" & vbCrLf, Text.Encoding.GetEncoding(932))

        ' GetINIValue returns True and the value without its quotes when the key exists. Otherwise
        ' it returns False and hands back the default.
        Assert.True(pclsREG.GetINIValue("List", "A", "", objValue, strFile))
        Assert.Equal("件名,宛先", objValue)
        Assert.False(pclsREG.GetINIValue("AttachFileList", "A", "既定", objValue, strFile))
        Assert.Equal("既定", objValue)

        ' The last argument chooses quoting: True writes B="本文" and False writes A=1 bare. A
        ' Nothing value deletes the key but leaves its section header, and a new section is added
        ' at the end of the file.
        pclsREG.SetINIValue("List", "B", "本文", strFile, True)
        pclsREG.SetINIValue("Conf", "Interval", Nothing, strFile, False)
        pclsREG.SetINIValue("RemState", "A", 1, strFile, False)
        Assert.Equal("[List]" & vbCrLf & "A=""件名,宛先""" & vbCrLf & "B=""本文""" & vbCrLf & "[Conf]" & vbCrLf & "[RemState]" & vbCrLf & "A=1" & vbCrLf,
                     File.ReadAllText(strFile, Text.Encoding.GetEncoding(932)))

        Assert.True(pclsREG.GetINIEnumSection("List", strSection, strFile))
        ' Each entry comes back as key=value ended by vbNullChar, and one more vbNullChar closes
        ' the list, as in the Win32 profile-section format.
        Assert.Equal("A=""件名,宛先""" & vbNullChar & "B=""本文""" & vbNullChar & vbNullChar, strSection)
        ' A Nothing key removes the whole section, so enumerating it then returns False.
        pclsREG.SetINIValue("List", Nothing, Nothing, strFile, False)
        Assert.False(pclsREG.GetINIEnumSection("List", strSection, strFile))
    End Sub

    <Fact>
    Public Sub MainFindsTheMailClientAndItsAccount()
        StartWith(TwoReminders)

        ' The data folder comes from the registry value the base class wrote, and the file name is
        ' joined to it with a backslash.
        Assert.Equal(DataFolder & "\hmreminder.ini", pstrRemFilename)
        Assert.Equal("acc1", psttTKInfo.AccountList(0))
        ' acc1 is the only account folder under HomeDir and is also the DefaultUser value.
        Assert.Equal("acc1", psttTKInfo.DefAccount)
    End Sub

    <Fact>
    Public Sub ReadRemListShowsNextRunAndState()
        StartWith(TwoReminders)

        MyProject.Forms.frmRemListWin.Show()

        With MyProject.Forms.frmRemListWin.RemList
            Assert.Equal(2, .Items.Count)
            ' The columns are subject, address, run type, date type, next run and state. The
            ' weekly entry has RemState=1 and shows 無効; the monthly one has no RemState and shows
            ' 有効.
            Assert.Equal({"週報", "boss@example.com", "送信する", "週単位繰り返し", "2099/01/05 09:00:00", "無効"},
                         .Items("20250107090000").SubItems.Cast(Of Windows.Forms.ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray())
            Assert.Equal({"月次請求", "team@example.com", "未送信フォルダに保存する", "月単位繰り返し", "2099/01/15 10:30:00", "有効"},
                         .Items("20250107100000").SubItems.Cast(Of Windows.Forms.ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray())
        End With
    End Sub

    <Fact>
    Public Sub NewReminderOkWritesListAndBody()
        StartWith(TwoReminders)
        ' Mode 0 with an empty ID opens the window for a new reminder. After OK, pstrRemID holds
        ' the ID the reminder was saved under.
        pintRemWinShowMode = 0
        pstrRemID = ""
        File.WriteAllText(Path.Combine(DataFolder, "body.txt"), "本文です。", Text.Encoding.GetEncoding(932))

        With MyProject.Forms.frmRemWin
            .Show()
            .AddressList.Text = "team@example.com"
            .AcSubject.Text = "週次報告"
            .BodyFile.Text = Path.Combine(DataFolder, "body.txt")
            .DTP.Value = Now.AddDays(3)
            .OkKey.PerformClick()
        End With

        ' The new entry takes the default account acc1 and is saved with run type 1 and date type
        ' 1.
        Assert.Contains(pstrRemID & "=""acc1,team@example.com,週次報告,1,1,", ReadIni())
        Assert.Contains(pstrRemID & "=""" & Path.Combine(DataFolder, "body.txt") & """", ReadIni())
        MyProject.Forms.frmRemListWin.Show()
        Assert.Equal(3, MyProject.Forms.frmRemListWin.RemList.Items.Count)
    End Sub

    <Fact>
    Public Sub DeleteRemDropsEveryKeyAndTheBodyFile()
        StartWith(TwoReminders)
        MyProject.Forms.frmRemListWin.Show()

        ' DeleteRem must remove the ID from every section and delete the body file written by
        ' StartWith. The list is reread before it is counted.
        MyProject.Forms.frmRemListWin.DeleteRem("20250107100000")
        MyProject.Forms.frmRemListWin.ReadRemList()

        Assert.DoesNotContain("20250107100000", ReadIni())
        Assert.False(File.Exists(Path.Combine(DataFolder, "20250107100000.TXT")))
        Assert.Equal(1, MyProject.Forms.frmRemListWin.RemList.Items.Count)
    End Sub

    <Fact>
    Public Sub ChangeRemStateSuspendsAndResumes()
        StartWith(TwoReminders)

        ' ChangeRemState toggles each reminder: the suspended weekly one becomes active, where
        ' CheckRemState is True. The monthly one is suspended, with RemState=1 written right under
        ' the section header.
        MyProject.Forms.frmRemListWin.ChangeRemState("20250107090000")
        MyProject.Forms.frmRemListWin.ChangeRemState("20250107100000")

        Assert.True(CheckRemState("20250107090000"))
        Assert.False(CheckRemState("20250107100000"))
        Assert.Contains("[RemState]" & vbCrLf & "20250107100000=1" & vbCrLf, ReadIni())
    End Sub

    <Fact>
    Public Sub EditWinLoadsAndSavesTheBodyFile()
        Dim strBody As String = Path.Combine(DataFolder, "20250107100000.TXT")

        StartWith("")
        File.WriteAllText(strBody, "請求書を", Text.Encoding.GetEncoding(932))

        With MyProject.Forms.frmEditWin
            ' With mbolUnicodeFlg False the editor must read and write the body in Shift-JIS,
            ' which is how the final assertion reads it back.
            .mbolUnicodeFlg = False
            .mstrEditFilename = strBody
            .Show()
            Assert.Equal("請求書を", .EditArea.Text)
            Assert.StartsWith("本文の編集", .Text)
            .EditArea.Text = .EditArea.Text & "送ってください。"
            .OkKey.PerformClick()
        End With

        Assert.Equal("請求書を送ってください。", File.ReadAllText(strBody, Text.Encoding.GetEncoding(932)))
    End Sub

    <Fact>
    Public Sub SortComparerSkipsShortItemsAndUsesEachColumnsOwnMode()
        Dim objSorter As New ListViewItemComparer With {.ColumnModes = {ListViewItemComparer.ComparerMode.String, ListViewItemComparer.ComparerMode.DateTime}, .Column = 1}
        Dim itemDate As New Windows.Forms.ListViewItem({"b", "2099/01/05 09:00:00"})

        ' An item with no subitem at the sort column compares as equal. Under the DateTime mode,
        ' January 4 sorts before January 5.
        Assert.Equal(0, objSorter.Compare(New Windows.Forms.ListViewItem("件名"), itemDate))
        Assert.True(objSorter.Compare(New Windows.Forms.ListViewItem({"a", "2099/01/04 09:00:00"}), itemDate) < 0)
        ' Column 2 has no mode of its own and compares as text.
        objSorter.Column = 2
        ' Column 2 lies beyond ColumnModes, so "abc" and "abd" are compared as text.
        Assert.True(objSorter.Compare(New Windows.Forms.ListViewItem({"a", "x", "abc"}), New Windows.Forms.ListViewItem({"b", "y", "abd"})) < 0)
    End Sub

    <Fact>
    Public Sub ConvMacroReplacesEachMatchOnceEvenWhenTheNewTextHoldsIt()
        ' Matching ignores case, and the inserted "[Tag]" is not searched again even though it
        ' contains "Tag".
        Assert.Equal("[Tag] und [Tag]", pclsMF.ConvMacro("tag und TAG", "tag", "[Tag]"))
        ' Matches do not overlap: in ",,," the first two commas match and the third one stays.
        Assert.Equal("a,b", pclsMF.ConvMacro("a,,,b", ",,", ""))
    End Sub

    <Fact>
    Public Sub SaveFormStyleKeepsTheLastNormalPlaceWhileMinimized()
        Using objForm As New Windows.Forms.Form With {.Name = "TestWin", .Left = 40}
            pclsMF.SaveFormStyle(objForm, "Software\Evdeza\HmReminder")
            objForm.WindowState = Windows.Forms.FormWindowState.Minimized
            ' -32000 is where Windows parks a minimized window. The second save must still leave
            ' Left at the last normal value, 40, with State 0.
            objForm.Left = -32000
            pclsMF.SaveFormStyle(objForm, "Software\Evdeza\HmReminder")
        End Using

        Assert.Equal(40, CInt(pclsMF.RegistryGet("Left", -1)))
        Assert.Equal(0, CInt(pclsMF.RegistryGet("State", -1)))
    End Sub

    <Fact>
    Public Sub FileListHoldsEachMatchOnceAndARefusedDeleteAtRestartIsFalse()
        File.WriteAllText(Path.Combine(DataFolder, "hmreminder.ini"), "")
        File.WriteAllText(Path.Combine(DataFolder, "hmreminder20990105090000.ini"), "")

        ' The wildcard must match both the live INI file and the dated backup name.
        Assert.Equal(2, pclsFS.GetFileList(DataFolder, "hmreminder*.ini").Length)
        ' This machine records no delete at restart: MoveFileEx answers 0.
        Assert.False(pclsFS.DeleteFileForReboot(Path.Combine(DataFolder, "hmreminder.ini")))
    End Sub
End Class
