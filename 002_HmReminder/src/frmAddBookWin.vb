' Shows the address book as a tree of groups beside a list of name and address entries, and passes
' a picked entry to the edit window or the reminder window. Load restores the window layout from
' the INI file named by pstrRemFilename, fills the tree through ReadAddbook, then re-expands the
' nodes saved as open. FormClosing writes the same settings back. Each tree node's key is its full
' group line, and TreeView_AfterSelect matches that key against the lines held in marrAddBuf to
' find the entries to list. Double-click or Enter sends the selected entry to the form named in
' pstrAddAddressTargetFormName.
Option Explicit On

Public Class frmAddBookWin

    ''' <summary>
    ''' Holds the address book text split into lines. ReadAddbook fills it once from both files, and
    ''' TreeView_AfterSelect swaps in another file's lines only while it builds the list, then puts
    ''' the main lines back.
    ''' </summary>
    Private marrAddBuf() As String = {}             ' アドレス帳バッファ

    Private Sub frmAddBookWin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim ii As Integer
        Dim arrNode() As TreeNode = {}

        ' ウィンドウの位置を保存
        pclsREG.SetINIValue("AddBook", "Left", Left, pstrRemFilename, False)
        pclsREG.SetINIValue("AddBook", "Top", Top, pstrRemFilename, False)
        pclsREG.SetINIValue("AddBook", "Width", Width, pstrRemFilename, False)
        pclsREG.SetINIValue("AddBook", "Height", Height, pstrRemFilename, False)
        pclsREG.SetINIValue("AddBook", "Splitter", MainPanel.SplitterDistance, pstrRemFilename, False)

        ' リストビューカラム幅を保存する
        pclsREG.SetINIValue("AddBook", "Col1", ListView.Columns(0).Width, pstrRemFilename, False)
        pclsREG.SetINIValue("AddBook", "Col2", ListView.Columns(1).Width, pstrRemFilename, False)

        ' ツリーの開いている階層情報を保存
        For ii = 0 To pclsCONTROL.GetTreeViewAllNodes(TreeView, arrNode) - 1
            If (arrNode(ii).IsExpanded = True) Then
                pclsREG.SetINIValue("AddBook", arrNode(ii).Name, "1", pstrRemFilename, False)       ' 開いている
            Else
                pclsREG.SetINIValue("AddBook", arrNode(ii).Name, Nothing, pstrRemFilename, False)   ' 閉じている
            End If
        Next ii
    End Sub

    Private Sub frmAddBookWin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ii As Integer
        Dim strBuf As String = ""
        Dim arrNode() As TreeNode

        ' ウィンドウの位置を復元
        pclsREG.GetINIValue("AddBook", "Left", frmRemWin.Left, strBuf, pstrRemFilename)
        Left = CInt(strBuf)
        pclsREG.GetINIValue("AddBook", "Top", frmRemWin.Top, strBuf, pstrRemFilename)
        Top = CInt(strBuf)
        pclsREG.GetINIValue("AddBook", "Width", Width, strBuf, pstrRemFilename)
        Width = CInt(strBuf)
        pclsREG.GetINIValue("AddBook", "Height", Height, strBuf, pstrRemFilename)
        Height = CInt(strBuf)
        pclsREG.GetINIValue("AddBook", "Splitter", Width * 0.4, strBuf, pstrRemFilename)
        MainPanel.SplitterDistance = CInt(strBuf)

        Text = "リマインダアドレス帳"

        ' ListView の設定
        ListView.Columns.Clear()
        pclsREG.GetINIValue("AddBook", "Col1", 100, strBuf, pstrRemFilename)
        ListView.Columns.Add("名前", CInt(strBuf), HorizontalAlignment.Left)
        pclsREG.GetINIValue("AddBook", "Col2", 100, strBuf, pstrRemFilename)
        ListView.Columns.Add("メールアドレス", CInt(strBuf), HorizontalAlignment.Left)
        ' 画面サイズを変更
        frmAddBookWin_Resize(sender, e)

        ' イメージリストの指定
        TreeView.ImageList = ImageList1
        ListView.SmallImageList = ImageList1
        ' TreeView をクリア
        TreeView.Nodes.Clear()
        ' ListView をクリア
        ListView.Items.Clear()

        ReadAddbook()           ' アドレス帳の読込み

        ' 開いていた階層を展開する
        ReDim arrNode(-1)
        For ii = 0 To pclsCONTROL.GetTreeViewAllNodes(TreeView, arrNode) - 1
            strBuf = ""
            pclsREG.GetINIValue("AddBook", arrNode(ii).Name, "0", strBuf, pstrRemFilename)
            If (strBuf = "1") Then
                arrNode(ii).Expand()
            End If
        Next ii
    End Sub

    ''' <summary>
    ''' Builds the group tree from AdrBook.txt followed by ExtAdrBook.txt in HomeDir. Only
    ''' "G&lt;digit&gt; " group lines become nodes; entry lines are skipped here, and reading stops
    ''' at the first empty line.
    ''' </summary>
    Private Sub ReadAddbook()
        Dim strBuf As String = ""
        Dim ext As String = ""
        Dim nd As TreeNode = Nothing
        Dim rnd As TreeNode = Nothing
        Dim laystp As Integer = 0
        Dim laystpBak As Integer = 0
        Dim pos As Integer = 0
        Dim ii As Integer

        'アドレス帳データ
        strBuf = pclsFS.TextFileReadAll(psttTKInfo.HomeDir & "\AdrBook.txt", clsFileSystem.FILEENCODETYPE.SHIFTJIS)
        ext = pclsFS.TextFileReadAll(psttTKInfo.HomeDir & "\ExtAdrBook.txt", clsFileSystem.FILEENCODETYPE.SHIFTJIS)
        strBuf = strBuf & ext
        If (strBuf <> "") Then
            marrAddBuf = Split(strBuf, vbCrLf)              ' 改行コードで分割
        End If
        ' TreeView_AfterSelect tests for the "ROOT" key. Until a level-0 line appears, groups are
        ' added under this node.
        rnd = TreeView.Nodes.Add("ROOT", "アドレス帳", 0, 0)
        For ii = 0 To UBound(marrAddBuf)
            If (marrAddBuf(ii) = "") Then Exit For
            strBuf = ""
            ext = ""
            strBuf = marrAddBuf(ii)
            If (strBuf Like "G# *") Then                                    ' グループ（シート）デリミタ
                ' "G# *" allows exactly one digit before the space, so the level is 0 to 9; for
                ' "G2 Sales", Mid(strBuf, 2, 3 - 2) gives "2".
                laystp = CInt(Val(Mid(strBuf, 2, InStr(1, strBuf, " ", CompareMethod.Text) - 2)))
                ' A level-0 line starts a new top-level node beside ROOT. Its key is the whole
                ' line with "0" appended, and its text runs from after the character that follows
                ' the space up to the first tab. If that character has code 1, the whole read
                ' ends.
                If (laystp = 0) Then
                    pos = InStr(1, strBuf, " ", CompareMethod.Text)
                    ext = Mid(strBuf, pos + 2)
                    If (Asc(Mid(strBuf, pos + 1, 1)) = 1) Then
                        Exit For
                    End If
                    pos = InStr(1, ext, vbTab, CompareMethod.Text)
                    rnd = TreeView.Nodes.Add(strBuf & laystp, Mid(ext, 1, pos - 1), 0, 0)
                    ' Clearing nd makes the next group line attach directly under the new
                    ' top-level node.
                    nd = Nothing
                Else
                    If (Not nd Is Nothing) Then
                        ' Compares the previous node's level with the new one. E.g. for G1 A, G2
                        ' B, G1 C: B goes under A; for C, B's level 2 is higher, so it climbs to
                        ' A, whose level 1 matches, and C becomes A's sibling. A top-level key
                        ' ("ROOT" or "G0 …") yields level 0, so climbing stops there and adds a
                        ' child.
                        Do
                            ' The level is the one digit after "G" in the key, which starts with
                            ' the group line; the name after it may hold digits too.
                            laystpBak = CInt(Val(Mid(nd.Name, 2, 1)))
                            If (laystpBak = laystp) Then    ' 同じ階層にノード追加・・・(default)
                                nd = nd.Parent
                                pos = InStr(1, strBuf, " ", CompareMethod.Text)
                                nd = nd.Nodes.Add(strBuf, Mid(strBuf, pos + 1), 1, 1)
                                Exit Do
                            ElseIf (laystpBak < laystp) Then    ' 下の階層へノード追加
                                pos = InStr(1, strBuf, " ", CompareMethod.Text)
                                nd = nd.Nodes.Add(strBuf, Mid(strBuf, pos + 1), 1, 1)
                                Exit Do
                            ElseIf (laystpBak > laystp) Then    ' 上の階層へノード追加
                                nd = nd.Parent                  ' 1つ上のノードへ
                            End If
                        Loop
                    Else
                        pos = InStr(1, strBuf, " ", CompareMethod.Text)
                        nd = rnd.Nodes.Add(strBuf, Mid(strBuf, pos + 1), 1, 1)
                    End If
                End If
            End If
        Next ii
    End Sub

    ''' <summary>
    ''' Keeps MainPanel filling the client area; MainPanel's own Resize handler then fits the tree
    ''' and list into the two split panels.
    ''' </summary>
    Private Sub frmAddBookWin_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        pclsCONTROL.Move(MainPanel, 0, 0, ClientRectangle.Width, ClientRectangle.Height)
    End Sub

    Private Sub MainPanel_Resize(sender As Object, e As EventArgs) Handles MainPanel.Resize
        pclsCONTROL.Move(TreeView, 0, 0, MainPanel.Panel1.ClientRectangle.Width, MainPanel.Panel1.ClientRectangle.Height)
        pclsCONTROL.Move(ListView, 0, 0, MainPanel.Panel2.ClientRectangle.Width, MainPanel.Panel2.ClientRectangle.Height)
    End Sub

    ''' <summary>
    ''' Moving the splitter changes the panel sizes without resizing MainPanel, so both views are
    ''' refitted here.
    ''' </summary>
    Private Sub MainPanel_SplitterMoved(sender As Object, e As SplitterEventArgs) Handles MainPanel.SplitterMoved
        pclsCONTROL.Move(TreeView, 0, 0, MainPanel.Panel1.Width, MainPanel.Panel1.ClientRectangle.Height)
        pclsCONTROL.Move(ListView, 0, 0, MainPanel.Panel2.ClientRectangle.Width, MainPanel.Panel2.ClientRectangle.Height)
    End Sub

    ''' <summary>
    ''' Lists the entries of the selected group. It first climbs to the top-level ancestor. If that
    ''' ancestor is not ROOT, the text between the first and second tab of its key is taken as a
    ''' file path, relative to HomeDir unless it contains ":\", and that file's lines replace
    ''' marrAddBuf until the listing is done.
    ''' </summary>
    Private Sub TreeView_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeView.AfterSelect
        Dim selNodeName As String = ""
        Dim pos As Integer = 0
        Dim strBuf As String = ""
        Dim rnd1 As TreeNode = Nothing
        Dim rnd2 As TreeNode = Nothing
        Dim arrRes() As String = {}
        Dim seldata() As String = {}
        Dim sel_fg As Boolean = False               ' 選択
        Dim group_flg As Boolean = False

        selNodeName = TreeView.SelectedNode.Name
        rnd1 = TreeView.SelectedNode.Parent
        If (Not rnd1 Is Nothing) Then
            rnd2 = rnd1
            rnd1 = Nothing
            ' Walks up Parent until none is left, so rnd1 ends on the top-level node.
            Do
                rnd1 = rnd2.Parent
                If (rnd1 Is Nothing) Then
                    rnd1 = rnd2
                    rnd2 = Nothing
                    Exit Do
                Else
                    rnd2 = rnd1
                    rnd1 = Nothing
                End If
            Loop
        Else
            rnd1 = TreeView.SelectedNode
        End If
        If (rnd1.Name <> "ROOT") Then
            strBuf = rnd1.Name
            pos = InStr(1, strBuf, vbTab, CompareMethod.Text)
            strBuf = Mid(strBuf, pos + 1)
            pos = InStr(1, strBuf, vbTab, CompareMethod.Text)
            strBuf = Mid(strBuf, 1, pos - 1)
            ' seldata keeps a copy of the main lines so they can be restored at the end.
            ReDim seldata(marrAddBuf.Length - 1)
            Array.Copy(marrAddBuf, seldata, marrAddBuf.Length)

            Array.Clear(marrAddBuf, 0, marrAddBuf.Length)

            If (InStr(1, strBuf, ":\", CompareMethod.Text) = 0) Then
                strBuf = psttTKInfo.HomeDir & "\" & strBuf
            End If

            ' アドレス帳データ
            strBuf = pclsFS.TextFileReadAll(strBuf, clsFileSystem.FILEENCODETYPE.SHIFTJIS)
            If (strBuf <> "") Then
                marrAddBuf = Split(strBuf, vbCrLf)     '改行コードで分割
            End If
            sel_fg = True
        End If
        ListView.Items.Clear()
        ReDim arrRes(-1)
        ' Selecting ROOT lists the lines before the first group line.
        If (selNodeName = "ROOT") Then
            For pos = 0 To marrAddBuf.Length - 1
                If (marrAddBuf(pos) Like "G# *") Then
                    Exit For
                ElseIf ("" <> marrAddBuf(pos)) Then
                    arrRes = Nothing
                    arrRes = Split(marrAddBuf(pos), ",")     'Cブック名、メールアドレス
                    ' A line without a comma splits into one part and is not listed. Otherwise the
                    ' first field is the name, and the second, passed through ConvMacro with
                    ' ChrW(127) and "@", is the address.
                    If (arrRes.Length <> 1) Then
                        ListView.Items.Add(arrRes(0), 2).SubItems.Add(pclsMF.ConvMacro(arrRes(1), ChrW(127), "@"))                    'ラベル、ブック名、メールアドレス
                    End If
                End If
            Next pos
        ElseIf (Mid(selNodeName, 1, 4) = "G0 " & ChrW(2)) Then
            For pos = 0 To marrAddBuf.Length - 1
                If (marrAddBuf(pos) Like "G0 *") Then
                ElseIf (marrAddBuf(pos) Like "G# *") Then
                    Exit For
                ElseIf ("" <> marrAddBuf(pos)) Then
                    arrRes = Nothing
                    arrRes = Split(marrAddBuf(pos), ",")     '　Cブック名、メールアドレス
                    If (arrRes.Length <> 1) Then
                        ListView.Items.Add(arrRes(0), 2).SubItems.Add(pclsMF.ConvMacro(arrRes(1), ChrW(127), "@"))                   'ラベル、ブック名、メールアドレス
                    End If
                End If
            Next pos
        Else
            ' Any other group lists the entry lines after the line equal to its key, up to the
            ' next group line of any level. E.g. for G1 A, x,a@b, G2 B, y,c@d, selecting A lists
            ' only x.
            For pos = 0 To marrAddBuf.Length - 1
                If (group_flg = True) Then
                    If (marrAddBuf(pos) Like "G# *") Then
                        Exit For            ' 終了
                    ElseIf ("" <> marrAddBuf(pos)) Then
                        arrRes = Nothing
                        arrRes = Split(marrAddBuf(pos), ",")     '　Cブック名、メールアドレス
                        If (arrRes.Length <> 1) Then
                            ListView.Items.Add(arrRes(0), 2).SubItems.Add(pclsMF.ConvMacro(arrRes(1), ChrW(127), "@"))                   'ラベル、ブック名、メールアドレス
                        End If
                    End If
                End If
                If (selNodeName = marrAddBuf(pos)) Then
                    group_flg = True
                End If
            Next pos
        End If
        ' 最初の行を選択状態にしておく
        If (ListView.Items.Count() <> 0) Then
            ListView.Items(0).Selected = True
            ListView.Items(0).Focused = True
            ListView.Items(0).EnsureVisible()
        End If

        ' Restoring the main lines keeps later ROOT or main-book selections reading the right
        ' data.
        If (sel_fg = True) Then
            ' 元のデータに戻す
            Array.Clear(marrAddBuf, 0, marrAddBuf.Length)
            ReDim marrAddBuf(seldata.Length - 1)
            Array.Copy(seldata, marrAddBuf, seldata.Length)
            marrAddBuf = seldata
        End If
    End Sub

    ''' <summary>
    ''' Writes each selected entry as "name &lt;address&gt;" into the form named by
    ''' pstrAddAddressTargetFormName: at the edit window's caret or selection, or appended to the
    ''' reminder window's address list. Any other name does nothing.
    ''' </summary>
    Private Sub ListView_DoubleClick(sender As Object, e As EventArgs) Handles ListView.DoubleClick
        Dim item As ListViewItem

        Dim indexes As System.Windows.Forms.ListView.SelectedListViewItemCollection = ListView.SelectedItems
        Select Case (pstrAddAddressTargetFormName)
            Case "frmEditWin"
                ' エディットワインドウ
                For Each item In indexes
                    frmEditWin.EditArea.SelectedText = item.Text & " <" & item.SubItems(1).Text & ">"
                    Me.Close()
                Next item
            Case "frmRemWin"
                ' リマインダーウィンドウ
                For Each item In indexes
                    ' A second pick is added after the first, separated by ", ".
                    If frmRemWin.AddressList.Text <> "" Then frmRemWin.AddressList.Text &= ", "
                    frmRemWin.AddressList.Text &= item.Text & " <" & item.SubItems(1).Text & ">"
                    Me.Close()
                Next item
        End Select
    End Sub

    Private Sub ListView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ListView.KeyPress
        ' Keys.Enter and Keys.Escape equal the character codes of carriage return and escape, so
        ' the KeyChar code can be compared with them directly.
        Select Case (Asc(e.KeyChar))
            Case Keys.Enter
                ListView_DoubleClick(sender, e)
            Case Keys.Escape
                Close()
        End Select
    End Sub

    Private Sub TreeView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TreeView.KeyPress
        ' Escape closes the window from the tree as well; other keys fall through to the tree's
        ' default handling.
        Select Case (Asc(e.KeyChar))
            Case Keys.Escape
                Close()
        End Select
    End Sub
End Class
