''' <summary>
''' Shows the text of the body file named by mstrEditFilename in a resizable preview window and
''' reloads it whenever the file's timestamp changes. Load restores the saved window geometry from
''' the INI file, sets the font, reads the file and starts Timer1. Each tick raises the preview when
''' the list window has just become active, re-reads the file and restarts the timer only while the
''' form still exists. ReadBodyFile closes the form when the name is empty or the file is gone,
''' which ends the polling. FormClosing writes the geometry back.
''' </summary>
Public Class frmPrevWin

    Public mstrEditFilename As String
    ''' <summary>
    ''' Window handle compared with the active window on each tick.
    ''' </summary>
    Public mintRemListHandle As Integer
    ''' <summary>
    ''' Active window handle seen on the previous tick, so the preview is raised only when the list
    ''' window first becomes active.
    ''' </summary>
    Public mintPrevHandle As Integer

    ''' <summary>
    ''' Timestamp of the text now shown; resetting it to Nothing forces the next read to reload.
    ''' </summary>
    Private mdateFileDate As Date


    Private Sub frmPrevWin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'ウィンドウの位置を保存
        pclsREG.SetINIValue("Prev", "Left", Me.Left, pstrRemFilename, False)
        pclsREG.SetINIValue("Prev", "Top", Me.Top, pstrRemFilename, False)
        pclsREG.SetINIValue("Prev", "Width", Me.Width, pstrRemFilename, False)
        pclsREG.SetINIValue("Prev", "Height", Me.Height, pstrRemFilename, False)
    End Sub

    Private Sub frmPrevWin_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub frmPrevWin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tmpText As String

        'フォームの位置を復元
        tmpText = ""
        ' With no saved value the preview opens against the list window's right edge, e.g. Left
        ' 100 and Width 300 give 400.
        pclsREG.GetINIValue("Prev", "Left", frmRemListWin.Left + frmRemListWin.Width, tmpText, pstrRemFilename)
        Me.Left = CInt(tmpText)
        pclsREG.GetINIValue("Prev", "Top", frmRemListWin.Top, tmpText, pstrRemFilename)
        Me.Top = CInt(tmpText)
        pclsREG.GetINIValue("Prev", "Width", Me.Width, tmpText, pstrRemFilename)
        Me.Width = CInt(tmpText)
        pclsREG.GetINIValue("Prev", "Height", Me.Height, tmpText, pstrRemFilename)
        Me.Height = CInt(tmpText)

        pclsCONTROL.Move(PrevArea, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        PrevArea.Font = New Font(psttEnvInfo.BPFontName, CType(psttEnvInfo.BPFontSize, Single))

        '本文ファイルの内容を表示
        ReadBodyFile()

        Me.Text = "本文ファイルの内容"
        Timer1.Enabled = True
    End Sub

    Private Sub frmPrevWin_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        '内部テキストボックスをリサイズ
        pclsCONTROL.Move(PrevArea, 0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Dim intActiveHandle As Integer

        intActiveHandle = 0
        intActiveHandle = pclsMF.GetActiveWindowHandle()
        If intActiveHandle = Me.mintRemListHandle Then
            If Me.mintPrevHandle <> Me.mintRemListHandle Then
                ' Activating the preview and then the list again brings the preview forward while
                ' focus stays on the list.
                Me.Activate()
                frmRemListWin.Activate()
            End If
        End If
        Me.mintPrevHandle = intActiveHandle

        ' Stopped during the read because ReadBodyFile may close and dispose the form, and the
        ' timer is restarted only if it did not.
        Timer1.Enabled = False

        '本文ファイルを再チェック
        Try
            ReadBodyFile()
        Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
            ' The editor is still writing, locking or deleting the file: the next tick reads it
            ' again.
            mdateFileDate = Nothing
        End Try
        If Not Me.IsDisposed Then
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub ReadBodyFile()
        Dim tmpEnc As System.Text.Encoding
        Dim tmpText As String
        Dim tmpDate As Date

        tmpEnc = Nothing
        tmpText = ""
        tmpDate = Nothing

        '存在チェック
        If Me.mstrEditFilename = "" Then
            Me.Close()
            Exit Sub
        End If
        If Not My.Computer.FileSystem.FileExists(mstrEditFilename) Then
            Me.Close()
            Exit Sub
        End If
        tmpDate = FileDateTime(mstrEditFilename)
        If tmpDate = Nothing Then
            Me.Close()
            Exit Sub
        End If

        ' An unchanged timestamp skips the read, so polling costs only a file check.
        If tmpDate = mdateFileDate Then
            '変化なし
        Else
            '本文ファイルの内容を表示
            mdateFileDate = tmpDate
            tmpEnc = pclsFS.CheckFileCode(mstrEditFilename)
            ' When encoding detection returns nothing, code page 932 is used.
            If tmpEnc Is Nothing Then tmpEnc = System.Text.Encoding.GetEncoding(932)
            tmpText = My.Computer.FileSystem.ReadAllText(mstrEditFilename, tmpEnc)
            PrevArea.Text = ""
            ' Mono's word-wrapping TextBox can wrap between CR and LF and then fails on a click there.
            PrevArea.Text = tmpText.Replace(vbCrLf, Environment.NewLine)
            ' These lines put the caret at the top of the new text with nothing selected.
            PrevArea.SelectionStart = 0
            PrevArea.SelectedText = ""
        End If

    End Sub


End Class
