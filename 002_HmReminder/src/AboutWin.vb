' Builds and lays out an About dialog from the executable's file information, then handles its
' buttons. The load handler stacks the controls top to bottom, placing each relative to the bottom
' edge of the one before it, so the order of the moves matters. Two buttons open their own caption
' text through the shell and close the dialog. A third hands the version data to a version checker
' and closes the dialog only when a newer version is reported.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class AboutWin

	Private Sub AboutWin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim strBuf As String
		
		'フォームの初期化
		Me.Text = pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileDescription) & "のバージョン情報"
		AppIcon.Image = My.Resources.HmReminder.ToBitmap
		Call pclsCONTROL.Move(AppIcon, 12, 12, -1, -1)
        
        'アプリケーションのタイトルを表示する
        AppTitle.Text = pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiFileDescription)
        ' AutoSize must be set before the move so that the width read for the right alignment
        ' below is the width of the final text.
        AppTitle.AutoSize = True
        Call pclsCONTROL.Move(AppTitle, AppIcon.Location.X + AppIcon.Size.Width + 12, AppIcon.Location.Y, -1, -1)

		'バージョン情報を表示する
		strBuf = "Version " & pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMajor) & "." & pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMinor) & pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerBuild)
		If pbolBetaFlg = True Then
			strBuf = strBuf & pstrBetaString
		End If
		AppVer.Text = strBuf
        AppVer.AutoSize = True
        ' Right-aligns the label by taking its width plus one margin off the client width, and
        ' places it half a margin under the title.
        Call pclsCONTROL.Move(AppVer, Me.ClientSize.Width - (AppVer.Size.Width + pclsCONTROL.FORMMARGIN), CInt(AppTitle.Location.Y + AppTitle.Size.Height + (pclsCONTROL.FORMMARGIN / 2)), -1, -1)
		
        Call pclsCONTROL.Move(_Label1_3, pclsCONTROL.FORMMARGIN, CInt(AppVer.Location.Y + AppVer.Height + (pclsCONTROL.FORMMARGIN / 2)), ClientSize.Width - pclsCONTROL.FORMMARGIN * 2, -1)

        AppCopyright.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        strBuf = "reminder-author@mail.example" & vbCrLf & pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiLegalCopyright)
        AppCopyright.Text = strBuf
        AppCopyright.AutoSize = True
        ' Centres the label by splitting the spare client width evenly on both sides.
        Call pclsCONTROL.Move(AppCopyright, CInt((Me.ClientSize.Width - AppCopyright.Size.Width) / 2), CInt(_Label1_3.Location.Y + _Label1_3.Size.Height + (pclsCONTROL.FORMMARGIN / 2)), -1, -1)

        Call pclsCONTROL.Move(_Label1_1, pclsCONTROL.FORMMARGIN, CInt(AppCopyright.Location.Y + AppCopyright.Height + (pclsCONTROL.FORMMARGIN / 2)), ClientSize.Width - pclsCONTROL.FORMMARGIN * 2, -1)

        Call pclsCONTROL.Move(SupportFormKey, Me.ClientSize.Width - (SupportFormKey.Size.Width + pclsCONTROL.FORMMARGIN), CInt(_Label1_1.Location.Y + _Label1_1.Size.Height + (pclsCONTROL.FORMMARGIN / 2)), -1, -1)
        ' Centres the label vertically on the button: for a 23-pixel button and a 12-pixel label
        ' the offset is 5.5, which CInt rounds to 6.
        Call pclsCONTROL.Move(_Label2_0, pclsCONTROL.FORMMARGIN, CInt(SupportFormKey.Location.Y + ((SupportFormKey.Size.Height - _Label2_0.Size.Height) / 2)), -1, -1)
        Call pclsCONTROL.Move(SupportSiteKey, Me.ClientSize.Width - (SupportSiteKey.Size.Width + pclsCONTROL.FORMMARGIN), CInt(SupportFormKey.Location.Y + SupportFormKey.Size.Height + (pclsCONTROL.FORMMARGIN / 2)), -1, -1)
        Call pclsCONTROL.Move(_Label2_1, pclsCONTROL.FORMMARGIN, CInt(SupportSiteKey.Location.Y + ((SupportSiteKey.Size.Height - _Label2_1.Size.Height) / 2)), -1, -1)
        ' Takes the left edge, width and height of the button above it, so the two stay aligned.
        Call pclsCONTROL.Move(VCKey, SupportSiteKey.Left, SupportSiteKey.Top + SupportSiteKey.Height + pclsCONTROL.FORMMARGIN_H, SupportSiteKey.Width, SupportSiteKey.Height)

        Call pclsCONTROL.Move(_Label1_2, pclsCONTROL.FORMMARGIN, VCKey.Top + VCKey.Height + pclsCONTROL.FORMMARGIN_H, ClientSize.Width - pclsCONTROL.FORMMARGIN * 2, -1)
        Call pclsCONTROL.Move(OkKey, Me.ClientSize.Width - (OkKey.Size.Width + pclsCONTROL.FORMMARGIN), CInt(_Label1_2.Location.Y + _Label1_2.Height + (pclsCONTROL.FORMMARGIN / 2)), -1, -1)

        Dim stSize As Size
		stSize.Width = Me.Size.Width
		' Only the height is recalculated. The title bar height is added because Size covers the
		' whole window while control positions are in client coordinates.
		stSize.Height = OkKey.Top + OkKey.Height + pclsCONTROL.FORMMARGIN + pclsCONTROL.GetFormTitleHeight
		Me.Size = stSize
		
		Call Me.Activate()
		
	End Sub
	
	
	Private Sub OkKey_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkKey.Click
		
		Me.Close()
		
	End Sub
	
    Private Sub SupportSiteKey_Click(sender As Object, e As EventArgs) Handles SupportSiteKey.Click

        ' The button's caption is itself the target handed to the shell.
        Dim wszHpUrl As String = SupportSiteKey.Text
        ' Any error from the shell call is skipped, so the dialog closes even if nothing opens.
        On Error Resume Next
        pclsMF.ShellEx(wszHpUrl, "", MyFunction.SHEX.shexWSNormal, False, 0)
        Me.Close()
    End Sub

    Private Sub SupportFormKey_Click(sender As Object, e As EventArgs) Handles SupportFormKey.Click

        Dim wszHpUrl As String = SupportFormKey.Text
        On Error Resume Next
        pclsMF.ShellEx(wszHpUrl, "", MyFunction.SHEX.shexWSNormal, False, 0)
        Me.Close()
    End Sub

    Private Sub VCKey_Click(sender As Object, e As EventArgs) Handles VCKey.Click

        Dim wclsVERSION As New clsVersion
        With wclsVERSION
            .VersionCheckScriptPath = My.Application.Info.DirectoryPath & "\" & "hmrem_hmvc.vbs"
            .SoftwareTitle = My.Application.Info.Description
            ' Unlike the displayed text, all three parts are joined with no separators, so 1, 2
            ' and 3 become "123".
            .SoftwareNowVersion = pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMajor) & pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerMinor) & pclsMF.GetMyFileInfo(MyFunction.GMFI.gmfiVerBuild)
            .SoftwareDownloadURL = "http://downloads.example/software/hmrem.html#download"
            .SoftwareHelpFilePath = pstrHelpFilename
            .SoftwareHelpTopic = "html/HELPC_VC.html"
            .SoftwareBetaFlg = pbolBetaFlg
            ' An error shows a message and leaves the dialog open. A newer version closes it.
            ' Continuation leaves it open.
            Select Case .CheckNewVersion()
                Case clsVersion.CHECKRET.checkError
                    MsgBox("最新バージョンの確認でエラーが発生しました。", MsgBoxStyle.Critical, My.Application.Info.Description)
                    Exit Sub
                Case clsVersion.CHECKRET.checkNewVersionExists
                    Me.Close()
                    Exit Sub
                Case clsVersion.CHECKRET.continuation
                    Exit Sub
            End Select
        End With
    End Sub
End Class
