''' <summary>
''' Lists the reminder backup files in the data folder, shown as dates, and lets the user view,
''' delete or restore them. SetFileList turns each name hmreminder&lt;14-digit stamp&gt;.ini into a
''' date string for FileList. Each button handler reverses this: it parses the selected string with
''' CDate and formats it back to the stamp to rebuild the path. Viewing passes the path to
''' BackupListWin through pstrBLWFilename, while deleting and restoring send backups to the recycle
''' bin and then call SetFileList again so the list matches the folder. LookKey and ChangeKey act on
''' a single file, so the click, key-up and SetFileList code enable them only when exactly one item
''' is selected.
''' </summary>
Public Class EditBackupWin
    'バックアップファイルをリマインダINIファイルに置き換える
    Private Sub ChangeKey_Click(sender As System.Object, e As System.EventArgs) Handles ChangeKey.Click
        Dim strFilename As String = ""
        Dim dtmFiledate As Date = Nothing
        Dim strMsg As String = ""

        strFilename = FileList.SelectedItem.ToString
        ' The path is rebuilt from the display text: CDate parses e.g. 2024年01月05日 09時30分00秒 back
        ' to a Date, formatting it as yyyyMMddHHmmss gives 20240105093000, and so the path ends in
        ' hmreminder20240105093000.ini.
        dtmFiledate = CDate(strFilename)
        strFilename = pclsMF.Format2(dtmFiledate, "yyyyMMddHHmmss")
        strFilename = pstrDataFolder & "\hmreminder" & strFilename & ".ini"
        strMsg = FileList.SelectedItem.ToString & vbCrLf & "hmreminder.iniを上記のバックアップファイルに置き換えますか？"
        If MsgBoxResult.Yes = MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                                     My.Application.Info.Title) Then
            ' BackupINIFile runs before the current hmreminder.ini is overwritten. The copy passes
            ' True to allow the overwrite, and then the restored backup itself goes to the recycle
            ' bin, so it drops out of the list that SetFileList rebuilds.
            BackupINIFile()
            My.Computer.FileSystem.CopyFile(strFilename, pstrDataFolder & "\hmreminder.ini", True)
            pclsFS.DeleteFile(strFilename, clsFileSystem.FILEDELETEMODE.SendToRecycleBin)
            SetFileList()
            ' ReadRemList is called last, once hmreminder.ini already holds the backup's content.
            frmRemListWin.ReadRemList()
        End If

    End Sub

    'バックアップファイルをゴミ箱に移動する
    Private Sub DeleteKey_Click(sender As System.Object, e As System.EventArgs) Handles DeleteKey.Click
        Dim strFilename As String = ""
        Dim dtmFiledate As Date = Nothing
        Dim strMsg As String = ""
        ' There is room for 1001 paths, but the loop below stops at 1000. Unused slots stay
        ' Nothing, which VB treats as equal to an empty string in the second loop.
        Dim strAryFilename(1000) As String
        Dim intCnt As Integer = 0

        ' A single selection gets a confirmation naming its date. Any other count, including no
        ' selection, takes the count-based path below, where zero items give a message with 0 and
        ' delete nothing.
        If FileList.SelectedItems.Count = 1 Then
            strFilename = FileList.SelectedItem.ToString
            dtmFiledate = CDate(strFilename)
            strFilename = pclsMF.Format2(dtmFiledate, "yyyyMMddHHmmss")
            strFilename = pstrDataFolder & "\hmreminder" & strFilename & ".ini"
            strMsg = FileList.SelectedItem.ToString & vbCrLf & "上記のバックアップファイルをゴミ箱に入れてよろしいですか？"
            If MsgBoxResult.Yes = MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                                         My.Application.Info.Title) Then
                pclsFS.DeleteFile(strFilename, clsFileSystem.FILEDELETEMODE.SendToRecycleBin)
                SetFileList()
            End If
        Else
            intCnt = 0
            For Each strFilename In FileList.SelectedItems
                dtmFiledate = CDate(strFilename)
                strFilename = pclsMF.Format2(dtmFiledate, "yyyyMMddHHmmss")
                strFilename = pstrDataFolder & "\hmreminder" & strFilename & ".ini"
                strAryFilename(intCnt) = strFilename
                intCnt += 1
                ' The batch is capped at 1000 files, and further selected items are neither
                ' counted nor deleted.
                If intCnt = 1000 Then
                    Exit For
                End If
            Next
            strMsg = ""
            strMsg &= "合計" & intCnt & "個のバックアップファイルが選択されています。" & vbCrLf
            strMsg &= "すべてゴミ箱に入れてよろしいですか？"
            If MsgBoxResult.Yes = MsgBox(strMsg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo,
                                         My.Application.Info.Title) Then
                ' The form is disabled while the files are moved, so no other click can act on the
                ' list mid-batch.
                Me.Enabled = False
                For intCnt = 0 To 999
                    ' The first empty slot marks the end of the filled part of the array.
                    If strAryFilename(intCnt) = "" Then
                        Exit For
                    End If
                    pclsFS.DeleteFile(strAryFilename(intCnt), clsFileSystem.FILEDELETEMODE.SendToRecycleBin)
                Next
                SetFileList()
                Me.Enabled = True
            End If
        End If
    End Sub

    Private Sub LookKey_Click(sender As System.Object, e As System.EventArgs) Handles LookKey.Click
        Dim strFilename As String = FileList.SelectedItem.ToString
        Dim dtmFiledate As Date = Nothing

        dtmFiledate = CDate(strFilename)
        strFilename = pclsMF.Format2(dtmFiledate, "yyyyMMddHHmmss")
        strFilename = pstrDataFolder & "\hmreminder" & strFilename & ".ini"
        ' BackupListWin gets the path through the shared pstrBLWFilename, so it must be set before
        ' ShowDialog, which blocks until that window closes.
        pstrBLWFilename = strFilename
        BackupListWin.ShowDialog()
    End Sub

    Private Sub EditBackupWin_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim clsC As clsControl = pclsCONTROL
        Dim strMsg As String

        ' Label2 takes LookKey's caption so its width can measure the text. All four buttons get
        ' the larger of that width plus FORMMARGIN and BUTTONWIDTH, so they share one width.
        Label2.Text = LookKey.Text
        If Label2.Width + clsC.FORMMARGIN > clsC.BUTTONWIDTH Then
            LookKey.Width = Label2.Width + clsC.FORMMARGIN
            LookKey.Height = clsC.BUTTONHEIGHT
            DeleteKey.Width = LookKey.Width
            DeleteKey.Height = clsC.BUTTONHEIGHT
            ChangeKey.Width = LookKey.Width
            ChangeKey.Height = clsC.BUTTONHEIGHT
            CloseKey.Width = LookKey.Width
            CloseKey.Height = clsC.BUTTONHEIGHT
        Else
            LookKey.Width = clsC.BUTTONWIDTH
            LookKey.Height = clsC.BUTTONHEIGHT
            DeleteKey.Width = LookKey.Width
            DeleteKey.Height = clsC.BUTTONHEIGHT
            ChangeKey.Width = LookKey.Width
            ChangeKey.Height = clsC.BUTTONHEIGHT
            CloseKey.Width = LookKey.Width
            CloseKey.Height = clsC.BUTTONHEIGHT
        End If
        clsC.Move(Label1, clsC.FORMMARGIN, clsC.FORMMARGIN, -1, -1)
        ' FileList fills the space to the left of the button column, and its width leaves room for
        ' LookKey's width plus five horizontal margins.
        clsC.Move(FileList, Label1.Left, Label1.Top + Label1.Height + clsC.FORMMARGIN_H,
                  Me.ClientRectangle.Width - (LookKey.Width + clsC.FORMMARGIN_H * 5), Me.ClientRectangle.Height - (Label1.Top + Label1.Height + clsC.FORMMARGIN_H * 3))
        clsC.Move(LookKey, FileList.Left + FileList.Width + clsC.FORMMARGIN_H, FileList.Top, -1, -1)
        clsC.Move(DeleteKey, LookKey.Left, LookKey.Top + LookKey.Height + clsC.FORMMARGIN_H, -1, -1)
        clsC.Move(ChangeKey, DeleteKey.Left, DeleteKey.Top + DeleteKey.Height + clsC.FORMMARGIN_H, -1, -1)
        ' CloseKey is aligned with the bottom of FileList instead of being stacked under
        ' ChangeKey.
        clsC.Move(CloseKey, ChangeKey.Left, FileList.Top + FileList.Height - CloseKey.Height, -1, -1)

        clsC = Nothing
        '説明テキストをセット
        strMsg = ""
        With HLPCtl
            strMsg = "存在するバックアップファイルがバックアップされた日付で一覧表示されます。"
            .SetHelpString(Label1, strMsg)
            .SetHelpString(FileList, strMsg)
            strMsg = "選択されているバックアップファイルのリマインダの設定状態を確認します。"
            .SetHelpString(LookKey, strMsg)
            strMsg = "選択されているバックアップファイルを削除（ゴミ箱に移動）します。"
            .SetHelpString(DeleteKey, strMsg)
            strMsg = "選択されているバックアップファイルをリマインダ情報ファイルに設定します。"
            .SetHelpString(ChangeKey, strMsg)
            strMsg = "このダイアログを閉じます。"
            .SetHelpString(CloseKey, strMsg)
        End With

        SetFileList()

    End Sub

    Private Sub CloseKey_Click(sender As System.Object, e As System.EventArgs) Handles CloseKey.Click
        Me.Close()
    End Sub

    Private Sub FileList_Click(sender As Object, e As System.EventArgs) Handles FileList.Click
        ' Exactly one selection is required because LookKey and ChangeKey read SelectedItem as a
        ' single file.
        If FileList.SelectedItems.Count = 1 Then
            LookKey.Enabled = True
            ChangeKey.Enabled = True
        Else
            LookKey.Enabled = False
            ChangeKey.Enabled = False
        End If
    End Sub

    Private Sub FileList_DoubleClick(sender As Object, e As System.EventArgs) Handles FileList.DoubleClick
        If FileList.SelectedItem IsNot Nothing Then
            LookKey_Click(Me, e)
        End If
    End Sub

    Private Sub FileList_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FileList.KeyDown
        Select Case e.KeyCode
            Case Windows.Forms.Keys.Delete
                ' The Delete key reuses the delete button's handler, confirmation included.
                DeleteKey_Click(Me, e)
        End Select
    End Sub

    Private Sub FileList_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles FileList.KeyUp
        If FileList.SelectedItems.Count = 1 Then
            LookKey.Enabled = True
            ChangeKey.Enabled = True
        Else
            LookKey.Enabled = False
            ChangeKey.Enabled = False
        End If
    End Sub

    Private Sub SetFileList()
        Dim strFilelist() As String = pclsFS.GetFileList(pstrDataFolder, "hmreminder*.ini")
        Dim intCnt As Integer = 0
        Dim strFilename As String = ""
        Dim strWork As String = ""

        FileList.Items.Clear()
        For intCnt = 0 To strFilelist.Length - 1
            ' An empty entry ends the scan.
            If strFilelist(intCnt) = "" Then Exit For
            strFilename = CStr(pclsFS.GetFileInfo(strFilelist(intCnt), clsFileSystem.GFIII.Name))
            ' The pattern keeps only names whose year starts with 20, which leaves out
            ' hmreminder.ini itself. For hmreminder20240105093000.ini, Mid from position 11 (just
            ' after the 10-character prefix) for 14 characters yields 20240105093000, shown as
            ' 2024年01月05日 09時30分00秒.
            If strFilename Like "hmreminder20[0-9][0-9]*.ini" Then
                strWork = Mid(strFilename, 11, 14)
                strWork = Mid(strWork, 1, 4) & "年" & Mid(strWork, 5, 2) & "月" & Mid(strWork, 7, 2) & "日 " &
                          Mid(strWork, 9, 2) & "時" & Mid(strWork, 11, 2) & "分" & Mid(strWork, 13, 2) & "秒"
                FileList.Items.Add(strWork)
            End If
        Next
        ' With no backups, all three action buttons are disabled.
        If FileList.Items.Count = 0 Then
            LookKey.Enabled = False
            ChangeKey.Enabled = False
            DeleteKey.Enabled = False
        Else
            ' With zero-padded stamps, text order is time order, so the list runs oldest first and
            ' index 0 selects the oldest backup.
            FileList.Sorted = True
            FileList.SelectedIndex = 0

            If FileList.SelectedItems.Count = 1 Then
                LookKey.Enabled = True
                ChangeKey.Enabled = True
                DeleteKey.Enabled = True
            Else
                LookKey.Enabled = False
                ChangeKey.Enabled = False
                DeleteKey.Enabled = True
            End If

        End If
    End Sub


End Class
