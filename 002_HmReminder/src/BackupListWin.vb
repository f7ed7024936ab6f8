''' <summary>
''' Shows the reminders stored in the backup file pstrBLWFilename as a sortable list view, titled
''' after the item selected in EditBackupWin.FileList. Load restores the window bounds and six
''' column widths from the BList section of pstrRemFilename, builds the columns, calls ReadRemList
''' to fill the rows, then attaches a ListViewItemComparer and reapplies any saved sort. ReadRemList
''' parses each List entry into msttRemItemInfo and one row, taking body, attachment and
''' enabled-state data from other sections of the same backup file. FormClosing writes the bounds,
''' widths and sort state back and closes frmPrevWin.
''' </summary>
Public Class BackupListWin

  Private Structure RemItemInfo
    Public ID As String            'リマインダーID
    Public Account As String       '操作アカウント
    Public Address As String       'アドレス
    Public Subject As String       '件名
    Public RunType As String       '実行タイプ("1","2")
    Public DateType As String      '動作タイプ("1","2")
    Public BaseDate As String      '指定日付
    Public NextDate As String      '次回実行日時
    Public BodyFile As String       '本文ファイル名
    Public AttachFile As String       '添付ファイル
    Public DateType2 As String    '動作タイプ2
    Public KeitaiOpt As String    '携帯時停止フラグ
    Public PreDayOpt As String    '実行日を発生さす前日スヌーズ
  End Structure

  ''' <summary>
  ''' Holds 2001 entries, indexes 0 to 2000, filled in row order by ReadRemList.
  ''' </summary>
  Private msttRemItemInfo(2000) As RemItemInfo   'バックアップのメールアイテム情報
  ''' <summary>
  ''' Shared by Load, which creates it, ColumnClick, which changes its column, and FormClosing,
  ''' which saves its state, so FormClosing relies on Load having run.
  ''' </summary>
  Private listViewItemSorter As ListViewItemComparer


  Private Sub BackupListWin_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    pclsCONTROL.Move(RemList, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
  End Sub

  Private Sub BackupListWin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    ' Written to the same BList section that Load reads, so the next opening reuses these bounds.
    pclsREG.SetINIValue("BList", "Left", Me.Left, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "Top", Me.Top, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "Width", Me.Width, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "Height", Me.Height, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "Col1", RemList.Columns.Item(0).Width, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "Col2", RemList.Columns.Item(1).Width, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "Col3", RemList.Columns.Item(2).Width, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "Col4", RemList.Columns.Item(3).Width, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "Col5", RemList.Columns.Item(4).Width, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "Col6", RemList.Columns.Item(5).Width, pstrRemFilename, False)

    ' Stored as numbers and read back in Load, where -1 means nothing was saved.
    pclsREG.SetINIValue("BList", "SortKey", listViewItemSorter.Column, pstrRemFilename, False)
    pclsREG.SetINIValue("BList", "SortOrder", listViewItemSorter.Order, pstrRemFilename, False)

    'プレビュー画面も閉じる
    frmPrevWin.Close()

  End Sub

  Private Sub BackupListWin_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    Dim vntRet As String = ""
    Dim intTmp As Integer

    ' The default centres the form, e.g. a working area 1920 wide and a form 800 wide give a left
    ' of (1920 - 800) / 2 = 560.
    pclsREG.GetINIValue("BList", "Left", (My.Computer.Screen.WorkingArea.Width - Me.Width) / 2, vntRet, pstrRemFilename)
    Me.Left = CInt(vntRet)
    pclsREG.GetINIValue("BList", "Top", (My.Computer.Screen.WorkingArea.Height - Me.Height) / 2, vntRet, pstrRemFilename)
    Me.Top = CInt(vntRet)
    pclsREG.GetINIValue("BList", "Width", Me.Width, vntRet, pstrRemFilename)
    Me.Width = CInt(vntRet)
    pclsREG.GetINIValue("BList", "Height", Me.Height, vntRet, pstrRemFilename)
    Me.Height = CInt(vntRet)
    Me.Text = EditBackupWin.FileList.SelectedItem & "のリマインダ一覧"

    RemList.Columns.Clear()
    pclsREG.GetINIValue("BList", "Col1", 100, vntRet, pstrRemFilename)
    RemList.Columns.Add("件名", CInt(vntRet), HorizontalAlignment.Left)
    pclsREG.GetINIValue("BList", "Col2", 100, vntRet, pstrRemFilename)
    RemList.Columns.Add("宛先", CInt(vntRet), HorizontalAlignment.Left)
    pclsREG.GetINIValue("BList", "Col3", 100, vntRet, pstrRemFilename)
    RemList.Columns.Add("動作タイプ", CInt(vntRet), HorizontalAlignment.Left)
    pclsREG.GetINIValue("BList", "Col4", 100, vntRet, pstrRemFilename)
    RemList.Columns.Add("実行タイプ", CInt(vntRet), HorizontalAlignment.Left)
    pclsREG.GetINIValue("BList", "Col5", 100, vntRet, pstrRemFilename)
    RemList.Columns.Add("次回実行日時", CInt(vntRet), HorizontalAlignment.Left)
    pclsREG.GetINIValue("BList", "Col6", 100, vntRet, pstrRemFilename)
    RemList.Columns.Add("実行状態", CInt(vntRet), HorizontalAlignment.Left)

    ReadRemList()

    '---リストビューのソートを設定
    listViewItemSorter = New ListViewItemComparer
    ' One mode per column in header order; only index 4, the next run date, is compared as a date.
    listViewItemSorter.ColumnModes = New ListViewItemComparer.ComparerMode() {
                                                                              ListViewItemComparer.ComparerMode.String,
                                                                              ListViewItemComparer.ComparerMode.String,
                                                                              ListViewItemComparer.ComparerMode.String,
                                                                              ListViewItemComparer.ComparerMode.String,
                                                                              ListViewItemComparer.ComparerMode.DateTime,   ' 日付と数値とでソート方法が異なる。
                                                                              ListViewItemComparer.ComparerMode.String}
    RemList.ListViewItemSorter = listViewItemSorter

    intTmp = 0
    ' The sort is reapplied only when both key and order were saved; a saved key without an order
    ' sets the column but leaves the rows unsorted.
    pclsREG.GetINIValue("BList", "SortKey", -1, intTmp, pstrRemFilename)
    If intTmp <> -1 Then
      listViewItemSorter.Column = intTmp
      pclsREG.GetINIValue("BList", "SortOrder", -1, intTmp, pstrRemFilename)
      If intTmp <> -1 Then
        listViewItemSorter.Order = intTmp
        RemList.Sort()
      End If
    End If


  End Sub

  'リマインダリストビューの一覧を読み込む処理
  Public Sub ReadRemList()

    Dim intLoop As Integer
    Dim varRemList() As String     'Listセクションの項目一覧
    Dim varSubData() As String
    Dim litmNewItem As ListViewItem = Nothing
    Dim intPos As Integer
    Dim intIndex As Integer
    Dim strKey As String

    intIndex = 0
    strKey = ""

    ' With no backup file the list is left as it is and not cleared.
    If pclsFS.CheckFile(pstrBLWFilename) = False Then Exit Sub

    Cursor.Current = Cursors.WaitCursor

    RemList.Items.Clear()

    'セクションからのデータを取得
    If pclsREG.GetINIEnumSection("List", strKey, pstrBLWFilename) Then

      ' The section arrives as null-separated key=value entries; an empty element, such as one
      ' after the last separator, ends the loop.
      varRemList = Split(strKey, vbNullChar)

      'バックアップファイルのメールアイテム情報を初期化
      Erase msttRemItemInfo
      ' Resetting the array drops entries from an earlier read, since ReadRemList is public and
      ' may run again.
      ReDim msttRemItemInfo(2000)
      intIndex = 0

      For intLoop = 0 To varRemList.Length - 1
        strKey = ""
        strKey = varRemList(intLoop)
        If strKey = "" Then
          Exit For
        End If

        ' An entry with no "=" gives 0 and is skipped without using an array slot; "R1=x" gives 3,
        ' so the ID is "R1".
        intPos = InStr(1, strKey, "=", CompareMethod.Text)
        If intPos Then
          With msttRemItemInfo(intIndex)
            .ID = Mid(strKey, 1, intPos - 1)
            ' The value is read again by ID, overwriting strKey, rather than taken from the
            ' enumerated text.
            pclsREG.GetINIValue("List", msttRemItemInfo(intIndex).ID, "", strKey, pstrBLWFilename)
            Erase varSubData
            ' Fields 0 to 6 must exist; 7 to 9 default to "0", so a line of eight fields sets
            ' DateType2 and leaves the other two "0".
            varSubData = Split(strKey, ",")

            .Account = pclsMF.ConvMacroDecode(varSubData(0))  'アカウント
            .Address = pclsMF.ConvMacroDecode(varSubData(1))  'アドレス
            ' An empty address or subject falls back to the header that GetUniHeader returns for
            ' this ID.
            If .Address = "" Then .Address = GetUniHeader(.ID, HEADERID.Address)
            .Subject = pclsMF.ConvMacroDecode(varSubData(2))  '件名
            If .Subject = "" Then .Subject = GetUniHeader(.ID, HEADERID.Subject)
            .RunType = varSubData(3)  '実行タイプ
            .DateType = varSubData(4) '動作タイプ
            .BaseDate = varSubData(5) '指定日付
            .NextDate = varSubData(6) '次回の実行日時
            If varSubData.Length > 7 Then
              .DateType2 = varSubData(7)   '動作タイプ2
            Else
              .DateType2 = "0"
            End If
            If varSubData.Length > 8 Then
              .KeitaiOpt = varSubData(8) '携帯時停止オプション
            Else
              .KeitaiOpt = "0"
            End If
            If varSubData.Length > 9 Then
              .PreDayOpt = varSubData(9) '実行日を発生させない前日スヌーズオプション
            Else
              .PreDayOpt = "0"
            End If
            ' Values above 4 are capped, e.g. "7" becomes "4". A field that is no number (a backup
            ' may hold an entry the start's check removed) is left as read.
            If Val(.PreDayOpt) > 4 Then
              .PreDayOpt = "4"
            End If

            'リストビューへ追加
            litmNewItem = RemList.Items.Add(.ID, .Subject, "")
            litmNewItem.SubItems.Add(.Address)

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

            '本文ファイル設定
            strKey = ""
            ' Body and attachment names are only kept in the array and are not shown as columns.
            pclsREG.GetINIValue("BodyFileList", .ID, "", strKey, pstrBLWFilename)
            .BodyFile = strKey

            '添付ファイル設定
            strKey = ""
            pclsREG.GetINIValue("AttachFileList", .ID, "", strKey, pstrBLWFilename)
            .AttachFile = strKey

            ' Shown as stored; the DateTime mode of column 4 decides how it sorts.
            litmNewItem.SubItems.Add(.NextDate)

            '実行中・中止中設定
            If CheckRemState(.ID) = True Then
              litmNewItem.SubItems.Add("有効")
              litmNewItem.ForeColor = SystemColors.WindowText
            Else
              litmNewItem.SubItems.Add("無効")
              litmNewItem.ForeColor = SystemColors.Control
            End If

            ' Advanced only after a row is added, keeping array index and row order aligned.
            intIndex += 1

          End With
        End If

      Next
    End If
    ' During Load this runs before the sorter is assigned; later calls sort with the current
    ' sorter.
    RemList.Sort()

  End Sub

  '昨年度リマインダの無効チェック
  Private Function CheckRemState(RemID As String) As Boolean

    Dim strRet As String = ""

    ' Only a stored value of "1" means disabled; a missing key or a failed read counts as enabled.
    If pclsREG.GetINIValue("RemState", RemID, "0", strRet, pstrBLWFilename) Then
      If strRet = "1" Then
        CheckRemState = False
      Else
        CheckRemState = True
      End If
    Else
      CheckRemState = True
    End If

  End Function

  Private Sub RemList_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles RemList.ColumnClick
    ' The column chosen here is what FormClosing saves as SortKey.
    listViewItemSorter.Column = e.Column
    RemList.Sort()
  End Sub

  Private Sub RemList_KeyDown(sender As Object, e As KeyEventArgs) Handles RemList.KeyDown

    Select Case e.KeyCode

      'ESCは閉じる
      Case Keys.Escape
        ' Escape closes the form only when pressed without Shift, Ctrl or Alt.
        If Not e.Shift And Not e.Control And Not e.Alt Then
          Me.Close()
        End If

    End Select
  End Sub
End Class
