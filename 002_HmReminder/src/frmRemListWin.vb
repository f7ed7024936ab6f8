''' <summary>
''' The reminder list: it shows every [List] entry of the data file with its next run date and
''' state, and creates, shows, deletes, suspends and resumes reminders. The window's place, the
''' column widths and the sort are kept under [RemList].
''' </summary>
Public Class frmRemListWin

    ''' <summary>
    ''' Created in Load and set as RemList's sorter; FormClosing saves its Column and Order under
    ''' [RemList], and Load reads them back on the next opening.
    ''' </summary>
    Private listViewItemSorter As ListViewItemComparer

    ''' <summary>
    ''' Lays the buttons out left to right along the bottom and gives the list the space above them;
    ''' Load also calls this after restoring the saved size, so the first layout fits that size.
    ''' </summary>
    Private Sub frmRemListWin_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim objKey As Button
        Dim intLeft As Integer

        ' ボタンは下端に並べ、一覧は残りを埋める
        With pclsCONTROL
            intLeft = .FORMMARGIN
            ' Each button is at least BUTTONWIDTH wide, or wider when its text needs it; intLeft
            ' moves past each button plus FORMMARGIN_H. For example, with FORMMARGIN 8,
            ' FORMMARGIN_H 4 and 80-wide buttons, they start at 8, 92, 176 and so on.
            For Each objKey In New Button() {NewKey, EditKey, DeleteKey, StateKey, PrevKey, BackupKey}
                ' 日本語と英字が混じる文字はBUTTONHEIGHTに収まらない
                objKey.Size = New Size(Math.Max(.BUTTONWIDTH, TextRenderer.MeasureText(objKey.Text, objKey.Font).Width + .FORMMARGIN), .BUTTONHEIGHT + .FORMMARGIN_H)
                .Move(objKey, intLeft, Me.ClientRectangle.Height - (objKey.Height + .FORMMARGIN), -1, -1)
                intLeft = intLeft + objKey.Width + .FORMMARGIN_H
            Next
            ' CloseKey takes NewKey's size rather than a measured width, is pinned to the right
            ' edge and shares NewKey's top.
            CloseKey.Size = NewKey.Size
            .Move(CloseKey, Me.ClientRectangle.Width - (CloseKey.Width + .FORMMARGIN), NewKey.Top, -1, -1)
            ' The list ends FORMMARGIN above the button row, so it must be placed after the
            ' buttons have their final Top.
            .Move(RemList, 0, 0, Me.ClientRectangle.Width, NewKey.Top - .FORMMARGIN)
        End With
    End Sub

    ''' <summary>
    ''' Saves the window's place, its size, all six column widths and the sort in [RemList] of the
    ''' data file, which Load reads back on the next opening.
    ''' </summary>
    Private Sub frmRemListWin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        pclsREG.SetINIValue("RemList", "Left", Me.Left, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "Top", Me.Top, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "Width", Me.Width, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "Height", Me.Height, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "Col1", RemList.Columns.Item(0).Width, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "Col2", RemList.Columns.Item(1).Width, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "Col3", RemList.Columns.Item(2).Width, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "Col4", RemList.Columns.Item(3).Width, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "Col5", RemList.Columns.Item(4).Width, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "Col6", RemList.Columns.Item(5).Width, pstrRemFilename, False)

        pclsREG.SetINIValue("RemList", "SortKey", listViewItemSorter.Column, pstrRemFilename, False)
        pclsREG.SetINIValue("RemList", "SortOrder", listViewItemSorter.Order, pstrRemFilename, False)

        'プレビュー画面も閉じる
        frmPrevWin.Close()

    End Sub

    ''' <summary>
    ''' Restores the saved window bounds; with no saved value the window is centred in the working
    ''' area. For example, a working width of 1280 and a form width of 600 give Left 340.
    ''' </summary>
    Private Sub frmRemListWin_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim vntRet As String = ""
        Dim intTmp As Integer

        pclsREG.GetINIValue("RemList", "Left", (My.Computer.Screen.WorkingArea.Width - Me.Width) / 2, vntRet, pstrRemFilename)
        Me.Left = CInt(vntRet)
        pclsREG.GetINIValue("RemList", "Top", (My.Computer.Screen.WorkingArea.Height - Me.Height) / 2, vntRet, pstrRemFilename)
        Me.Top = CInt(vntRet)
        pclsREG.GetINIValue("RemList", "Width", Me.Width, vntRet, pstrRemFilename)
        Me.Width = CInt(vntRet)
        pclsREG.GetINIValue("RemList", "Height", Me.Height, vntRet, pstrRemFilename)
        Me.Height = CInt(vntRet)
        Me.Text = "リマインダの一覧"
        RemList.Font = New Font(psttEnvInfo.RLFontName, CType(psttEnvInfo.RLFontSize, Single))
        frmRemListWin_Resize(Me, e)

        ' Columns are rebuilt on every load with their saved widths, 100 by default. Their order
        ' must match the subitems ReadRemList adds, the ColumnModes array and the Col1–Col6 keys
        ' saved in FormClosing.
        RemList.Columns.Clear()
        pclsREG.GetINIValue("RemList", "Col1", 100, vntRet, pstrRemFilename)
        RemList.Columns.Add("件名", CInt(vntRet), HorizontalAlignment.Left)
        pclsREG.GetINIValue("RemList", "Col2", 100, vntRet, pstrRemFilename)
        RemList.Columns.Add("宛先", CInt(vntRet), HorizontalAlignment.Left)
        pclsREG.GetINIValue("RemList", "Col3", 100, vntRet, pstrRemFilename)
        RemList.Columns.Add("動作タイプ", CInt(vntRet), HorizontalAlignment.Left)
        pclsREG.GetINIValue("RemList", "Col4", 100, vntRet, pstrRemFilename)
        RemList.Columns.Add("実行タイプ", CInt(vntRet), HorizontalAlignment.Left)
        pclsREG.GetINIValue("RemList", "Col5", 100, vntRet, pstrRemFilename)
        RemList.Columns.Add("次回実行日時", CInt(vntRet), HorizontalAlignment.Left)
        pclsREG.GetINIValue("RemList", "Col6", 100, vntRet, pstrRemFilename)
        RemList.Columns.Add("実行状態", CInt(vntRet), HorizontalAlignment.Left)

        ' The list is filled before the sorter is attached, so the saved sort is applied only by
        ' the Sort call below.
        ReadRemList()

        '---リストビューのソートを設定
        listViewItemSorter = New ListViewItemComparer
        ' One mode per column, in column order: only the fifth column, the next run date, is
        ' compared as a date, and every other column is compared as text.
        listViewItemSorter.ColumnModes = New ListViewItemComparer.ComparerMode() {
                                                                                  ListViewItemComparer.ComparerMode.String,
                                                                                  ListViewItemComparer.ComparerMode.String,
                                                                                  ListViewItemComparer.ComparerMode.String,
                                                                                  ListViewItemComparer.ComparerMode.String,
                                                                                  ListViewItemComparer.ComparerMode.DateTime,
                                                                                  ListViewItemComparer.ComparerMode.String}
        RemList.ListViewItemSorter = listViewItemSorter

        ' The saved sort is restored only when SortKey is stored. If SortOrder is missing, the
        ' column is still set but the list is not sorted until the next ReadRemList or column
        ' click.
        intTmp = 0
        pclsREG.GetINIValue("RemList", "SortKey", -1, intTmp, pstrRemFilename)
        If intTmp <> -1 Then
            listViewItemSorter.Column = intTmp
            pclsREG.GetINIValue("RemList", "SortOrder", -1, intTmp, pstrRemFilename)
            If intTmp <> -1 Then
                listViewItemSorter.Order = intTmp
                RemList.Sort()
            End If
        End If

    End Sub

    'リマインダリストビューの一覧を読み込む処理
    Public Sub ReadRemList()

        ' Rebuilds the whole list from the data file. It refills the shared psttRemInfo, which
        ' RemTimer_Tick also fills, so GetSelectRem's slot numbers are valid only for the latest
        ' load.
        Dim strList(ALLREMCOUNT) As String
        Dim litmNewItem As ListViewItem = Nothing
        Dim intIndex As Integer

        Cursor.Current = Cursors.WaitCursor

        RemList.Items.Clear()

        'データファイルからリマインダ情報を取得
        ReDim psttRemInfo(ALLREMCOUNT)
        GetRemList(strList)
        ' Passes True, the value RemTimer_Tick passes while frmRemWin is open.
        SetRemData(strList, psttRemInfo, True)

        For intIndex = 0 To ALLREMCOUNT - 1
            With psttRemInfo(intIndex)
                ' Slots are filled from the start, so the first empty RemID marks the end of the
                ' data.
                If .RemID = "" Then Exit For

                'リストビューへ追加
                If .Subject = "" Then
                    ' The item's key is the RemID, which GetSelectRem matches against the row's
                    ' Name. An empty subject or address falls back to the value from GetUniHeader.
                    litmNewItem = RemList.Items.Add(.RemID, GetUniHeader(.RemID, HEADERID.Subject), "")
                Else
                    litmNewItem = RemList.Items.Add(.RemID, .Subject, "")
                End If
                If .ToAddress = "" Then
                    litmNewItem.SubItems.Add(GetUniHeader(.RemID, HEADERID.Address))
                Else
                    litmNewItem.SubItems.Add(.ToAddress)
                End If

                '実行タイプ別設定
                Select Case .RunType
                    Case "1"
                        litmNewItem.SubItems.Add("送信する")
                    Case "2"
                        litmNewItem.SubItems.Add("未送信フォルダに保存する")
                    Case "3"
                        litmNewItem.SubItems.Add("編集用に開く")
                End Select

                '動作タイプ別設定
                Select Case .DateType
                    Case "1"
                        litmNewItem.SubItems.Add("指定日に一度")
                    Case "2"
                        litmNewItem.SubItems.Add("週単位繰り返し")
                    Case "3"
                        litmNewItem.SubItems.Add("月単位繰り返し")
                    Case "4"
                        litmNewItem.SubItems.Add("年単位繰り返し")
                    Case "5"
                        litmNewItem.SubItems.Add("毎日")
                End Select

                ' The date is added as stored text; the DateTime mode set for this column in Load
                ' is what lets it sort as a date.
                litmNewItem.SubItems.Add(.NextRunDate)

                '実行中・中止中設定
                If .RemState = True Then
                    litmNewItem.SubItems.Add("有効")
                    litmNewItem.ForeColor = SystemColors.WindowText
                Else
                    litmNewItem.SubItems.Add("無効")
                    litmNewItem.ForeColor = SystemColors.GrayText
                End If
            End With
        Next
        ' Re-applies the current sort after every reload.
        RemList.Sort()

    End Sub

    ''' <summary>
    ''' The psttRemInfo slot of the selected row, or -1 when no row is selected.
    ''' </summary>
    Private Function GetSelectRem() As Integer
        ' Only the first selected row counts; the search looks through the loaded slots for the
        ' row's RemID.
        Dim intIndex As Integer

        If RemList.SelectedItems.Count = 0 Then Return -1
        For intIndex = 0 To ALLREMCOUNT - 1
            If psttRemInfo(intIndex).RemID = "" Then Exit For
            If psttRemInfo(intIndex).RemID = RemList.SelectedItems(0).Name Then Return intIndex
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Removes the reminder's keys from every section that holds them and its files in the data
    ''' folder.
    ''' </summary>
    Public Sub DeleteRem(ByVal RemID As String)
        ' Writing Nothing removes the key from each of the five sections. The body and header
        ' files named after the ID go too. EndRun in MainWin also calls this to end a once-only
        ' reminder.
        Dim strSection As String

        For Each strSection In New String() {"List", "BodyFileList", "AttachFileList", "RemState", "RemRunDate"}
            pclsREG.SetINIValue(strSection, RemID, Nothing, pstrRemFilename, False)
        Next
        pclsFS.DeleteFile(pstrDataFolder & "\" & RemID & ".TXT", clsFileSystem.FILEDELETEMODE.NoMessage)
        pclsFS.DeleteFile(pstrDataFolder & "\" & RemID & ".hed", clsFileSystem.FILEDELETEMODE.NoMessage)
        DeleteAttachGarbage()
        InfoLog("リマインダ(" & RemID & ")を削除しました。", pstrLogFilename)
    End Sub

    ''' <summary>
    ''' Suspends an active reminder ([RemState] ID=1) or resumes a suspended one (the key removed).
    ''' </summary>
    Public Sub ChangeRemState(ByVal RemID As String)
        ' CheckRemState true means active, so the reminder is suspended by storing 1. Otherwise
        ' the key is removed, making it active again.
        If CheckRemState(RemID) Then
            pclsREG.SetINIValue("RemState", RemID, "1", pstrRemFilename, False)
        Else
            pclsREG.SetINIValue("RemState", RemID, Nothing, pstrRemFilename, False)
        End If
    End Sub

    ''' <summary>
    ''' Mode 0 with an empty ID and cleared temporary info makes frmRemWin create a new reminder.
    ''' The list is reloaded after the modal dialog closes.
    ''' </summary>
    Private Sub NewKey_Click(sender As Object, e As EventArgs) Handles NewKey.Click
        pintRemWinShowMode = 0
        pstrRemID = ""
        psttTempRemInfo = Nothing
        frmRemWin.ShowDialog()
        ReadRemList()
    End Sub

    ''' <summary>
    ''' Mode 1 edits the selected reminder. Its fields are copied into psttTempRemInfo with the same
    ''' header fallbacks ReadRemList uses, so the dialog shows what the list shows.
    ''' </summary>
    Private Sub EditKey_Click(sender As Object, e As EventArgs) Handles EditKey.Click, RemList.DoubleClick
        Dim intIndex As Integer = GetSelectRem()

        If intIndex < 0 Then Exit Sub
        pintRemWinShowMode = 1
        pstrRemID = psttRemInfo(intIndex).RemID
        With psttRemInfo(intIndex)
            psttTempRemInfo.RemID = .RemID
            psttTempRemInfo.Account = .Account
            psttTempRemInfo.ToAddress = If(.ToAddress = "", GetUniHeader(.RemID, HEADERID.Address), .ToAddress)
            psttTempRemInfo.Subject = If(.Subject = "", GetUniHeader(.RemID, HEADERID.Subject), .Subject)
            psttTempRemInfo.RunType = .RunType
            psttTempRemInfo.DateType = .DateType
            psttTempRemInfo.RunDate = .RunDate
            psttTempRemInfo.NextRunDate = .NextRunDate
            psttTempRemInfo.BodyFile = .BodyFile
            psttTempRemInfo.AttachFile = .AttachFile
            psttTempRemInfo.DateType2 = .DateType2
            psttTempRemInfo.KeitaiOpt = .KeitaiOpt
            psttTempRemInfo.PreDayOpt = .PreDayOpt
        End With
        frmRemWin.ShowDialog()
        ReadRemList()
    End Sub

    ''' <summary>
    ''' The confirmation names the row's subject as shown in the list; the list is reloaded only
    ''' when the user answers Yes.
    ''' </summary>
    Private Sub DeleteKey_Click(sender As Object, e As EventArgs) Handles DeleteKey.Click
        Dim intIndex As Integer = GetSelectRem()

        If intIndex < 0 Then Exit Sub
        If MsgBoxResult.Yes = MsgBox("「" & RemList.SelectedItems(0).Text & "」" & vbCrLf & "上記のリマインダを削除してよろしいですか？",
                                     MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) Then
            DeleteRem(psttRemInfo(intIndex).RemID)
            ReadRemList()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the reminder's state and reloads the list so the state text and colour follow the
    ''' change.
    ''' </summary>
    Private Sub StateKey_Click(sender As Object, e As EventArgs) Handles StateKey.Click
        Dim intIndex As Integer = GetSelectRem()

        If intIndex < 0 Then Exit Sub
        ChangeRemState(psttRemInfo(intIndex).RemID)
        ReadRemList()
    End Sub

    ''' <summary>
    ''' Only reminders with a body file can be previewed. The window handle is passed so the preview
    ''' can refer back to this list, and FormClosing closes the preview as well.
    ''' </summary>
    Private Sub PrevKey_Click(sender As Object, e As EventArgs) Handles PrevKey.Click
        Dim intIndex As Integer = GetSelectRem()

        If intIndex < 0 Then Exit Sub
        If psttRemInfo(intIndex).BodyFile = "" Then Exit Sub
        frmPrevWin.mstrEditFilename = psttRemInfo(intIndex).BodyFile
        frmPrevWin.mintRemListHandle = Me.Handle.ToInt32()
        frmPrevWin.Show()
    End Sub

    Private Sub BackupKey_Click(sender As Object, e As EventArgs) Handles BackupKey.Click
        EditBackupWin.ShowDialog()
    End Sub

    Private Sub CloseKey_Click(sender As Object, e As EventArgs) Handles CloseKey.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sorts by the clicked column; FormClosing saves that choice for the next opening.
    ''' </summary>
    Private Sub RemList_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles RemList.ColumnClick
        listViewItemSorter.Column = e.Column
        RemList.Sort()
    End Sub
End Class
