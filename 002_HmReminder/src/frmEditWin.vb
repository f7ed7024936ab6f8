''' <summary>
''' The built-in body editor: it loads mstrEditFilename (UTF-8 when mbolUnicodeFlg, otherwise
''' in the encoding the file is in) into EditArea and writes it back on OK in that encoding.
''' </summary>
Public Class frmEditWin

    Public mbolUnicodeFlg As Boolean
    Public mstrEditFilename As String

    Private Sub frmEditWin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'タイトルは「本文の編集」で始める (clsTuruKameが探す)
        Me.Text = "本文の編集 - " & mstrEditFilename
        EditArea.Font = New Font(psttEnvInfo.BPFontName, CType(psttEnvInfo.BPFontSize, Single))
        EditArea.Text = pclsFS.TextFileReadAll(mstrEditFilename, GetEncodeType())
        EditArea.SelectionStart = 0
        frmEditWin_Resize(Me, e)
    End Sub

    Private Sub frmEditWin_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        With pclsCONTROL
            ' 日本語と英字が混じる文字はBUTTONHEIGHTに収まらない
            OkKey.Size = New Size(.BUTTONWIDTH, .BUTTONHEIGHT + .FORMMARGIN_H)
            CancelKey.Size = OkKey.Size
            AKey.Size = OkKey.Size
            .Move(CancelKey, Me.ClientRectangle.Width - (CancelKey.Width + .FORMMARGIN), Me.ClientRectangle.Height - (CancelKey.Height + .FORMMARGIN), -1, -1)
            .Move(OkKey, CancelKey.Left - (OkKey.Width + .FORMMARGIN_H), CancelKey.Top, -1, -1)
            .Move(AKey, .FORMMARGIN, CancelKey.Top, -1, -1)
            .Move(EditArea, 0, 0, Me.ClientRectangle.Width, CancelKey.Top - .FORMMARGIN)
        End With
    End Sub

    Private Function GetEncodeType() As clsFileSystem.FILEENCODETYPE
        If mbolUnicodeFlg Then
            Return clsFileSystem.FILEENCODETYPE.UTF8
        Else
            Return If(pclsFS.CheckFileCode(mstrEditFilename), System.Text.Encoding.GetEncoding(932)).CodePage
        End If
    End Function

    ''' <summary>
    ''' Writes EditArea over the body file when its text differs from the file's, so that an
    ''' unchanged file keeps its bytes (a UTF-8 file without a BOM would gain one).
    ''' </summary>
    Public Sub SaveBodyFile()
        Dim encType As clsFileSystem.FILEENCODETYPE = GetEncodeType()
        If EditArea.Text <> pclsFS.TextFileReadAll(mstrEditFilename, encType) Then
            pclsFS.TextFileWrite(mstrEditFilename, EditArea.Text, False, encType)
        End If
    End Sub

    Private Sub OkKey_Click(sender As Object, e As EventArgs) Handles OkKey.Click
        SaveBodyFile()
        Me.Close()
    End Sub

    Private Sub AKey_Click(sender As Object, e As EventArgs) Handles AKey.Click
        pstrAddAddressTargetFormName = "frmEditWin"
        frmAddBookWin.ShowDialog()
        pstrAddAddressTargetFormName = ""
    End Sub
End Class
