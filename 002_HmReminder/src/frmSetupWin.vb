''' <summary>
''' Settings dialog for the reminder program. On load it lays out five overlapping option panels
''' beside a tree, scaling the form by the measured width of one label, and fills each control from
''' the shared psttEnvInfo record. Choosing a tree node shows that node's panel and hides the
''' others, and checkbox handlers grey out or enable the inputs they govern. Pressing OK pauses
''' MainWin.RemTimer and checks the default address and any new data folder. It then moves the data,
''' log, history, body and header files into that folder, rewrites stored body-file paths, writes
''' every control back into psttEnvInfo, resumes the timer and closes. Hot-key captures stay in the
''' form's own fields until OK copies them, and closing the form records the selected tree node so
''' the next load reopens that page.
''' </summary>
Public Class frmSetupWin
    ''' <summary>
    ''' Key and modifier code captured by HotKey_KeyDown for the first shortcut. They live only in
    ''' the form until OkKey_Click copies them into psttEnvInfo, so pressing Cancel discards a new
    ''' capture. A value of zero in both means no key is assigned.
    ''' </summary>
    Private mintKeyCode As Integer = 0
    Private mintMaskKeyCode As Integer = 0
    ''' <summary>
    ''' Same pair for the second shortcut box. HotKey2_KeyDown fills it, and Load seeds it from
    ''' KeyCode2 and MaskKeyCode2.
    ''' </summary>
    Private mintKeyCode2 As Integer = 0
    Private mintMaskKeyCode2 As Integer = 0
    ''' <summary>
    ''' Tree node keys. Load adds each node with one of these as its Name, and SetupTree_AfterSelect
    ''' matches e.Node.Name against them to pick the panel to show.
    ''' </summary>
    Private Const ST_BASE As String = "BASENODE"
    Private Const ST_MAKE As String = "MAKENODE"
    Private Const ST_MAKE_BASE As String = "MAKEBASENODE"
    Private Const ST_SP As String = "SPNODE"
    Private Const ST_PW As String = "PWNODE"
    Private Const ST_EXT As String = "EXTNODE"
    ''' <summary>
    ''' Load moves all five panels to the same spot beside the tree, so each branch sets every
    ''' panel's Visible flag. Only the chosen page can then be seen.
    ''' </summary>
    Private Sub SetupTree_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles SetupTree.AfterSelect
        Select Case e.Node.Name
            Case ST_BASE
                Me.Panel1.Visible = True
                Me.Panel2.Visible = False
                Me.Panel3.Visible = False
                Me.Panel4.Visible = False
                Me.Panel5.Visible = False
            Case ST_MAKE
                Me.Panel1.Visible = False
                Me.Panel2.Visible = False
                Me.Panel3.Visible = False
                Me.Panel4.Visible = False
                Me.Panel5.Visible = True
            Case ST_MAKE_BASE
                Me.Panel1.Visible = False
                Me.Panel2.Visible = False
                Me.Panel3.Visible = False
                Me.Panel4.Visible = False
                Me.Panel5.Visible = False
            Case ST_SP
                Me.Panel1.Visible = False
                Me.Panel2.Visible = True
                Me.Panel3.Visible = False
                Me.Panel4.Visible = False
                Me.Panel5.Visible = False
            Case ST_PW
                Me.Panel1.Visible = False
                Me.Panel2.Visible = False
                Me.Panel3.Visible = True
                Me.Panel4.Visible = False
                Me.Panel5.Visible = False
            Case ST_EXT
                Me.Panel1.Visible = False
                Me.Panel2.Visible = False
                Me.Panel3.Visible = False
                Me.Panel4.Visible = True
                Me.Panel5.Visible = False
                ' The Ext page checks for the history file each time it is shown. The clear button
                ' therefore follows a file that appeared or vanished after Load ran.
                If pclsFS.CheckFile(pstrHistoryFilename) Then
                    Me.ClearHistKey.Enabled = True
                Else
                    Me.ClearHistKey.Enabled = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Saves the selected node's index under Conf/AP in pstrRemFilename so that Load can reopen the
    ''' same page. On OK, OkKey_Click has already pointed pstrRemFilename at the new data folder
    ''' before it calls Close, so the index is written to the file there.
    ''' </summary>
    Private Sub frmSetupWin_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call pclsREG.SetINIValue("Conf", "AP", Me.SetupTree.SelectedNode.Index.ToString, pstrRemFilename, False)
    End Sub
    ''' <summary>
    ''' Works in three stages: it positions every control from scaled sizes, copies each setting
    ''' from psttEnvInfo into its control and syncs the enabled states, then restores the last page
    ''' and registers help text and tooltips.
    ''' </summary>
    Private Sub frmSetupWin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "秀丸リマインダの設定"
        Dim intWk1 As Integer
        Dim intWk2 As Integer
        Dim strWk1 As String
        Dim strWk2 As String
        With pclsCONTROL
            ' dblWk1 is the scale factor, Label4's current width divided by 67. For example, a
            ' width of 84 gives about 1.254, and the form becomes 430 × 1.254 ≈ 539 pixels wide.
            ' At exactly 67 the factor stays 1 and the division is skipped.
            Dim dblWk1 As Double = 1
            If Me.Label4.Width = 67 Then
            Else
                dblWk1 = Me.Label4.Width / 67
            End If
            'フォーム幅の設定
            Me.Width = 430 * dblWk1
            'フォーム高さは選択したオプションによって調整する
            .SIZEPARAM = dblWk1
            'コントロールの設定
            Call .Move(Me.Label4, .FORMMARGIN, .FORMMARGIN, -1, -1)
            ' The tree sits under Label4, indented by FORMMARGIN. Its height is set further down
            ' to match the panels so the buttons can go beneath both.
            Call .Move(Me.SetupTree, .FORMMARGIN, (Me.Label4.Top + Me.Label4.Height) + .FORMMARGIN_H, -1, -1)
            ' Node order matters. Indices 0 to 4 are what FormClosing saves under Conf/AP, and
            ' OkKey_Click jumps to Nodes(0) for data-folder errors and Nodes(1) for a missing
            ' default address.
            Me.SetupTree.Nodes.Add(ST_BASE, "基本")
            Me.SetupTree.Nodes.Add(ST_MAKE, "作成")
            Me.SetupTree.Nodes.Add(ST_SP, "拡張")
            Me.SetupTree.Nodes.Add(ST_PW, "電源")
            Me.SetupTree.Nodes.Add(ST_EXT, "その他")
            ' Gives the tree a selection from the start. The page saved at the last close replaces
            ' it near the end of Load.
            Me.SetupTree.SelectedNode = Me.SetupTree.Nodes(0)
            'DataFolder ---------------------------------------------
            Call .Move(Me.Panel1, (Me.SetupTree.Left + Me.SetupTree.Width) + .FORMMARGIN_H, Me.SetupTree.Top, Me.ClientRectangle.Width - ((Me.SetupTree.Left + Me.SetupTree.Width) + (.FORMMARGIN_H * 3)), -1)

            ' Data-folder group: FKey is made square at the text box's height and pinned to the
            ' group's right edge. DataFolder then stretches from the left margin to just before
            ' FKey, and the group's height closes around the button.
            Me.FolderGroup.Text = "データフォルダ(&F)"
            'データフォルダグループボックスの幅を設定する
            Call .Move(Me.FolderGroup, 0, 0, Me.Panel1.ClientRectangle.Width, -1)
            'データフォルダ表示テキストを設定する
            Me.DataFolder.Text = pstrDataFolder
            'フォルダ選択ボタンを設定する
            Me.FKey.Width = Me.DataFolder.Height
            Me.FKey.Height = Me.DataFolder.Height
            ' FKey must be placed before DataFolder, because the text box's width is computed from
            ' FKey.Left.
            Call .Move(Me.FKey, Me.FolderGroup.ClientRectangle.Width - (.FORMMARGIN_H + Me.FKey.Width), (.FORMMARGIN_H * 3), -1, -1)
            'データフォルダテキストボックスを設定する
            Call .Move(Me.DataFolder, .FORMMARGIN_H, (.FORMMARGIN_H * 3), (Me.FKey.Left - (.FORMMARGIN_H * 2)), -1)
            'データフォルダグループボックスの高さを設定する
            Me.FolderGroup.Height = (Me.FKey.Top + Me.FKey.Height) + .FORMMARGIN_H

            Me.Label3.Text = "内部タイマーの動作間隔(秒)(&S):"
            ' The input goes first, offset by Label3's width so it starts just right of the label,
            ' and Label3 is then centered vertically on it. With an input 20 high at top 50 and a
            ' label 12 high, the label top is (20 − 12) / 2 + 50 = 54. The same input-then-label
            ' order repeats through the rest of the layout.
            Call .Move(Me.IntervalTimer, Me.Label3.Width + .FORMMARGIN_H, (Me.FolderGroup.Top + Me.FolderGroup.Height) + .FORMMARGIN_H, -1, -1)
            Call .Move(Me.Label3, 0, ((Me.IntervalTimer.Height - Me.Label3.Height) / 2) + Me.IntervalTimer.Top, -1, -1)
            '------------------------------------------------------'
            'リマインダ着信間隔 --------------------------------------
            Me.RunDateGroup.Text = ""
            ' The reminder run-time group sits under the interval row and spans the panel's full
            ' client width.
            Call .Move(Me.RunDateGroup, 0, (Me.IntervalTimer.Top + Me.IntervalTimer.Height) + .FORMMARGIN_H, Me.Panel1.ClientRectangle.Width, -1)

            ' Start row: the hour box follows Label5, and the minute box follows the hour box plus
            ' Label7's width and a margin, leaving room for Label7 between them. The labels are
            ' placed last so they can center on the boxes.
            Call .Move(Me.RunDateStartH, (Me.Label5.Width + .FORMMARGIN_H), (.FORMMARGIN_H * 3), -1, -1)
            Call .Move(Me.RunDateStartN, (Me.RunDateStartH.Left + Me.RunDateStartH.Width + Me.Label7.Width + .FORMMARGIN), Me.RunDateStartH.Top, -1, -1)
            Call .Move(Me.Label5, .FORMMARGIN_H, ((Me.RunDateStartH.Height - Me.Label5.Height) / 2) + Me.RunDateStartH.Top, -1, -1)
            Call .Move(Me.Label7, (Me.RunDateStartH.Left + Me.RunDateStartH.Width) + .FORMMARGIN_H, Me.Label5.Top, -1, -1)
            Call .Move(Me.Label8, (Me.RunDateStartN.Left + Me.RunDateStartN.Width) + .FORMMARGIN_H, Me.Label7.Top, -1, -1)

            ' The end row repeats the start row one box-height lower, using Label6 and Label10 in
            ' place of Label5 and Label7.
            Call .Move(Me.RunDateEndH, (Me.Label6.Width + .FORMMARGIN_H), (Me.RunDateStartH.Top + Me.RunDateStartH.Height) + .FORMMARGIN_H, -1, -1)
            Call .Move(Me.RunDateEndN, (Me.RunDateEndH.Left + Me.RunDateEndH.Width + Me.Label10.Width + .FORMMARGIN), Me.RunDateEndH.Top, -1, -1)
            Call .Move(Me.Label6, .FORMMARGIN_H, ((Me.RunDateEndH.Height - Me.Label6.Height) / 2) + Me.RunDateEndH.Top, -1, -1)
            Call .Move(Me.Label10, (Me.RunDateEndH.Left + Me.RunDateEndH.Width) + .FORMMARGIN_H, Me.Label6.Top, -1, -1)
            Call .Move(Me.Label9, (Me.RunDateEndN.Left + Me.RunDateEndN.Width) + .FORMMARGIN_H, Me.Label10.Top, -1, -1)

            ' The group's height ends one half-margin below the end-hour box, the lowest control
            ' inside it.
            Me.RunDateGroup.Height = (Me.RunDateEndH.Top + Me.RunDateEndH.Height) + .FORMMARGIN_H
            '------------------------------------------------------'
            'フォントグループ ------------------------------------------------
            Call .Move(Me.FontGroup, Me.RunDateGroup.Left, (Me.RunDateGroup.Top + Me.RunDateGroup.Height) + .FORMMARGIN_H, Me.RunDateGroup.Width, -1)
            'リマインダ一覧
            Call .Move(Me.Label14, .FORMMARGIN_H, ((Me.RLFontName.Height - Me.Label14.Height) / 2) + (.FORMMARGIN_H * 3), -1, -1)
            ' RLFontName takes the width left over after the size box, the pick button, Label16's
            ' width and four half-margins. Label16's width serves as the label column for all
            ' three font rows, so the name boxes share one left edge and one width.
            Call .Move(Me.RLFontName, Me.Label14.Left + Me.Label16.Width, (.FORMMARGIN_H * 3), Me.FontGroup.ClientRectangle.Width - (Me.RLSKey.Width + Me.RLFontSize.Width + Me.Label16.Width + (.FORMMARGIN_H * 4)), -1)
            Call .Move(Me.RLFontSize, (Me.RLFontName.Left + Me.RLFontName.Width) + .FORMMARGIN_H, Me.RLFontName.Top, -1, -1)
            Call .Move(Me.RLSKey, (Me.RLFontSize.Left + Me.RLFontSize.Width) + .FORMMARGIN_H, Me.RLFontSize.Top, -1, -1)
            'リマインダ動作ログ
            Call .Move(Me.LOGFontName, Me.RLFontName.Left, (Me.RLFontName.Top + Me.RLFontName.Height) + .FORMMARGIN_H, Me.RLFontName.Width, -1)
            Call .Move(Me.LOGFontSize, (Me.LOGFontName.Left + Me.LOGFontName.Width) + .FORMMARGIN_H, Me.LOGFontName.Top, -1, -1)
            Call .Move(Me.LOGSKey, (Me.LOGFontSize.Left + Me.LOGFontSize.Width) + .FORMMARGIN_H, Me.LOGFontSize.Top, -1, -1)
            Call .Move(Me.Label15, Me.Label14.Left, ((Me.LOGFontName.Height - Me.Label15.Height) / 2) + Me.LOGFontName.Top, -1, -1)
            'メール本文
            Call .Move(Me.BPFontName, Me.LOGFontName.Left, (Me.LOGFontName.Top + Me.LOGFontName.Height) + .FORMMARGIN_H, Me.LOGFontName.Width, -1)
            Call .Move(Me.BPFontSize, (Me.BPFontName.Left + Me.BPFontName.Width) + .FORMMARGIN_H, Me.BPFontName.Top, -1, -1)
            Call .Move(Me.BPSKey, (Me.BPFontSize.Left + Me.BPFontSize.Width) + .FORMMARGIN_H, Me.BPFontSize.Top, -1, -1)
            Call .Move(Me.Label16, Me.Label15.Left, ((Me.BPFontName.Height - Me.Label16.Height) / 2) + Me.BPFontName.Top, -1, -1)

            Me.FontGroup.Height = (Me.BPSKey.Top + Me.BPSKey.Height) + .FORMMARGIN_H
            '------------------------------------------------------------------
            'Make03 ==================================================
            'ダイアログ
            Call .Move(Me.Panel5, (Me.SetupTree.Left + Me.SetupTree.Width) + .FORMMARGIN_H, Me.SetupTree.Top, Me.ClientRectangle.Width - ((Me.SetupTree.Left + Me.SetupTree.Width) + (.FORMMARGIN_H * 3)), -1)

            ' The create-defaults page (Panel5) takes its caption width from Panel1. Both panels
            ' get the same width from the same expression, so either one gives the same result.
            Me.Label13.Text = "　リマインダ作成ダイアログの標準設定を指定します。"
            Call .Move(Me.Label13, 0, 0, Me.Panel1.ClientRectangle.Width, -1)
            'デフォルト宛先
            Call .Move(Me.DefAddressOpt, Me.Label13.Left, ((Me.DefAddress.Height - Me.DefAddressOpt.Height) / 2) + (Me.Label13.Top + Me.Label13.Height) + .FORMMARGIN_H, -1, -1)
            Call .Move(Me.DefAddress, (Me.DefAddressOpt.Left + Me.PreDayOpt.Width) + .FORMMARGIN_H, (Me.Label13.Top + Me.Label13.Height) + .FORMMARGIN_H, Me.Panel5.ClientRectangle.Width - (Me.PreDayOpt.Width + (.FORMMARGIN_H * 2)), -1)

            '書式を調整する
            Call .Move(Me.KeitaiOpt, Me.DefAddressOpt.Left, (Me.DefAddress.Top + Me.DefAddress.Height) + .FORMMARGIN_H, -1, -1)
            'タイプコンボボックスの設定
            Call .Move(Me.ProTypeOpt, Me.KeitaiOpt.Left, ((Me.ProType.Height - Me.ProTypeOpt.Height) / 2) + (Me.KeitaiOpt.Top + Me.KeitaiOpt.Height) + .FORMMARGIN_H, -1, -1)
            ' The type, action, time and pre-run combos all take DefAddress's width, one below
            ' another, each spaced by a half-margin.
            Call .Move(Me.ProType, Me.DefAddress.Left, (Me.KeitaiOpt.Top + Me.KeitaiOpt.Height) + .FORMMARGIN_H, Me.DefAddress.Width, -1)
            '動作コンボボックスの設定
            Call .Move(Me.RunTypeOpt, Me.ProTypeOpt.Left, ((Me.RunType.Height - Me.RunTypeOpt.Height) / 2) + (Me.ProType.Top + Me.ProType.Height) + .FORMMARGIN_H, -1, -1)
            Call .Move(Me.RunType, Me.ProType.Left, (Me.ProType.Top + Me.ProType.Height) + .FORMMARGIN_H, Me.ProType.Width, -1)
            '日付コンボボックスの設定
            Call .Move(Me.DayTypeOpt, Me.RunTypeOpt.Left, ((Me.DayType.Height - Me.DayTypeOpt.Height) / 2) + (Me.RunType.Top + Me.RunType.Height) + .FORMMARGIN_H, -1, -1)
            ' DayType keeps its designer width. DayTypeLabel is placed just after it and centered
            ' on it.
            Call .Move(Me.DayType, Me.RunType.Left, (Me.RunType.Top + Me.RunType.Height) + .FORMMARGIN_H, -1, -1)
            Call .Move(Me.DayTypeLabel, (Me.DayType.Left + Me.DayType.Width) + .FORMMARGIN_H, ((Me.DayType.Height - Me.DayTypeLabel.Height) / 2) + Me.DayType.Top, -1, -1)
            '時間コンボボックスの設定
            Call .Move(Me.TimeTypeOpt, Me.DayTypeOpt.Left, ((Me.TimeType.Height - Me.TimeTypeOpt.Height) / 2) + (Me.DayType.Top + Me.DayType.Height) + .FORMMARGIN_H, -1, -1)
            Call .Move(Me.TimeType, Me.DayType.Left, (Me.DayType.Top + Me.DayType.Height) + .FORMMARGIN_H, Me.RunType.Width, -1)
            'プレ実行日設定コンボボックスの設定
            Call .Move(Me.PreDayOpt, Me.TimeTypeOpt.Left, ((Me.PreDay.Height - Me.PreDayOpt.Height) / 2) + (Me.TimeType.Top + Me.TimeType.Height) + .FORMMARGIN_H, -1, -1)
            Call .Move(Me.PreDay, Me.TimeType.Left, (Me.TimeType.Top + Me.TimeType.Height) + .FORMMARGIN_H, Me.TimeType.Width, -1)
            '土曜・日曜・祝日チェックボックスの設定
            Call .Move(Me.DateDOptType2, Me.PreDayOpt.Left, (Me.PreDay.Top + Me.PreDay.Height) + .FORMMARGIN_H, -1, -1)
            '秀丸メールから呼び出された場合のみ有効にするオプションを設定する
            Call .Move(Me.HMMOpt, Me.DateDOptType2.Left, (Me.DateDOptType2.Top + Me.DateDOptType2.Height) + .FORMMARGIN_H, -1, -1)
            'Make Base ==================================================
            'ダイアログタブ
            Call .Move(Me.Panel2, (Me.SetupTree.Left + Me.SetupTree.Width) + .FORMMARGIN_H, Me.SetupTree.Top, Me.ClientRectangle.Width - ((Me.SetupTree.Left + Me.SetupTree.Width) + (.FORMMARGIN_H * 3)), -1)

            ' Shortcut page (Panel2): the group spans the panel, with the enabling checkbox at the
            ' top and one row for each shortcut box under it.
            Me.HotKeyGroup.Text = "ショートカットキー"
            Call .Move(Me.HotKeyGroup, 0, 0, Me.Panel2.ClientRectangle.Width, -1)
            'ショートカットキーを使うチェックボックス
            Me.HotKeyOpt.Text = "ショートカットキーを使う(&C)"
            Call .Move(Me.HotKeyOpt, .FORMMARGIN_H, (.FORMMARGIN_H * 3), -1, -1)
            Me.Label1.Text = "メニューの表示(&K):"
            '代理作成
            Me.Label12.Text = "リマインダの作成(&L):"

            ' HotKey starts after Label1's width and HotKey2 after Label12's width, and each is
            ' then stretched to the group's right edge less a half-margin.
            Call .Move(Me.HotKey, Me.Label1.Width + .FORMMARGIN, (Me.HotKeyOpt.Top + Me.HotKeyOpt.Height) + .FORMMARGIN_H, -1, -1)
            Me.HotKey.Width = Me.HotKeyGroup.ClientRectangle.Width - (Me.HotKey.Left + .FORMMARGIN_H)
            Call .Move(Me.Label1, .FORMMARGIN_H, ((Me.HotKey.Height - Me.Label1.Height) / 2) + Me.HotKey.Top, -1, -1)
            Call .Move(Me.HotKey2, Me.Label12.Width + .FORMMARGIN, (Me.HotKey.Top + Me.HotKey.Height) + .FORMMARGIN_H, -1, -1)
            Me.HotKey2.Width = Me.HotKeyGroup.ClientRectangle.Width - (Me.HotKey2.Left + .FORMMARGIN_H)
            Call .Move(Me.Label12, .FORMMARGIN_H, ((Me.HotKey2.Height - Me.Label12.Height) / 2) + Me.HotKey2.Top, -1, -1)
            ' Different label widths leave the two boxes starting at different x. Both are given
            ' the narrower width and the later start. For example, if Label1 is 100 wide and
            ' Label12 is 120, HotKey2 starts 20 further right and is 20 narrower, so HotKey takes
            ' HotKey2's left and width.
            If Me.HotKey.Width <> Me.HotKey2.Width Then
                If Me.HotKey.Width > Me.HotKey2.Width Then
                    Me.HotKey.Left = Me.HotKey2.Left
                    Me.HotKey.Width = Me.HotKey2.Width
                Else
                    Me.HotKey2.Left = Me.HotKey.Left
                    Me.HotKey2.Width = Me.HotKey.Width
                End If
            End If
            ' The group's height closes below HotKey2, and the skip group is stacked underneath
            ' it.
            Me.HotKeyGroup.Height = (Me.HotKey2.Top + Me.HotKey2.Height) + .FORMMARGIN_H

            'スキップ処理とする時間
            Me.SkipGroup.Text = ""
            Call .Move(Me.SkipGroup, 0, (Me.HotKeyGroup.Top + Me.HotKeyGroup.Height) + .FORMMARGIN_H, Me.Panel2.ClientRectangle.Width, -1)
            Me.Label2.Text = "スキップ処理とする経過時間(分)(&M):"
            ' The minutes box follows Label2, and the unsent-mail checkbox goes one row below
            ' inside the same group.
            Call .Move(Me.OverDate, .FORMMARGIN + Me.Label2.Width, (.FORMMARGIN_H * 3), -1, -1)
            Call .Move(Me.Label2, .FORMMARGIN_H, ((Me.OverDate.Height - Me.Label2.Height) / 2) + Me.OverDate.Top, -1, -1)
            Call .Move(Me.SkipUnsentMail, .FORMMARGIN_H, (Me.OverDate.Top + Me.OverDate.Height) + .FORMMARGIN_H, -1, -1)
            Me.SkipGroup.Height = (Me.SkipUnsentMail.Top + Me.SkipUnsentMail.Height) + .FORMMARGIN_H

            ' These two checkboxes sit at the panel's left edge, outside any group, under the skip
            ' group.
            Me.EditOpt.Text = "本文ファイルの編集にはテキストエディタを使用する(&E)"
            Call .Move(Me.EditOpt, 0, (Me.SkipGroup.Top + Me.SkipGroup.Height) + .FORMMARGIN_H, -1, -1)
            Me.SendModeOpt.Text = "秀丸メールのマクロを実行しないで送信する(&M)"
            Call .Move(Me.SendModeOpt, 0, (Me.EditOpt.Top + Me.EditOpt.Height) + .FORMMARGIN_H, -1, -1)

            'Power ==================================================
            'パソコン電源
            Call .Move(Me.Panel3, (Me.SetupTree.Left + Me.SetupTree.Width) + .FORMMARGIN_H, Me.SetupTree.Top, Me.ClientRectangle.Width - ((Me.SetupTree.Left + Me.SetupTree.Width) + (.FORMMARGIN_H * 3)), -1)

            ' Power page (Panel3): PowerOpt sits at the top left, and the resume-seconds input is
            ' indented by FORMMARGIN plus Label11's width.
            Call .Move(Me.PowerOpt, 0, 0, -1, -1)
            Call .Move(Me.ResumeTimeOpt, .FORMMARGIN + Me.Label11.Width + .FORMMARGIN_H, (Me.PowerOpt.Top + Me.PowerOpt.Height) + .FORMMARGIN_H, -1, -1)
            Call .Move(Me.Label11, .FORMMARGIN, ((Me.ResumeTimeOpt.Height - Me.Label11.Height) / 2) + Me.ResumeTimeOpt.Top, -1, -1)

            Me.PowerOpt.Text = "PCがサスペンド状態でもリマインダの実行を行う(&W)"
            Me.PowerModeGroup.Text = "リマインダ実行後の動作"
            Me.PowerModeOpt2.Text = "PCをスタンバイまたはスリープモードにする(&S)"
            Me.PowerModeOpt3.Text = "PCを休止状態にする(&H)"

            Call .Move(Me.PowerModeOpt1, .FORMMARGIN_H, (.FORMMARGIN_H * 3), -1, -1)
            Call .Move(Me.PowerModeOpt2, Me.PowerModeOpt1.Left, (Me.PowerModeOpt1.Top + Me.PowerModeOpt1.Height) + .FORMMARGIN_H, -1, -1)
            Call .Move(Me.PowerModeOpt3, Me.PowerModeOpt2.Left, (Me.PowerModeOpt2.Top + Me.PowerModeOpt2.Height) + .FORMMARGIN_H, -1, -1)
            ' PowerModeGroup is sized last. Its height comes from the bottom of PowerModeOpt3,
            ' whose position was already set relative to the group, so the three radio buttons fit
            ' inside it.
            Call .Move(Me.PowerModeGroup, .FORMMARGIN, (Me.ResumeTimeOpt.Top + Me.ResumeTimeOpt.Height) + .FORMMARGIN_H, Me.Panel3.ClientRectangle.Width - .FORMMARGIN, (Me.PowerModeOpt3.Top + Me.PowerModeOpt3.Height) + .FORMMARGIN_H)

            'Ext ===================================================='============
            'その他
            Call .Move(Me.Panel4, (Me.SetupTree.Left + Me.SetupTree.Width) + .FORMMARGIN_H, Me.SetupTree.Top, Me.ClientRectangle.Width - ((Me.SetupTree.Left + Me.SetupTree.Width) + (.FORMMARGIN_H * 3)), -1)

            Me.ClearHistKey.Text = "宛先の履歴を消去する(&C)"
            ' DLabel is used to measure text: after it takes the button caption, its width plus
            ' FORMMARGIN becomes the button's width, raised to at least BUTTONWIDTH. The same
            ' measuring step sizes the OK and Cancel buttons below.
            Me.DLabel.Text = Me.ClearHistKey.Text
            'ボタンの大きさを調整するためのラベルに文字設定する()
            Me.ClearHistKey.Width = Me.DLabel.Width + .FORMMARGIN

            If Me.ClearHistKey.Width < .BUTTONWIDTH Then Me.ClearHistKey.Width = .BUTTONWIDTH
            Call .Move(Me.ClearHistKey, 0, 0, -1, .BUTTONHEIGHT)

            ' All five panels and the tree take Panel1's height, which ends at the font group.
            ' Every page therefore has the same box, and the buttons placed under the tree clear
            ' all of them.
            Me.Panel1.Height = (Me.FontGroup.Top + Me.FontGroup.Height) + .FORMMARGIN_H
            Me.Panel5.Height = Me.Panel1.Height
            Me.Panel2.Height = Me.Panel1.Height
            Me.Panel3.Height = Me.Panel1.Height
            Me.Panel4.Height = Me.Panel1.Height
            Me.SetupTree.Height = Me.Panel1.Height

            'COMMAND BUTTON----------------------------------------------------------
            Me.OkKey.Text = "ＯＫ"
            ' OK is sized to its caption's measured width plus a margin, with BUTTONWIDTH as the
            ' minimum.
            Me.DLabel.Text = Me.OkKey.Text
            Me.OkKey.Width = Me.DLabel.Width + .FORMMARGIN
            If Me.OkKey.Width < .BUTTONWIDTH Then Me.OkKey.Width = .BUTTONWIDTH

            Me.CancelKey.Text = "キャンセル"
            Me.DLabel.Text = Me.CancelKey.Text
            Me.CancelKey.Width = Me.DLabel.Width + .FORMMARGIN
            If Me.CancelKey.Width < .BUTTONWIDTH Then Me.CancelKey.Width = .BUTTONWIDTH

            Me.HelpKey.Width = Me.DLabel.Width + .FORMMARGIN
            If Me.HelpKey.Width < .BUTTONWIDTH Then Me.HelpKey.Width = .BUTTONWIDTH
            'ヘルプボタンの位置 
            Call .Move(Me.HelpKey, Me.ClientRectangle.Width - (Me.HelpKey.Width + .FORMMARGIN), Me.SetupTree.Top + Me.SetupTree.Height + .FORMMARGIN_H, -1, .BUTTONHEIGHT)
            'キャンセルボタン
            Call .Move(Me.CancelKey, Me.HelpKey.Left - (Me.CancelKey.Width + .FORMMARGIN_H), Me.HelpKey.Top, -1, .BUTTONHEIGHT)
            'OKボタン
            Call .Move(Me.OkKey, Me.CancelKey.Left - (Me.OkKey.Width + .FORMMARGIN_H), Me.CancelKey.Top, -1, .BUTTONHEIGHT)
            ' The form's height is the bottom of the button row plus both margins and the
            ' title-bar height from GetFormTitleHeight, so the buttons sit just inside the client
            ' area.
            Me.Height = Me.CancelKey.Top + Me.CancelKey.Height + .FORMMARGIN + .FORMMARGIN_H + .GetFormTitleHeight
        End With
        ' With these set, Enter clicks OkKey and Esc clicks CancelKey, as on a standard dialog.
        Me.AcceptButton = Me.OkKey
        Me.CancelButton = Me.CancelKey

        '---------------------------------------------------------
        If psttEnvInfo.HotKeyOpt Then
            ' The enabled and colour state is set here directly as well as in
            ' HotKeyOpt_CheckedChanged. Assigning Checked the value it already has raises no
            ' change event, so the handler alone could leave the boxes out of step.
            Me.HotKeyOpt.Checked = True
            Me.HotKey.Enabled = True
            Me.Label1.Enabled = True
            Me.HotKey2.Enabled = True
            Me.Label12.Enabled = True
            Me.HotKey.BackColor = SystemColors.Window
            Me.HotKey2.BackColor = SystemColors.Window
        Else
            Me.HotKeyOpt.Checked = False
            Me.HotKey.Enabled = False
            Me.Label1.Enabled = False
            Me.HotKey2.Enabled = False
            Me.Label12.Enabled = False
            Me.HotKey.BackColor = SystemColors.Control
            Me.HotKey2.BackColor = SystemColors.Control
        End If
        '１つめ
        If psttEnvInfo.KeyCode <> 0 Then
            ' A stored KeyCode of zero leaves both fields at 0 and the box empty. OK then writes
            ' the zeros back, so "no shortcut" is kept.
            mintKeyCode = psttEnvInfo.KeyCode
            mintMaskKeyCode = psttEnvInfo.MaskKeyCode
            Me.HotKey.Text = pclsMF.ConvKeyCodeToText(mintKeyCode, mintMaskKeyCode)
        End If
        '２つめ
        If psttEnvInfo.KeyCode2 <> 0 Then
            mintKeyCode2 = psttEnvInfo.KeyCode2
            mintMaskKeyCode2 = psttEnvInfo.MaskKeyCode2
            Me.HotKey2.Text = pclsMF.ConvKeyCodeToText(mintKeyCode2, mintMaskKeyCode2)
        End If
        'スキップ処理とする時間
        intWk1 = 0
        ' OverDate is stored as a negative count of minutes and shown as positive. A stored −30
        ' displays as 30, and OkKey_Click negates it again on save. Zero passes through both ways
        ' unchanged.
        intWk1 = psttEnvInfo.OverDate
        If intWk1 < 0 Then intWk1 = 0 - psttEnvInfo.OverDate
        Me.OverDate.Value = intWk1

        '内部タイマーの時間
        intWk1 = psttEnvInfo.IntervalTimer / 1000
        If intWk1 < 10 Then
            intWk1 = 10
        ElseIf intWk1 > 3600 Then
            intWk1 = 3600
        End If
        Me.IntervalTimer.Value = intWk1
        'シグナル時間設定
        If psttEnvInfo.RunDateOpt = 1 Then
            ' Only RunDateOpt = 1 loads the saved start and end times. Any other value unchecks
            ' the option and zeroes all four boxes.
            Me.RunDateOpt.Checked = True
            Me.RunDateStartH.Value = psttEnvInfo.RunDateStartH
            Me.RunDateStartN.Value = psttEnvInfo.RunDateStartN
            Me.RunDateEndH.Value = psttEnvInfo.RunDateEndH
            Me.RunDateEndN.Value = psttEnvInfo.RunDateEndN
        Else
            Me.RunDateOpt.Checked = False
            Me.RunDateStartH.Value = 0
            Me.RunDateStartN.Value = 0
            Me.RunDateEndH.Value = 0
            Me.RunDateEndN.Value = 0
        End If
        ' Calls the handler directly so the labels and boxes take the right enabled state even
        ' when assigning Checked fired no change event.
        Call RunDateOpt_CheckStateChanged(Me.RunDateOpt, e)

        '編集にはテキストエディタを使用する
        Select Case psttEnvInfo.EditMode
            ' Only 0 and 1 are handled. Any other EditMode leaves EditOpt as the designer set it.
            Case 0
                Me.EditOpt.Checked = False
            Case 1
                Me.EditOpt.Checked = True
        End Select
        ' The send-mode option is usable only when pclsTK.VersionInt is nonzero and at least 5360.
        ' Otherwise it is cleared and disabled, and OkKey_Click then saves SendModeOpt as False.
        intWk2 = pclsTK.VersionInt
        If intWk2 = 0 Then
            Me.SendModeOpt.Checked = False
            Me.SendModeOpt.Enabled = False
        Else
            If (5360 <= intWk2) Then
                If psttEnvInfo.SendModeOpt Then
                    Me.SendModeOpt.Checked = True
                Else
                    Me.SendModeOpt.Checked = False
                End If
                Me.SendModeOpt.Enabled = True
            Else
                Me.SendModeOpt.Checked = False
                Me.SendModeOpt.Enabled = False
            End If
        End If
        'スキップ処理:
        Select Case psttEnvInfo.SkipOpt
            ' SkipOpt 0 greys the minutes input and the unsent-mail box, and 1 enables them. Any
            ' other value leaves the designer state.
            Case 0
                Me.SkipOpt.Checked = False
                Me.Label2.Enabled = False
                Me.OverDate.Enabled = False
                Me.SkipUnsentMail.Enabled = False
            Case 1
                Me.SkipOpt.Checked = True
                Me.Label2.Enabled = True
                Me.OverDate.Enabled = True
                Me.SkipUnsentMail.Enabled = True
        End Select
        ' SkipUnsentMail is loaded whatever SkipOpt holds, so the box keeps its saved tick even
        ' while greyed.
        If psttEnvInfo.SkipUnsentMail Then
            Me.SkipUnsentMail.Checked = True
        Else
            Me.SkipUnsentMail.Checked = False
        End If

        'パソコンの電源を入れる
        If psttEnvInfo.PowerOpt Then
            ' Enables PowerModeGroup here for the same reason as the shortcut block: an unchanged
            ' Checked value raises no CheckedChanged.
            Me.PowerOpt.Checked = True
            Me.PowerModeGroup.Enabled = True
        Else
            Me.PowerOpt.Checked = False
            Me.PowerModeGroup.Enabled = False
        End If

        Select Case psttEnvInfo.PowerModeOpt
            ' Any value outside 1–3 falls back to the first radio button, matching the fallback
            ' OkKey_Click uses when no button is checked.
            Case 1
                Me.PowerModeOpt1.Checked = True
            Case 2
                Me.PowerModeOpt2.Checked = True
            Case 3
                Me.PowerModeOpt3.Checked = True
            Case Else
                Me.PowerModeOpt1.Checked = True
        End Select
        Me.ResumeTimeOpt.Value = psttEnvInfo.ResumeTimeOpt

        'デフォルト宛先
        If psttEnvInfo.DefAddressOpt Then
            ' The address text is loaded even when the option is off, so the user sees the greyed
            ' value. OkKey_Click stores an empty address whenever the option is unchecked.
            Me.DefAddressOpt.Checked = True
            Me.DefAddress.BackColor = SystemColors.Window
            Me.DefAddress.Enabled = True
        Else
            Me.DefAddressOpt.Checked = False
            Me.DefAddress.BackColor = SystemColors.Control
            Me.DefAddress.Enabled = False
        End If
        Me.DefAddress.Text = psttEnvInfo.DefAddress

        ' The history-clear button is enabled only while the history file exists.
        If pclsFS.CheckFile(pstrHistoryFilename) Then
            Me.ClearHistKey.Enabled = True
        Else
            Me.ClearHistKey.Enabled = False
        End If

        With psttEnvInfo
            '秀丸メールから呼び出された時のみ有効にする 
            If .HMMOpt Then
                HMMOpt.CheckState = CheckState.Checked
            Else
                HMMOpt.CheckState = CheckState.Unchecked
            End If
            '自動折り返し部分に改行コードを入れない
            KeitaiOpt.CheckState = CheckState.Unchecked
            ' The checkbox is reset first, then set only if the stored flag is on.
            If .KeitaiOpt Then KeitaiOpt.CheckState = CheckState.Checked
            'タイプコンボボックス設定
            Me.ProType.SelectedIndex = 0
            ' −1 means no default: the checkbox is cleared and the combo greyed but left at index
            ' 0, so turning the option on later shows the first item.
            If .ProType = -1 Then
                ProTypeOpt.CheckState = CheckState.Unchecked
                Me.ProType.BackColor = SystemColors.Control
                Me.ProType.Enabled = False
            Else
                ProTypeOpt.CheckState = CheckState.Checked
                ' A stored index larger than the item count is cut to the last item. Otherwise the
                ' stored index is selected directly.
                If ProType.Items.Count < .ProType Then
                    Me.ProType.SelectedIndex = Me.ProType.Items.Count - 1
                Else
                    Me.ProType.SelectedIndex = .ProType
                End If
                Me.ProType.BackColor = SystemColors.Window
                Me.ProType.Enabled = True
            End If
            '動作コンボボックス設定
            Me.RunType.SelectedIndex = 0
            ' Same −1 handling and index limit as ProType, applied to the action combo.
            If .RunType = -1 Then
                RunTypeOpt.CheckState = CheckState.Unchecked
                Me.RunType.BackColor = SystemColors.Control
                Me.RunType.Enabled = False
            Else
                RunTypeOpt.CheckState = CheckState.Checked
                If RunType.Items.Count < .RunType Then
                    Me.RunType.SelectedIndex = Me.RunType.Items.Count - 1
                Else
                    Me.RunType.SelectedIndex = .RunType
                End If
                Me.RunType.BackColor = SystemColors.Window
                Me.RunType.Enabled = True
            End If
            '日付コンボボックス設定
            Me.DayType.Value = 1
            ' Both −1 and 0 mean no default day. Larger values are capped at 1000, and the box
            ' starts at 1 so enabling it later shows 1.
            If .DayType = -1 Or .DayType = 0 Then
                DayTypeOpt.CheckState = CheckState.Unchecked
                Me.DayType.BackColor = SystemColors.Control
                Me.DayType.Enabled = False
            Else
                DayTypeOpt.CheckState = CheckState.Checked
                If .DayType > 1000 Then
                    Me.DayType.Value = 1000
                Else
                    Me.DayType.Value = .DayType
                End If
                Me.DayType.BackColor = SystemColors.Window
                Me.DayType.Enabled = True
            End If
            '時間コンボボックス設定
            Me.TimeType.SelectedIndex = 0
            ' Same −1 handling and index limit, applied to the time combo.
            If .TimeType = -1 Then
                TimeTypeOpt.CheckState = CheckState.Unchecked
                Me.TimeType.BackColor = SystemColors.Control
                Me.TimeType.Enabled = False
            Else
                TimeTypeOpt.CheckState = CheckState.Checked
                If TimeType.Items.Count < .TimeType Then
                    Me.TimeType.SelectedIndex = Me.TimeType.Items.Count - 1
                Else
                    Me.TimeType.SelectedIndex = .TimeType
                End If
                Me.TimeType.BackColor = SystemColors.Window
                Me.TimeType.Enabled = True
            End If
            'プレ実行日コンボボックス設定
            Me.PreDay.SelectedIndex = 0
            ' Same −1 handling and index limit, applied to the pre-run combo.
            If .PreDay = -1 Then
                PreDayOpt.CheckState = CheckState.Unchecked
                Me.PreDay.BackColor = SystemColors.Control
                Me.PreDay.Enabled = False
            Else
                PreDayOpt.CheckState = CheckState.Checked
                If PreDay.Items.Count < .PreDay Then
                    Me.PreDay.SelectedIndex = Me.PreDay.Items.Count - 1
                Else
                    Me.PreDay.SelectedIndex = .PreDay
                End If
                Me.PreDay.BackColor = SystemColors.Window
                Me.PreDay.Enabled = True
            End If
            '土曜・日曜・祝日チェックボックスの設定
            If .DateDOptType2 Then
                Me.DateDOptType2.CheckState = CheckState.Checked
            Else
                Me.DateDOptType2.CheckState = CheckState.Unchecked
            End If

            ' Font names and sizes go into the text boxes as they are. The pick buttons later read
            ' the size back with CSng.
            Me.RLFontName.Text = .RLFontName
            Me.RLFontSize.Text = .RLFontSize
            Me.LOGFontName.Text = .LOGFontName
            Me.LOGFontSize.Text = .LOGFontSize
            Me.BPFontName.Text = .BPFontName
            Me.BPFontSize.Text = .BPFontSize
        End With

        ' Restores the page saved at the last close. When the key is missing, the default "0"
        ' selects the first node.
        strWk1 = ""
        Call pclsREG.GetINIValue("Conf", "AP", "0", strWk1, pstrRemFilename)
        Me.SetupTree.SelectedNode = Me.SetupTree.Nodes(CInt(strWk1))

        '------------------------------------------------------
        AddHandler HotKeyOpt.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        ' These five controls answer F1 through RequestPopupHelp, which looks up the help text
        ' registered with HLPCtl further down.
        AddHandler Label1.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler HotKey.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler Label2.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        AddHandler OverDate.HelpRequested, New System.Windows.Forms.HelpEventHandler(AddressOf RequestPopupHelp)
        ' Delays are in milliseconds: the tip shows after 1 second, stays for 5 seconds, and
        ' reappears after 0.5 seconds when moving between tipped controls.
        Dim TT As New ToolTip
        TT.AutoPopDelay = 5000
        TT.InitialDelay = 1000
        TT.ReshowDelay = 500
        TT.SetToolTip(Me.Label11, "リマインダ実行時間の何秒前に復帰するかを指定します。")
        TT.SetToolTip(Me.ResumeTimeOpt, "リマインダ実行時間の何秒前に復帰するかを指定します。")

        '------------------------------------------------------
        strWk2 = ""
        ' Registers a help string for each control. RequestPopupHelp fetches it with GetHelpString
        ' for the control that raised the request. Labels and their inputs share one string so F1
        ' on either shows the same text.
        With Me.HLPCtl
            strWk2 = My.Application.Info.Title & "で使用する各データファイルを保存する"
            strWk2 = strWk2 & "フォルダを指定します。"
            Call .SetHelpString(Me.DataFolder, strWk2)
            '-----------------------------------------------------
            strWk2 = My.Application.Info.Title & "のメニューを表示するためのショートカットキーの使用、未使用を設定します。"
            Call .SetHelpString(Me.HotKeyOpt, strWk2)
            strWk2 = "メニュー表示に使用するショートカットキーを設定します。" & vbNewLine
            strWk2 = strWk2 & "使用するショートカットキーを押して設定します。"
            Call .SetHelpString(Me.Label1, strWk2)
            Call .SetHelpString(Me.HotKey, strWk2)
            '-----------------------------------------------------
            strWk2 = "リマインダ作成ダイアログ表示に使用するショートカットキーを設定します。" & vbNewLine
            strWk2 = strWk2 & "使用するショートカットキーを押して設定します。"
            Call .SetHelpString(Me.Label12, strWk2)
            Call .SetHelpString(Me.HotKey2, strWk2)
            '-----------------------------------------------------
            strWk2 = "リマインダ実行時に指定時間が過ぎてしまっているリマインダを実行せずに"
            strWk2 = strWk2 & "スキップ処理を行うかどうかを設定します。"
            Call .SetHelpString(Me.SkipOpt, strWk2)
            strWk2 = My.Application.Info.Title & "起動時に、設定されているリマインダの中で、ここで設定されている"
            strWk2 = strWk2 & "時間が実行時間よりも経過してしまっている場合、"
            strWk2 = strWk2 & "リマインダ処理を行わずスキップします。"
            Call .SetHelpString(Me.Label2, strWk2)
            Call .SetHelpString(Me.OverDate, strWk2)
            '-----------------------------------------------------
            strWk2 = My.Application.Info.Title & "の内部タイマーの動作間隔を秒で指定します。" & vbNewLine
            strWk2 = strWk2 & "10秒～3600秒までの時間を指定できます。" & vbNewLine
            strWk2 = strWk2 & "あまり長い間隔を指定するとリマインダ送信時間のずれが大きくなります。"
            Call .SetHelpString(Me.Label3, strWk2)
            Call .SetHelpString(Me.IntervalTimer, strWk2)

            '-----------------------------------------------------
            strWk2 = "本文ファイルの編集に" & My.Application.Info.Title & "内蔵の"
            strWk2 = strWk2 & "簡易エディタを使用せずに普段利用している"
            strWk2 = strWk2 & "テキストエディタを利用する場合にチェックします。"
            Call .SetHelpString(Me.EditOpt, strWk2)
            '-----------------------------------------------------
            strWk2 = "リマインダ実行時間にパソコンがスタンバイ、スリープ、休止状態の場合、"
            strWk2 = strWk2 & "パソコンを復帰させてリマインダ処理を行うかどうかを指定します。"
            Call .SetHelpString(Me.PowerOpt, strWk2)
            '-----------------------------------------------------
            strWk2 = "パソコンを復帰してリマインダ処理を行った後の動作を指定します。"
            Call .SetHelpString(Me.PowerModeGroup, strWk2)
            Call .SetHelpString(Me.PowerModeOpt1, strWk2)
            Call .SetHelpString(Me.PowerModeOpt2, strWk2)
            Call .SetHelpString(Me.PowerModeOpt3, strWk2)
            '-----------------------------------------------------
            strWk2 = "サスペンドモードから復帰する際に、実行予定のリマインダ実行時間の何秒前に復帰するかを指定します。" & vbNewLine
            strWk2 = strWk2 & "60秒～300秒までの時間を指定することができます。" & vbNewLine
            strWk2 = strWk2 & "環境によって調節してください。"
            Call .SetHelpString(Me.Label11, strWk2)
            Call .SetHelpString(Me.ResumeTimeOpt, strWk2)
            Call .SetHelpString(Me.DefAddress, strWk2)
            '-----------------------------------------------------
            strWk2 = "スキップ処理されたリマインダを秀丸メールの未送信フォルダに保存するかどうかを指定します。" & vbNewLine
            Call .SetHelpString(Me.SkipUnsentMail, strWk2)
            '-----------------------------------------------------
            strWk2 = "リマインダ作成ダイアログの初期設定の適用を秀丸メールから呼び出された時だけ適用するかどうかのオプション。"
            Call .SetHelpString(Me.HMMOpt, strWk2)
            '-----------------------------------------------------
            strWk2 = "宛先に標準設定を適用します。"
            Call .SetHelpString(Me.DefAddressOpt, strWk2)
            strWk2 = "宛先に標準設定するメールアドレスを入力します。"
            Call .SetHelpString(Me.DefAddress, strWk2)
            '-----------------------------------------------------
            strWk2 = "実行タイプに標準設定を適用します。"
            Call .SetHelpString(Me.ProTypeOpt, strWk2)
            strWk2 = "実行タイプに標準設定する設定を選択します。"
            Call .SetHelpString(Me.ProType, strWk2)
            '-----------------------------------------------------
            strWk2 = "動作タイプに標準設定を適用します。"
            Call .SetHelpString(Me.RunTypeOpt, strWk2)
            strWk2 = "動作タイプに標準設定する設定を選択します。"
            Call .SetHelpString(Me.RunType, strWk2)
            '-----------------------------------------------------
            strWk2 = "日付に標準設定を適用します。"
            Call .SetHelpString(Me.DayTypeOpt, strWk2)
            strWk2 = "標準設定とする日付を選択します。"
            Call .SetHelpString(Me.DayType, strWk2)
            '-----------------------------------------------------
            strWk2 = "時間に標準設定を適用します。"
            Call .SetHelpString(Me.TimeTypeOpt, strWk2)
            strWk2 = "標準設定とする時間を選択します。"
            Call .SetHelpString(Me.TimeType, strWk2)
            '-----------------------------------------------------
            strWk2 = "プレ実行に標準設定を適用します。"
            Call .SetHelpString(Me.PreDayOpt, strWk2)
            strWk2 = "標準設定するプレ実行を選択します。"
            Call .SetHelpString(Me.PreDay, strWk2)
            '-----------------------------------------------------
            strWk2 = "土曜・日曜・祝日は実行しないの標準設定を選択します。"
            Call .SetHelpString(Me.DateDOptType2, strWk2)
            '-----------------------------------------------------
            strWk2 = "自動折り返し部分に改行コードを入れないの標準設定を選択します。"
            Call .SetHelpString(Me.KeitaiOpt, strWk2)
            '-----------------------------------------------------
            strWk2 = "秀丸リマインダが実行している時間を設定します。"
            Call .SetHelpString(Me.RunDateOpt, strWk2)
            '-----------------------------------------------------
            strWk2 = "秀丸リマインダが起動される時間を設定します。"
            Call .SetHelpString(Me.Label5, strWk2)
            Call .SetHelpString(Me.RunDateStartH, strWk2)
            Call .SetHelpString(Me.Label7, strWk2)
            Call .SetHelpString(Me.RunDateStartN, strWk2)
            Call .SetHelpString(Me.Label8, strWk2)
            '-----------------------------------------------------
            strWk2 = "秀丸リマインダが終了される時間を設定します。"
            Call .SetHelpString(Me.Label6, strWk2)
            Call .SetHelpString(Me.RunDateEndH, strWk2)
            Call .SetHelpString(Me.Label10, strWk2)
            Call .SetHelpString(Me.RunDateEndN, strWk2)
            '-----------------------------------------------------
            strWk2 = "各ダイアログのフォントとフォントサイズを設定します。"
            Call .SetHelpString(Me.Label14, strWk2)
            Call .SetHelpString(Me.Label15, strWk2)
            Call .SetHelpString(Me.Label16, strWk2)
            Call .SetHelpString(Me.RLFontName, strWk2)
            Call .SetHelpString(Me.RLFontSize, strWk2)
            Call .SetHelpString(Me.RLSKey, strWk2)
            Call .SetHelpString(Me.LOGFontName, strWk2)
            Call .SetHelpString(Me.LOGFontSize, strWk2)
            Call .SetHelpString(Me.LOGSKey, strWk2)
            Call .SetHelpString(Me.BPFontName, strWk2)
            Call .SetHelpString(Me.BPFontSize, strWk2)
            Call .SetHelpString(Me.BPSKey, strWk2)
        End With
        Me.Activate()
    End Sub
    ''' <summary>
    ''' Shows the popup text registered for the sender and marks the event handled. A control with
    ''' no string opens a fixed topic in the help file instead.
    ''' </summary>
    Private Sub RequestPopupHelp(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        Dim strWk1 As String
        strWk1 = Me.HLPCtl.GetHelpString(CType(sender, Control))
        If strWk1 <> "" Then
            Call pclsMF.ShowPopupHelp(sender, strWk1)
            hlpevent.Handled = True
        Else
            '相当するヘルプのリンク先を参照する
            System.Windows.Forms.Help.ShowHelp(sender, pstrHelpFilename, HelpNavigator.Topic, "/html/HELPC_BODYPRO.html")
        End If
    End Sub
    ''' <summary>
    ''' Closes without touching psttEnvInfo. FormClosing still saves the current page index.
    ''' </summary>
    Private Sub CancelKey_Click(sender As Object, e As EventArgs) Handles CancelKey.Click
        Call Me.Close()
    End Sub
    ''' <summary>
    ''' Every early exit turns RemTimer back on before returning, so an error message never leaves
    ''' the reminders frozen. The data-folder block runs only when the folder text differs, ignoring
    ''' case. The settings copy at the end runs on every successful path.
    ''' </summary>
    Private Sub OkKey_Click(sender As Object, e As EventArgs) Handles OkKey.Click
        Dim intWk1 As Integer
        Dim strWk1 As String
        Dim strWk2, strWk3 As String
        'リマインダを一時凍結する
        With MainWin
            ' Stops the reminder timer so no reminder fires while files are checked, moved and
            ' rewritten.
            .RemTimer.Enabled = False
        End With

        If Me.DefAddressOpt.Checked = True Then
            If Me.DefAddress.Text = "" Then
                strWk3 = "　標準メールアドレスを使う設定になっていますが"
                strWk3 = strWk3 & "標準メールアドレスが入力されていません。"
                MsgBox(strWk3, MsgBoxStyle.Critical, My.Application.Info.Title)
                ' Node 1 is the create-defaults page, where DefAddress lives, so the user lands on
                ' the empty field.
                Me.SetupTree.SelectedNode = Me.SetupTree.Nodes(1)
                Me.DefAddress.Focus()
                'リマインダの凍結を解除する
                MainWin.RemTimer.Enabled = True
                Exit Sub
            End If
        End If

        'データフォルダの設定
        If LCase(pstrDataFolder) <> LCase(Me.DataFolder.Text) Then
            '新しいデータフォルダが書き込み可能であるか確認する
            If pclsFS.CheckFolder(Me.DataFolder.Text) = False Then
                'フォルダチェック
                If pclsFS.CreateFolder(Me.DataFolder.Text) = False Then
                    ' The folder did not exist and could not be created, so the dialog returns to
                    ' the base page for another choice.
                    strWk3 = "　指定のフォルダはファイルへのアクセス権が無い可能性が"
                    strWk3 = strWk3 & "あります。" & vbNewLine
                    strWk3 = strWk3 & "　他のフォルダを指定してください。"
                    MsgBox(strWk3, MsgBoxStyle.Critical, My.Application.Info.Title)
                    Me.SetupTree.SelectedNode = Me.SetupTree.Nodes(0)
                    Me.DataFolder.Focus()
                    'リマインダの凍結を解除する
                    MainWin.RemTimer.Enabled = True
                    Exit Sub
                End If
                ' Checks again after a reported successful create, in case the new folder still
                ' cannot be seen.
                If pclsFS.CheckFolder(Me.DataFolder.Text) = False Then
                    strWk3 = "　指定のフォルダはファイルへのアクセス権が無い可能性が"
                    strWk3 = strWk3 & "あります。" & vbNewLine
                    strWk3 = strWk3 & "　他のフォルダを指定してください。"
                    MsgBox(strWk3, MsgBoxStyle.Critical, My.Application.Info.Title)
                    Me.SetupTree.SelectedNode = Me.SetupTree.Nodes(0)
                    Me.DataFolder.Focus()
                    'リマインダの凍結を解除する
                    MainWin.RemTimer.Enabled = True
                    Exit Sub
                End If
            End If
            'ここではファイルに書込めるかだけ確認する
            strWk2 = ""
            ' A throwaway file in the new folder proves it can be written. Any leftover copy is
            ' deleted first so the write starts fresh, and it is deleted again afterwards.
            strWk1 = Me.DataFolder.Text & "\___d.ini"
            If pclsFS.CheckFile(strWk1) Then
                If pclsFS.DeleteFile(strWk1, clsFileSystem.FILEDELETEMODE.NoMessage) = False Then
                    strWk3 = "　指定のフォルダはファイルへのアクセス権が無い可能性が"
                    strWk3 = strWk3 & "あります。" & vbNewLine
                    strWk3 = strWk3 & "　他のフォルダを指定してください。"
                    MsgBox(strWk3, MsgBoxStyle.Critical, My.Application.Info.Title)
                    Me.SetupTree.SelectedNode = Me.SetupTree.Nodes(0)
                    Me.DataFolder.Focus()
                    'リマインダの凍結を解除する
                    MainWin.RemTimer.Enabled = True
                    Exit Sub
                End If
            End If
            ' Writes a short text in SHIFTJIS. Failure to write is treated like a missing access
            ' right.
            If pclsFS.TextFileWrite(strWk1, "HMR TEST", False, clsFileSystem.FILEENCODETYPE.SHIFTJIS) = False Then
                strWk3 = "　指定のフォルダはファイルへのアクセス権が無い可能性が"
                strWk3 = strWk3 & "あります。" & vbNewLine
                strWk3 = strWk3 & "　他のフォルダを指定してください。"
                MsgBox(strWk3, MsgBoxStyle.Critical, My.Application.Info.Title)
                Me.SetupTree.SelectedNode = Me.SetupTree.Nodes(0)
                Me.DataFolder.Focus()
                'リマインダの凍結を解除する
                MainWin.RemTimer.Enabled = True
                Exit Sub
            End If
            'ファイル書込テストファイル削除
            If pclsFS.DeleteFile(strWk1, clsFileSystem.FILEDELETEMODE.NoMessage) = False Then
                ' Failure to remove the test file also rejects the folder, since the later moves
                ' need delete rights too.
                strWk3 = "　指定のフォルダはファイルへのアクセス権が無い可能性が"
                strWk3 = strWk3 & "あります。" & vbNewLine
                strWk3 = strWk3 & "　他のフォルダを指定してください。"
                MsgBox(strWk3, MsgBoxStyle.Critical, My.Application.Info.Title)
                Me.SetupTree.SelectedNode = Me.SetupTree.Nodes(0)
                Me.DataFolder.Focus()
                'リマインダの凍結を解除する
                MainWin.RemTimer.Enabled = True
                Exit Sub
            End If

            ' The folder passed every check. The files move only after the user confirms.
            strWk3 = ""
            strWk3 = "　データフォルダが変更されています。" & vbNewLine
            strWk3 = strWk3 & "　設定ファイルや本文ファイルなどを指定フォルダに移動しても"
            strWk3 = strWk3 & "よろしいですか？"
            ' The box shows Yes, No and Cancel. Any answer other than Yes leaves every file where it
            ' is and re-enables the timer.
            If MsgBoxResult.Yes <> MsgBox(strWk3, MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, My.Application.Info.Title) Then
                Me.DataFolder.Focus()
                'リマインダの凍結を解除する
                MainWin.RemTimer.Enabled = True
                Exit Sub
            End If
            '外形群の移動---------------------------------------
            strWk1 = "hmreminder.ini"
            ' Each file is moved by copying, checking the copy exists, then deleting the original.
            ' A missing copy is retried, and the loop ends after 10 failed attempts with the
            ' original left in place.
            If pclsFS.CheckFile(pstrDataFolder & "\" & strWk1) Then
                intWk1 = 0
                Do
                    Call pclsFS.CopyFile(strWk1, pstrDataFolder, Me.DataFolder.Text, True)
                    If pclsFS.CheckFile(Me.DataFolder.Text & "\" & strWk1) Then
                        ' The source is deleted only after the target is confirmed, so a failed
                        ' copy never loses the file.
                        Call pclsFS.DeleteFile(pstrDataFolder & "\" & strWk1, clsFileSystem.FILEDELETEMODE.NoMessage)
                        Exit Do
                    Else
                        intWk1 += 1
                        If intWk1 = 10 Then Exit Do
                    End If
                Loop
            End If
            '-----------------------------------------
            strWk1 = "hmreminder.log"
            ' Same copy, check and delete loop for the log file.
            If pclsFS.CheckFile(pstrDataFolder & "\" & strWk1) Then
                intWk1 = 0
                Do
                    Call pclsFS.CopyFile(strWk1, pstrDataFolder, Me.DataFolder.Text, True)
                    If pclsFS.CheckFile(Me.DataFolder.Text & "\" & strWk1) Then
                        Call pclsFS.DeleteFile(pstrDataFolder & "\" & strWk1, clsFileSystem.FILEDELETEMODE.NoMessage)
                        Exit Do
                    Else
                        intWk1 += 1
                        If intWk1 = 10 Then Exit Do
                    End If
                Loop
            End If
            '-----------------------------------------
            strWk1 = "hmreminder.dat"
            ' Same loop for the history file, which also drives ClearHistKey's enabled state.
            If pclsFS.CheckFile(pstrDataFolder & "\" & strWk1) Then
                intWk1 = 0
                Do
                    Call pclsFS.CopyFile(strWk1, pstrDataFolder, Me.DataFolder.Text, True)
                    If pclsFS.CheckFile(Me.DataFolder.Text & "\" & strWk1) Then
                        Call pclsFS.DeleteFile(pstrDataFolder & "\" & strWk1, clsFileSystem.FILEDELETEMODE.NoMessage)
                        Exit Do
                    Else
                        intWk1 += 1
                        If intWk1 = 10 Then Exit Do
                    End If
                Loop
            End If
            'リマインダの移動
            Dim strList() As String = {}
            Dim intA As Integer = 0
            Dim intS As Integer = 0
            ' Reads the List section from the ini already moved into the new folder. The result is
            ' split on null characters into key=value entries, as the parsing below expects.
            Call pclsREG.GetINIEnumSection("List", strWk2, Me.DataFolder.Text & "\hmreminder.ini")
            strList = Split(strWk2, vbNullChar)
            '本文ファイルの移動
            For intA = 0 To strList.Length - 1
                ' Stops at the first empty entry, the first entry not beginning with "2", or the
                ' first without "=". Entries after one of these are not moved.
                If strList(intA) = "" Then Exit For
                If "2" <> Mid(strList(intA), 1, 1) Then Exit For
                intS = 0
                intS = InStr(1, strList(intA), "=")
                If intS = 0 Then Exit For
                strWk1 = ""
                ' The key before "=" becomes the body file name. For example, an entry "2001=..."
                ' maps to "2001.TXT".
                strWk1 = Mid(strList(intA), 1, intS - 1) & ".TXT"
                ' Same retry loop for each body file, looked up in the old folder.
                If pclsFS.CheckFile(pstrDataFolder & "\" & strWk1) Then
                    intWk1 = 0
                    Do
                        Call pclsFS.CopyFile(strWk1, pstrDataFolder, Me.DataFolder.Text, True)
                        If pclsFS.CheckFile(Me.DataFolder.Text & "\" & strWk1) Then
                            Call pclsFS.DeleteFile(pstrDataFolder & "\" & strWk1, clsFileSystem.FILEDELETEMODE.NoMessage)
                            Exit Do
                        Else
                            intWk1 += 1
                            If intWk1 = 10 Then Exit Do
                        End If
                    Loop
                End If
            Next

            strList = Nothing
            intA = 0
            intS = 0
            ' Reads the same List section again for the header-file pass.
            Call pclsREG.GetINIEnumSection("List", strWk2, Me.DataFolder.Text & "\hmreminder.ini")
            strList = Split(strWk2, vbNullChar)
            '履歴ファイルの移動
            For intA = 0 To strList.Length - 1
                If strList(intA) = "" Then Exit For
                If "2" <> Mid(strList(intA), 1, 1) Then Exit For
                intS = 0
                intS = InStr(1, strList(intA), "=")
                If intS = 0 Then Exit For
                strWk1 = ""
                ' Same key as the body pass, with ".hed" in place of ".TXT". The stop conditions
                ' are the same too.
                strWk1 = Mid(strList(intA), 1, intS - 1) & ".hed"
                If pclsFS.CheckFile(pstrDataFolder & "\" & strWk1) Then
                    intWk1 = 0
                    Do
                        Call pclsFS.CopyFile(strWk1, pstrDataFolder, Me.DataFolder.Text, True)
                        If pclsFS.CheckFile(Me.DataFolder.Text & "\" & strWk1) Then
                            Call pclsFS.DeleteFile(pstrDataFolder & "\" & strWk1, clsFileSystem.FILEDELETEMODE.NoMessage)
                            Exit Do
                        Else
                            intWk1 += 1
                            If intWk1 = 10 Then Exit Do
                        End If
                    Loop
                End If
            Next

            'リマインダ設定ファイルの編集する
            strWk2 = Me.DataFolder.Text & "\hmreminder.ini"
            ' Each BodyFileList value holding a full path under the old folder is rewritten to
            ' point into the new one.
            Call pclsREG.GetINIEnumSection("BodyFileList", strWk1, strWk2)
            strList = Split(strWk1, vbNullChar)
            For intA = 0 To strList.Length - 1
                If strList(intA) = "" Then Exit For
                intS = InStr(1, strList(intA), "=")
                If intS = 0 Then Exit For
                strWk3 = Mid(strList(intA), 1, intS - 1)
                If pclsREG.GetINIValue("BodyFileList", strWk3, "", strWk1, strWk2) = True Then
                    Dim strOldFolder As String = pstrDataFolder & "\"
                    ' The prefix test ignores case. For example, with old folder C:\Data and new
                    ' folder D:\Rem, the value C:\Data\sub\a.txt becomes D:\Rem\sub\a.txt, while a
                    ' path outside C:\Data is left alone.
                    If LCase(Mid(strWk1, 1, strOldFolder.Length)) = LCase(strOldFolder) Then
                        Dim strNewPath As String = Me.DataFolder.Text & "\" & Mid(strWk1, strOldFolder.Length + 1)
                        Call pclsREG.SetINIValue("BodyFileList", strWk3, strNewPath, strWk2, True)
                    End If
                End If
            Next
        End If
        ' Runs whether or not the folder changed: every data-file path is rebuilt from the folder
        ' text, and the error file name is passed to pclsMF.
        pstrDataFolder = Me.DataFolder.Text
        pstrRemFilename = pstrDataFolder & "\hmreminder.ini"
        pstrLogFilename = pstrDataFolder & "\hmreminder.log"
        pstrHistoryFilename = pstrDataFolder & "\hmreminder.dat"
        pstrErrorFilename = pstrDataFolder & "\hmreminder.err"
        pclsMF.ErrorFileName = pstrErrorFilename
        '各ファイルの状況を反映
        Call MainWin.UpdateFSWatcherDataFolder()

        'ショートカットキーの設定
        If Me.HotKeyOpt.Checked Then
            ' The shortcut switch and both captured key pairs are saved even when the boxes are
            ' greyed, so turning the option back on later restores them.
            psttEnvInfo.HotKeyOpt = True
        Else
            psttEnvInfo.HotKeyOpt = False
        End If
        '1つめ
        psttEnvInfo.KeyCode = mintKeyCode
        psttEnvInfo.MaskKeyCode = mintMaskKeyCode
        '2つめ
        psttEnvInfo.KeyCode2 = mintKeyCode2
        psttEnvInfo.MaskKeyCode2 = mintMaskKeyCode2

        'スキップ処理とする時間
        intWk1 = Me.OverDate.Value
        ' Turns the displayed minutes negative for storage, so 30 is saved as −30, the form Load
        ' expects.
        If intWk1 > 0 Then intWk1 = 0 - intWk1
        psttEnvInfo.OverDate = intWk1
        '内部タイマーの時間
        intWk1 = Me.IntervalTimer.Value
        ' Clamps to the same 10–3600 second range Load uses, then stores milliseconds: 60 becomes
        ' 60000.
        If intWk1 < 10 Then
            intWk1 = 10
        ElseIf intWk1 > 3600 Then
            intWk1 = 3600
        End If
        psttEnvInfo.IntervalTimer = intWk1 * 1000
        'シグナル時間設定
        If Me.RunDateOpt.Checked Then
            ' When unchecked, only the flag is cleared. The stored hours and minutes keep their
            ' earlier values.
            psttEnvInfo.RunDateOpt = 1
            psttEnvInfo.RunDateStartH = Me.RunDateStartH.Value
            psttEnvInfo.RunDateStartN = Me.RunDateStartN.Value
            psttEnvInfo.RunDateEndH = Me.RunDateEndH.Value
            psttEnvInfo.RunDateEndN = Me.RunDateEndN.Value
        Else
            psttEnvInfo.RunDateOpt = 0
        End If

        '編集にはテキストエディタを使用する
        If Me.EditOpt.Checked Then
            ' Stores EditMode as 1 when the external editor is chosen and 0 otherwise, the two
            ' values Load recognises.
            psttEnvInfo.EditMode = 1
        Else
            psttEnvInfo.EditMode = 0
        End If

        ' A disabled checkbox always saves False, whatever its checked state.
        If Me.SendModeOpt.Enabled Then
            If Me.SendModeOpt.CheckState = CheckState.Checked Then
                psttEnvInfo.SendModeOpt = True
            Else
                psttEnvInfo.SendModeOpt = False
            End If
        Else
            psttEnvInfo.SendModeOpt = False
        End If

        'スキップ処理
        If Me.SkipOpt.Checked Then
            ' SkipOpt is stored as 1 or 0, and SkipUnsentMail is saved independently of it.
            psttEnvInfo.SkipOpt = 1
        Else
            psttEnvInfo.SkipOpt = 0
        End If

        If Me.SkipUnsentMail.Checked Then
            psttEnvInfo.SkipUnsentMail = True
        Else
            psttEnvInfo.SkipUnsentMail = False
        End If

        If Me.PowerOpt.Checked Then
            psttEnvInfo.PowerOpt = True
        Else
            psttEnvInfo.PowerOpt = False
        End If

        ' Stores the checked radio button as 1–3, falling back to 1.
        If Me.PowerModeOpt1.Checked Then
            psttEnvInfo.PowerModeOpt = 1
        ElseIf Me.PowerModeOpt2.Checked Then
            psttEnvInfo.PowerModeOpt = 2
        ElseIf Me.PowerModeOpt3.Checked Then
            psttEnvInfo.PowerModeOpt = 3
        Else
            psttEnvInfo.PowerModeOpt = 1
        End If

        ' ResumeTimeOpt is copied straight from the input with no clamping here.
        psttEnvInfo.ResumeTimeOpt = Me.ResumeTimeOpt.Value

        'デフォルト宛先の設定
        If Me.DefAddressOpt.Checked Then
            ' The address is kept only while its option is on, and is cleared otherwise.
            psttEnvInfo.DefAddressOpt = True
            psttEnvInfo.DefAddress = Me.DefAddress.Text
        Else
            psttEnvInfo.DefAddressOpt = False
            psttEnvInfo.DefAddress = ""
        End If

        With psttEnvInfo
            ' Each default is first reset to "off", with −1 or False, then overwritten only when
            ' its checkbox is checked. These are the values Load treats as "no default".
            .HMMOpt = False
            If Me.HMMOpt.CheckState = CheckState.Checked Then .HMMOpt = True

            .ProType = -1
            If Me.ProTypeOpt.CheckState = CheckState.Checked Then
                .ProType = Me.ProType.SelectedIndex
            End If

            .RunType = -1
            If Me.RunTypeOpt.CheckState = CheckState.Checked Then
                .RunType = Me.RunType.SelectedIndex
            End If

            .DayType = -1
            If Me.DayTypeOpt.CheckState = CheckState.Checked Then
                ' DayType saves the box's value. Load reads 0 and −1 as "none" and caps values
                ' above 1000.
                .DayType = Me.DayType.Value
            End If

            .TimeType = -1
            If Me.TimeTypeOpt.CheckState = CheckState.Checked Then
                .TimeType = Me.TimeType.SelectedIndex
            End If

            .PreDay = -1
            If Me.PreDayOpt.CheckState = CheckState.Checked Then
                .PreDay = Me.PreDay.SelectedIndex
            End If

            .DateDOptType2 = False
            If Me.DateDOptType2.CheckState = CheckState.Checked Then
                .DateDOptType2 = True
            End If

            .KeitaiOpt = False
            If Me.KeitaiOpt.CheckState = CheckState.Checked Then
                .KeitaiOpt = True
            End If

            .RLFontName = Me.RLFontName.Text
            ' Val reads the leading number of the text, so "10.5" gives 10.5 and text with no
            ' leading number gives 0.
            .RLFontSize = Val(Me.RLFontSize.Text)
            .LOGFontName = Me.LOGFontName.Text
            .LOGFontSize = Val(Me.LOGFontSize.Text)
            .BPFontName = Me.BPFontName.Text
            .BPFontSize = Val(Me.BPFontSize.Text)
        End With
        'リマインダの凍結を解除する
        MainWin.RemTimer.Enabled = True
        ' Resumes the timer before Close. FormClosing then saves the page index into the ini now
        ' at the new path.
        Call Me.Close()
    End Sub
    ''' <summary>
    ''' Greys or enables the minutes input and unsent-mail box to follow the skip checkbox, as Load
    ''' does.
    ''' </summary>
    Private Sub SkipOpt_CheckStateChanged(sender As Object, e As EventArgs) Handles SkipOpt.CheckStateChanged
        If Me.SkipOpt.Checked Then
            Me.Label2.Enabled = True
            Me.OverDate.Enabled = True
            Me.SkipUnsentMail.Enabled = True
        Else
            Me.Label2.Enabled = False
            Me.OverDate.Enabled = False
            Me.SkipUnsentMail.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Opens the folder picker at the closest existing folder to the current text. Cancel leaves
    ''' the text unchanged.
    ''' </summary>
    Private Sub FKey_Click(sender As Object, e As EventArgs) Handles FKey.Click
        Dim ret As System.Windows.Forms.DialogResult
        Dim strFolder As String = ""
        Dim intPos As Integer
        Dim dblAttr As Double
        With Me.FBD
            .Description = "　データファイルを保存するフォルダを指定してください。"
            strFolder = Me.DataFolder.Text
            ' Strips the last path segment until pclsMF.FolderCheck accepts the folder. For
            ' example, C:\a\b\c with only C:\a present becomes C:\a\b, then C:\a. Text with no
            ' backslash stops the loop as it is.
            Do Until pclsMF.FolderCheck(strFolder, dblAttr)
                intPos = InStrRev(strFolder, "\")
                If intPos = 0 Then Exit Do
                strFolder = Microsoft.VisualBasic.Left(strFolder, intPos - 1)
            Loop
            .SelectedPath = strFolder
            .ShowNewFolderButton = True
        End With
        ' Only an OK result copies the chosen path into DataFolder. OkKey_Click validates and
        ' moves files later.
        ret = Me.FBD.ShowDialog()
        If ret <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        Me.DataFolder.Text = Me.FBD.SelectedPath
    End Sub
    ''' <summary>
    ''' Greys or enables all four time boxes and their six labels together, changing background
    ''' colour along with Enabled.
    ''' </summary>
    Private Sub RunDateOpt_CheckStateChanged(sender As Object, e As EventArgs) Handles RunDateOpt.CheckStateChanged
        If Me.RunDateOpt.Checked Then
            Me.Label5.Enabled = True
            Me.Label6.Enabled = True
            Me.Label7.Enabled = True
            Me.Label8.Enabled = True
            Me.Label9.Enabled = True
            Me.Label10.Enabled = True
            Me.RunDateStartH.BackColor = SystemColors.Window
            Me.RunDateStartN.BackColor = SystemColors.Window
            Me.RunDateEndH.BackColor = SystemColors.Window
            Me.RunDateEndN.BackColor = SystemColors.Window
            Me.RunDateStartH.Enabled = True
            Me.RunDateStartN.Enabled = True
            Me.RunDateEndH.Enabled = True
            Me.RunDateEndN.Enabled = True
        Else
            Me.Label5.Enabled = False
            Me.Label6.Enabled = False
            Me.Label7.Enabled = False
            Me.Label8.Enabled = False
            Me.Label9.Enabled = False
            Me.Label10.Enabled = False
            Me.RunDateStartH.BackColor = SystemColors.Control
            Me.RunDateStartN.BackColor = SystemColors.Control
            Me.RunDateEndH.BackColor = SystemColors.Control
            Me.RunDateEndN.BackColor = SystemColors.Control
            Me.RunDateStartH.Enabled = False
            Me.RunDateStartN.Enabled = False
            Me.RunDateEndH.Enabled = False
            Me.RunDateEndN.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The after-run action group is enabled only while PowerOpt is checked.
    ''' </summary>
    Private Sub PowerOpt_CheckedChanged(sender As Object, e As EventArgs) Handles PowerOpt.CheckedChanged
        If Me.PowerOpt.Checked Then
            Me.PowerModeGroup.Enabled = True
        Else
            Me.PowerModeGroup.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Deletes the history file, then disables the button only if the file is actually gone. A
    ''' failed delete leaves the button enabled for another try.
    ''' </summary>
    Private Sub ClearHistKey_Click(sender As Object, e As EventArgs) Handles ClearHistKey.Click
        '宛先の履歴を消去する
        If pclsFS.CheckFile(pstrHistoryFilename) Then
            Call pclsFS.DeleteFile(pstrHistoryFilename, clsFileSystem.FILEDELETEMODE.NoMessage)
            If pclsFS.CheckFile(pstrHistoryFilename) Then
                Me.ClearHistKey.Enabled = True
            Else
                Me.ClearHistKey.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Captures the first shortcut from the raw key press instead of typed text, storing the key
    ''' code and an encoded modifier value.
    ''' </summary>
    Private Sub HotKey_KeyDown(sender As Object, e As KeyEventArgs) Handles HotKey.KeyDown
        ' Any runtime error inside the handler is skipped, and execution continues at the next
        ' statement.
        On Error Resume Next
        Select Case e.KeyCode
            ' Lone modifier presses, navigation keys, Space, Escape and the other listed keys
            ' cannot be shortcuts, so the capture is cleared rather than stored.
            Case Keys.ShiftKey, Keys.ControlKey, Keys.Menu, Keys.Pause, Keys.Escape,
                    Keys.IMEConvert, Keys.IMENonconvert, Keys.Space, Keys.Prior, Keys.Next,
                    Keys.End, Keys.Home, Keys.Left, Keys.Up, Keys.Right,
                    Keys.Down, Keys.Insert, Keys.NumLock, Keys.Scroll, Keys.OemBackslash,
                    CType(240, Keys), CType(242, Keys), CType(244, Keys)
                mintKeyCode = 0
                mintMaskKeyCode = 0
                Me.HotKey.Text = ""
            ' Backspace and Delete are the ways to clear an assigned shortcut on purpose.
            Case Keys.Back, Keys.Delete
                mintKeyCode = 0
                mintMaskKeyCode = 0
                Me.HotKey.Text = ""
            Case Else
                Dim intWk1 As Integer = 0

                ' The modifier code is 1 Shift, 2 Ctrl, 3 Ctrl+Shift, 4 Alt, 5 Ctrl+Alt, 6 Shift+Alt
                ' and 7 all three (not a bit set). ConvKeyCodeToText, SetHotKey and the stored
                ' MaskKeyCode2 use the same encoding.
                If e.Shift = True And e.Control = False And e.Alt = False Then
                    intWk1 = 1
                ElseIf e.Shift = False And e.Control = True And e.Alt = False Then
                    intWk1 = 2
                ElseIf e.Shift = True And e.Control = True And e.Alt = False Then
                    intWk1 = 3
                ElseIf e.Shift = False And e.Control = False And e.Alt = True Then
                    intWk1 = 4
                ElseIf e.Shift = False And e.Control = True And e.Alt = True Then
                    intWk1 = 5
                ElseIf e.Shift = True And e.Control = False And e.Alt = True Then
                    intWk1 = 6
                ElseIf e.Shift = True And e.Control = True And e.Alt = True Then
                    intWk1 = 7
                Else
                    intWk1 = 0
                End If
                ' For example, Ctrl+Alt+R stores key R with mask 5, and the box shows
                ' ConvKeyCodeToText's rendering of that pair. A key with no modifier gets mask 0.
                mintKeyCode = e.KeyCode
                mintMaskKeyCode = intWk1
                Me.HotKey.Text = pclsMF.ConvKeyCodeToText(e.KeyCode, intWk1)
                ' Marks the key as handled so the box's own key processing does not also act on
                ' it.
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Mirrors the shortcut block in Load, greying or enabling both shortcut boxes and their labels
    ''' with the checkbox.
    ''' </summary>
    Private Sub HotKeyOpt_CheckedChanged(sender As Object, e As EventArgs) Handles HotKeyOpt.CheckedChanged
        If Me.HotKeyOpt.Checked Then
            Me.HotKey.Enabled = True
            Me.Label1.Enabled = True
            Me.HotKey2.Enabled = True
            Me.Label12.Enabled = True
            Me.HotKey.BackColor = SystemColors.Window
            Me.HotKey2.BackColor = SystemColors.Window
        Else
            Me.HotKey.Enabled = False
            Me.Label1.Enabled = False
            Me.HotKey2.Enabled = False
            Me.Label12.Enabled = False
            Me.HotKey.BackColor = SystemColors.Control
            Me.HotKey2.BackColor = SystemColors.Control
        End If
    End Sub
    ''' <summary>
    ''' Mirrors HotKey_KeyDown for the second shortcut, writing mintKeyCode2 and mintMaskKeyCode2.
    ''' The rejected-key list and the modifier encoding must stay the same as the first handler's so
    ''' both boxes accept the same keys.
    ''' </summary>
    Private Sub HotKey2_KeyDown(sender As Object, e As KeyEventArgs) Handles HotKey2.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.ShiftKey, Keys.ControlKey, Keys.Menu, Keys.Pause, Keys.Escape,
                    Keys.IMEConvert, Keys.IMENonconvert, Keys.Space, Keys.Prior, Keys.Next,
                    Keys.End, Keys.Home, Keys.Left, Keys.Up, Keys.Right,
                    Keys.Down, Keys.Insert, Keys.NumLock, Keys.Scroll, Keys.OemBackslash,
                    CType(240, Keys), CType(242, Keys), CType(244, Keys)
                mintKeyCode2 = 0
                mintMaskKeyCode2 = 0
                Me.HotKey2.Text = ""
            Case Keys.Back, Keys.Delete
                mintKeyCode2 = 0
                mintMaskKeyCode2 = 0
                Me.HotKey2.Text = ""
            Case Else
                Dim intWk1 As Integer = 0

                If e.Shift = True And e.Control = False And e.Alt = False Then
                    intWk1 = 1
                ElseIf e.Shift = False And e.Control = True And e.Alt = False Then
                    intWk1 = 2
                ElseIf e.Shift = True And e.Control = True And e.Alt = False Then
                    intWk1 = 3
                ElseIf e.Shift = False And e.Control = False And e.Alt = True Then
                    intWk1 = 4
                ElseIf e.Shift = False And e.Control = True And e.Alt = True Then
                    intWk1 = 5
                ElseIf e.Shift = True And e.Control = False And e.Alt = True Then
                    intWk1 = 6
                ElseIf e.Shift = True And e.Control = True And e.Alt = True Then
                    intWk1 = 7
                Else
                    intWk1 = 0
                End If
                mintKeyCode2 = e.KeyCode
                mintMaskKeyCode2 = intWk1
                Me.HotKey2.Text = pclsMF.ConvKeyCodeToText(e.KeyCode, intWk1)
                e.Handled = True
        End Select
    End Sub
    ''' <summary>
    ''' Enables the default address box with its option. Its text stays, but OkKey_Click saves an
    ''' empty address when the option is off.
    ''' </summary>
    Private Sub DefAddressOpt_CheckStateChanged(sender As Object, e As EventArgs) Handles DefAddressOpt.CheckStateChanged
        If Me.DefAddressOpt.Checked Then
            Me.DefAddress.BackColor = SystemColors.Window
            Me.DefAddress.Enabled = True
        Else
            Me.DefAddress.BackColor = SystemColors.Control
            Me.DefAddress.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Each of these option handlers enables its combo or box and switches the background between
    ''' window and control colours.
    ''' </summary>
    Private Sub ProTypeOpt_CheckStateChanged(sender As Object, e As EventArgs) Handles ProTypeOpt.CheckStateChanged
        If Me.ProTypeOpt.Checked Then
            Me.ProType.BackColor = SystemColors.Window
            Me.ProType.Enabled = True
        Else
            Me.ProType.BackColor = SystemColors.Control
            Me.ProType.Enabled = False
        End If
    End Sub
    Private Sub RunTypeOpt_CheckStateChanged(sender As Object, e As EventArgs) Handles RunTypeOpt.CheckStateChanged
        If Me.RunTypeOpt.Checked Then
            Me.RunType.BackColor = SystemColors.Window
            Me.RunType.Enabled = True
        Else
            Me.RunType.BackColor = SystemColors.Control
            Me.RunType.Enabled = False
        End If
    End Sub
    Private Sub DayTypeOpt_CheckStateChanged(sender As Object, e As EventArgs) Handles DayTypeOpt.CheckStateChanged
        If Me.DayTypeOpt.Checked Then
            Me.DayType.BackColor = SystemColors.Window
            Me.DayType.Enabled = True
        Else
            Me.DayType.BackColor = SystemColors.Control
            Me.DayType.Enabled = False
        End If
    End Sub
    Private Sub TimeTypeOpt_CheckStateChanged(sender As Object, e As EventArgs) Handles TimeTypeOpt.CheckStateChanged
        If Me.TimeTypeOpt.Checked Then
            Me.TimeType.BackColor = SystemColors.Window
            Me.TimeType.Enabled = True
        Else
            Me.TimeType.BackColor = SystemColors.Control
            Me.TimeType.Enabled = False
        End If
    End Sub
    Private Sub PreDayOpt_CheckStateChanged(sender As Object, e As EventArgs) Handles PreDayOpt.CheckStateChanged
        If Me.PreDayOpt.Checked Then
            Me.PreDay.BackColor = SystemColors.Window
            Me.PreDay.Enabled = True
        Else
            Me.PreDay.BackColor = SystemColors.Control
            Me.PreDay.Enabled = False
        End If
    End Sub
    Private Sub DayType_GotFocus(sender As Object, e As EventArgs) Handles DayType.GotFocus
        Me.DayType.Select(0, Me.DayType.ToString.Length)
    End Sub
    '表示ダイアログのフォント設定================================================
    Private Sub RLSKey_Click(sender As Object, e As EventArgs) Handles RLSKey.Click
        ' Seeds the font dialog with the current list font. CSng needs the size box to hold a
        ' number.
        Dim fntTst As Font = Nothing
        fntTst = New Font(Me.RLFontName.Text, CSng(Me.RLFontSize.Text))
        With Me.FontDialog
            .Font = fntTst
            .ShowApply = False
            .ShowColor = False
            .ShowEffects = False
            .ShowHelp = False
            .ShowDialog()
            ' After the dialog closes, the name and size of its Font are copied back into the two
            ' boxes as text.
            Me.RLFontName.Text = .Font.Name
            Me.RLFontSize.Text = .Font.Size
        End With
    End Sub

    ''' <summary>
    ''' Same dialog flow for the log font boxes.
    ''' </summary>
    Private Sub LOGSKey_Click(sender As Object, e As EventArgs) Handles LOGSKey.Click
        Dim fntTst As Font = Nothing
        fntTst = New Font(Me.LOGFontName.Text, CSng(Me.LOGFontSize.Text))
        With Me.FontDialog
            .Font = fntTst
            .ShowApply = False
            .ShowColor = False
            .ShowEffects = False
            .ShowHelp = False
            .ShowDialog()
            Me.LOGFontName.Text = .Font.Name
            Me.LOGFontSize.Text = .Font.Size
        End With
    End Sub

    ''' <summary>
    ''' Same dialog flow for the body-text font boxes.
    ''' </summary>
    Private Sub BPSKey_Click(sender As Object, e As EventArgs) Handles BPSKey.Click
        Dim fntTst As Font = Nothing
        fntTst = New Font(Me.BPFontName.Text, CSng(Me.BPFontSize.Text))
        With Me.FontDialog
            .Font = fntTst
            .ShowApply = False
            .ShowColor = False
            .ShowEffects = False
            .ShowHelp = False
            .ShowDialog()
            Me.BPFontName.Text = .Font.Name
            Me.BPFontSize.Text = .Font.Size
        End With
    End Sub

    ''' <summary>
    ''' Opens the help file at this dialog's topic.
    ''' </summary>
    Private Sub HelpKey_Click(sender As Object, e As EventArgs) Handles HelpKey.Click
        Call System.Windows.Forms.Help.ShowHelp(sender, pstrHelpFilename, HelpNavigator.Topic, "/html/setupwin.html")
    End Sub
End Class
