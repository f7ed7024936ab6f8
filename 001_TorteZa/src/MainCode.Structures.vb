' Holds the setup definition types and a helper that reads a window's caption. GetWindowTitle
' fills a fixed character buffer through GetWindowText and cuts it at the first null character.
' SetupIni gathers one installation's settings and holds arrays of FileInfo, RegInfo,
' RemoveRegInfo and MenuItemInfo records. Those records describe the files to copy, the registry
' values to write or remove, and the menu entries to add. The module is partial, so these members
' share MainCode with its other parts.
Option Compare Text
Option Strict On
Option Explicit On

Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Security.AccessControl
Imports System.IO


Partial Module MainCode

    'Windowsタイトル取得
    Public Function GetWindowTitle(WindowHandle As Integer) As String

        Dim title As String = ""
        Dim i As Integer = 0
        ' The buffer starts as 256 null characters, so any part GetWindowText does not overwrite
        ' stays null, which lets InStr below find where the copied caption ends.
        title = New String(ChrW(0), 256)
        i = GetWindowText(WindowHandle, title, Len(title))
        ' The count GetWindowText returns is overwritten here, and the end is taken from the first
        ' null instead; for a caption "Notepad" the null is at position 8, so Left keeps 7
        ' characters.
        i = InStr(1, title, vbNullChar)
        If i <> 0 Then
            GetWindowTitle = Left(title, i - 1)
        Else
            ' When no null appears anywhere in the buffer, an empty string is returned rather than
            ' the raw buffer.
            GetWindowTitle = ""
        End If

    End Function

    '追加ファイル情報
    Public Structure FileInfo
        Public Filename As String       'ファイル名
        Public InstallPath As String    'パス指定(AppDirでアプリケーションがインストールされるパスを指定)
        Public RegFlg As Integer         'COM登録フラグ True:登録する False:登録しない
        Public CopyFlg As Integer        '再インストール後の上書きコピーの設定
    End Structure

    '追加メニュー情報
    Public Structure MenuItemInfo
        Public Title As String      'メニュータイトル
        Public AppPath As String    'アプリケーションパス
        Public CLine As String      '起動ラインに追加するコマンド
        Public IconInfo As String   'アイコン情報
        Public EnabledFlg As Boolean    '機能有効フラグ
    End Structure

    '追加レジストリ情報
    Public Structure RegInfo
        Public RegTitle As String       'レジストリ設定項目
        Public RegHKey As String        'HKEY_CURRENT_USER,HKEY_LOCAL_MACHINE,HKEY_CLASSES_ROOT
        Public RegSection As String     'セクション名
        Public RegKey As String         'キー名
        Public RegValue As String       '設定する値
        Public RegType As String        '0の場合文字列 1の場合数値
    End Structure

    'アンインストール時に削除するレジストリ情報
    Public Structure RemoveRegInfo
        Public RegHKey As String        'HKEY_CURRENT_USER,HKEY_LOCAL_MACHINE,HKEY_CLASSES_ROOT
        Public RegSection As String     'セクション名
        Public RegKey As String         'キー名
    End Structure

    'インストール情報データ構造
    Public Structure SetupIni
        Public Version As Integer 'バージョン
        Public AppTitle As String           'アプリケーションのタイトル
        Public AppKey As String             'インストールアプリケーション毎に設定するキー
        Public DefaultPath As String        '初期のインストールパス
        Public InstallPath As String        'インストールパス(EXEからの相対パス)
        Public SetupFilename As String      'SETUP.EXEをコピーするファイル名(ない場合はコピーしない)
        Public AddinFlg As Boolean          'アドインの場合True
        Public StartupInfo As String        'スタートアップ設定情報
        Public PublisherName As String      '発行元名
        Public ShortcutInfo As String       'ショートカットファイル名
        Public MenuOpt As Integer           'スタートメニューの作成オプション
        Public StartupOpt As Integer        'スタートアップの設定
        Public ShortcutIconOpt As Integer   'ショートカットアイコンの設定
        ''' <summary>
        ''' Array fields in a new SetupIni start as Nothing, so they must be sized before their
        ''' elements or Length are read.
        ''' </summary>
        Public Files() As FileInfo          'インストールするファイル情報
        Public Regs() As RegInfo            'インストールするレジストリ情報
        Public RemoveRegs() As RemoveRegInfo    'アンインストール時に削除するレジストリ情報
        Public MenuPath As String           'スタートメニューの追加メニュー情報
        Public MenuItem() As MenuItemInfo   '追加するメニュー情報(EXEからの相対パスで指定)
        Public VB6InstallFlg As Boolean     'VB6が選択されてカスタムインストールした場合にTrue
        Public VB6InstallPath As String     'VB6ライブラリの選択してカスタムインストールしたときの除外するレジストリ情報
        Public VB6UninstallCmd As String    'VB6ランタイムのアンインストールコマンド
        Public VB6UninstallKey As String    'VB6ランタイムのアンインストールコマンドのレジストリキー
        Public Msg As String                'メッセージコメント
    End Structure

End Module
