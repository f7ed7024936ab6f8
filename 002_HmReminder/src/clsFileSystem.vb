' Wraps file and folder work done through My.Computer.FileSystem, plus one Win32 call for deleting
' a file at reboot. Most methods catch every error with On Error and report a Boolean. They decide
' that Boolean by checking afterwards whether the target exists, using CheckFile and CheckFolder,
' not by whether the action raised an error. The enums pick which file property, version field,
' delete style, count kind or text encoding a call works with. The class holds no state of its
' own, so its methods can be called in any order.
Option Strict On
Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Public Class clsFileSystem
    ''' <summary>
    ''' ANSI variant; with a Nothing target and the delay flag it schedules the source file for
    ''' deletion at the next reboot.
    ''' </summary>
    Private Declare Function MoveFileEx Lib "kernel32" Alias "MoveFileExA" (ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal dwFlags As Integer) As Integer

    Private Const MOVEFILE_COPY_ALLOWED As Integer = 2
    Private Const MOVEFILE_DELAY_UNTIL_REBOOT As Integer = 4
    Private Const MOVEFILE_REPLACE_EXISTING As Integer = 1

    ''' <summary>
    ''' Selects which FileInfo value GetFileInfo returns.
    ''' </summary>
    Enum GFIII
        LastWriteTime   'System.IO.FileInfo.LastWriteTimeプロパティ（datetype）
        Length          'System.IO.FileInfo.Lengthプロパティ（long)
        FolderName      'System.IO.FileInfo.DirectoryNameプロパティ（string)
        Name            'ファイル名（string)
        CreationTime    '作成日時
    End Enum

    Enum GFVIII
        FileVersion     'FileVersionプロパティ（string)
        CompanyName     'CompanyNameプロパティ（string)
    End Enum

    Public Enum FILEDELETEMODE
        DeletePermanently   '完全に削除(0)
        SendToRecycleBin    'ごみ箱へ(1)
        NoMessage           'なし(2)
    End Enum

    Public Enum GFCM
        FileOnly = 1
        FolderOnly = 2
        All = 3
    End Enum

    ''' <summary>
    ''' Values are Windows code pages passed to Encoding.GetEncoding: Shift_JIS, UTF-16
    ''' little-endian and UTF-8.
    ''' </summary>
    Public Enum FILEENCODETYPE
        SHIFTJIS = 932
        UTF16 = 1200
        UTF8 = 65001
    End Enum

    Public Function GetFileCount(ParentFolder As String, Mode As GFCM) As Integer
        Dim FileList, FolderList As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        FileList = Nothing
        FolderList = Nothing

        ' Only the three listed values are handled; any other Mode leaves the function's default
        ' of 0. Subfolders are not descended into.
        Select Case Mode
            Case GFCM.FileOnly
                GetFileCount = My.Computer.FileSystem.GetFiles(ParentFolder).Count
            Case GFCM.FolderOnly
                FolderList = My.Computer.FileSystem.GetDirectories(ParentFolder)
                GetFileCount = FolderList.Count
            Case GFCM.All
                FileList = My.Computer.FileSystem.GetFiles(ParentFolder)
                FolderList = My.Computer.FileSystem.GetDirectories(ParentFolder)
                GetFileCount = FileList.Count + FolderList.Count
        End Select
    End Function

    Public Function GetFileList(ParentFolder As String, FileExt As String) As String()
        Dim strTemp As String = ""
        Dim sFileList() As String = New String() {}
        Dim l As Integer = 0

        ' Each match adds one slot, so two matches give a length of 2. No matches give an empty
        ' array.
        l = 1
        ' FileExt is a wildcard pattern such as "*.txt". Only files directly in ParentFolder
        ' match.
        For Each strTemp In My.Computer.FileSystem.GetFiles(ParentFolder, FileIO.SearchOption.SearchTopLevelOnly, FileExt)
            ReDim Preserve sFileList(l - 1)
            sFileList(l - 1) = strTemp
            l = l + 1
        Next
        GetFileList = sFileList
    End Function

    Public Function CheckFileCode(Filename As String) As System.Text.Encoding
        Dim by() As Byte = New Byte() {}
        On Error Resume Next
        ' If reading fails, the error is skipped and the array stays empty. An unreadable file is
        ' therefore treated like an empty one and reported as Shift_JIS (code page 932).
        by = My.Computer.FileSystem.ReadAllBytes(Filename)
        If by.Length = 0 Then
            CheckFileCode = System.Text.Encoding.GetEncoding(932)
        Else
            CheckFileCode = MyFunction.GetCode(by)
        End If
    End Function

    Public Sub New()
    End Sub

    Public Function CreateFolder(Folder As String) As Boolean
        On Error Resume Next
        ' An existing folder counts as success without creating anything. After the create call,
        ' the result comes from checking again whether the folder exists.
        If CheckFolder(Folder) Then CreateFolder = True : Exit Function
        Call My.Computer.FileSystem.CreateDirectory(Folder)
        If CheckFolder(Folder) Then
            CreateFolder = True
        Else
            CreateFolder = False
        End If
    End Function

    Public Function CopyFile2(Filename As String, NewFilename As String, BasePath As String, OverWriteFlg As Boolean) As Boolean
        On Error Resume Next
        Dim strOrg, strNew As String

        ' Both names are joined to the same folder, so this copies a file beside itself under a
        ' new name.
        strOrg = BasePath & "\" & Filename      '元ファイル名
        strNew = BasePath & "\" & NewFilename   'コピー先ファイル名
        My.Computer.FileSystem.CopyFile(strOrg, strNew, OverWriteFlg)
        ' True means the destination exists after the call. A destination that already existed
        ' also gives True, even when the copy raised an error because OverWriteFlg was False.
        If CheckFile(strNew) Then
            CopyFile2 = True
        Else
            CopyFile2 = False
        End If
    End Function

    '####################################################################
    '# 関数名     : DeleteFileForReboot
    '# 処理説明   : 再起動時に削除
    '###################################################################
    Public Function DeleteFileForReboot(Filename As String) As Boolean
        On Error Resume Next
        Dim sFilename As String
        Dim lResult As Integer

        lResult = 0

        ' Any name containing ":\" is refused, so drive-letter paths return False; only names
        ' without that pattern, such as relative ones, are passed on.
        If InStr(1, Filename, ":\") <> 0 Then
            DeleteFileForReboot = False
            Exit Function
        End If
        If CheckFile(Filename) = False Then
            DeleteFileForReboot = False
            Exit Function
        End If
        sFilename = Nothing

        lResult = MoveFileEx(Filename, sFilename, MOVEFILE_DELAY_UNTIL_REBOOT)

        ' MoveFileEx returns nonzero when the request is recorded.
        If lResult <> 0 Then
            DeleteFileForReboot = True
        Else
            DeleteFileForReboot = False
        End If
    End Function

    '#####################################################################
    '# 関数名    : GetFileVersionInfo
    '# 処理説明  : ファイルプロパティ（バージョン情報等）を取得する
    '#####################################################################
    Public Function GetFileVersionInfo(FileName As String, InfoIndex As GFVIII) As Object
        Dim FVI As System.Diagnostics.FileVersionInfo
        On Error GoTo err_handler
        FVI = System.Diagnostics.FileVersionInfo.GetVersionInfo(FileName)
        ' Both fields come straight from the file's version resource. Any error, or an index
        ' outside the enum, gives an empty string.
        Select Case InfoIndex
            Case GFVIII.FileVersion
                GetFileVersionInfo = FVI.FileVersion
            Case GFVIII.CompanyName
                GetFileVersionInfo = FVI.CompanyName
            Case Else
                GetFileVersionInfo = ""
        End Select
        Exit Function
err_handler:
        GetFileVersionInfo = ""
    End Function

    '#####################################################################
    '# 関数名    : DeleteFile
    '# 処理説明  : ファイルを削除
    Public Function DeleteFile(Filename As String, DeleteMode As FILEDELETEMODE) As Boolean
        '#####################################################################
        Dim lCnt As Integer
        Dim bolRet As Boolean

        lCnt = 0
        bolRet = False

        'エラー発生時はエラーを返す
        On Error GoTo err_handle
        ' Checks up to ten times, with no pause between checks, whether the file exists. The first
        ' time it does, the file is deleted and the loop ends. If it never appears, the result is
        ' False.
        For lCnt = 0 To 9
            If CheckFile(Filename) Then
                Select Case DeleteMode
                    Case clsFileSystem.FILEDELETEMODE.DeletePermanently
                        My.Computer.FileSystem.DeleteFile(Filename, UIOption.OnlyErrorDialogs, RecycleOption.DeletePermanently)
                    Case clsFileSystem.FILEDELETEMODE.SendToRecycleBin
                        ' Called on FileIO.FileSystem itself: Mono's My.Computer proxy passes this call to DeleteDirectory.
                        FileIO.FileSystem.DeleteFile(Filename, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
                    Case clsFileSystem.FILEDELETEMODE.NoMessage
                        ' Clearing the attributes first lets Kill remove read-only files.
                        SetAttr(Filename, vbNormal)
                        Kill(Filename)
                        If Err.Number <> 0 Then GoTo err_handle
                    Case Else
                        My.Computer.FileSystem.DeleteFile(Filename, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
                End Select
                ' Set after the delete call returns without an error; the file's absence is not
                ' checked again.
                bolRet = True
                Exit For
            End If
        Next
        'ファイルが削除されていればTrue
        'ファイルが存在しなければFalse
        DeleteFile = bolRet
        Exit Function
err_handle:
        DeleteFile = False
    End Function

    '#####################################################################
    '# 関数名    : CheckFolder
    '# 処理説明  : フォルダの存在チェック
    Public Function CheckFolder(Folder As String) As Boolean
        '#####################################################################
        On Error Resume Next
        If My.Computer.FileSystem.DirectoryExists(Folder) Then
            CheckFolder = True
        Else
            CheckFolder = False
        End If
    End Function

    '#####################################################################
    '# 関数名    : DeleteFolder
    '# 処理説明  : フォルダ（サブフォルダとファイル全て）を削除
    Public Function DeleteFolder(Folder As String) As Boolean
        '#####################################################################
        On Error Resume Next
        ' The result is whether the folder is gone afterwards, so a folder that never existed also
        ' gives True.
        My.Computer.FileSystem.DeleteDirectory(Folder, DeleteDirectoryOption.DeleteAllContents)
        If CheckFolder(Folder) Then
            DeleteFolder = False
        Else
            DeleteFolder = True
        End If
    End Function

    '#####################################################################
    '# 関数名    : CopyFile
    '# 処理説明  : ファイルを別フォルダへコピー
    Public Function CopyFile(FileName As String, BasePath As String, CopyPath As String, OverWriteFlg As Boolean) As Boolean
        '#####################################################################
        On Error Resume Next

        Dim strOrg As String    ' コピー元ファイル名称　       ※関数の引数で設定
        Dim strNew As String    ' コピー先ファイル名称         ※関数の引数で設定

        ' The same file name is kept; only the folder changes.
        strOrg = BasePath & "\" & FileName      '元ファイル名
        strNew = CopyPath & "\" & FileName      'コピー先ファイル名

        My.Computer.FileSystem.CopyFile(strOrg, strNew, OverWriteFlg)
        ' As in CopyFile2, success means the destination exists afterwards.
        If CheckFile(strNew) Then
            CopyFile = True
        Else
            CopyFile = False
        End If
    End Function

    '#####################################################################
    '# 関数名    : TextFileWrite
    '# 処理説明  : テキストファイルへ書き込み
    Public Function TextFileWrite(Filename As String, NewText As String, IsAppendMode As Boolean, EncodeType As FILEENCODETYPE) As Boolean
        '#####################################################################
        On Error GoTo err_handle
        ' The text is written with the chosen code page; IsAppendMode adds to the end of the file
        ' instead of replacing it. Any exception gives False.
        My.Computer.FileSystem.WriteAllText(Filename, NewText, IsAppendMode, System.Text.Encoding.GetEncoding(EncodeType))
        TextFileWrite = True
        Exit Function
err_handle:
        TextFileWrite = False
    End Function

    '#####################################################################
    '# 関数名    : TextFileReadAll
    '# 処理説明  : テキストファイルの中身を全て取得
    '#           : """"(アポストロフィーｘ2)が不要
    '#####################################################################
    Public Function TextFileReadAll(Filename As String, EncodeType As FILEENCODETYPE) As String
        Dim strRtn As String = ""

        On Error Resume Next

        ' A missing file gives "". A read error is skipped, and strRtn stays "", so that also
        ' gives "".
        If My.Computer.FileSystem.FileExists(Filename) = False Then
            TextFileReadAll = ""
            Exit Function
        End If

        strRtn = My.Computer.FileSystem.ReadAllText(Filename, System.Text.Encoding.GetEncoding(EncodeType))
        TextFileReadAll = strRtn

    End Function

    '###############################################################################
    '# 関数名    : Rename
    '# 処理説明  : リネーム処理
    '# 戻り値    : True：正常終了　　　False：処理失敗
    '###############################################################################
    Public Function Rename(OrgName As String, NewName As String) As Boolean
        Dim strDir As String = ""       'フォルダ名
        Dim strNewName As String = ""   '新しいファイル

        On Error Resume Next

        '存在チェック
        If CheckFile(OrgName) = False Then Return False

        '入力チェック（空文字）
        If Len(NewName) = 0 Then Return False

        'フォルダ名取得
        strDir = CStr(GetFileInfo(OrgName, GFIII.FolderName))
        ' Only the last part of NewName is used, and the file stays in OrgName's folder. For
        ' example, C:\a\x.txt renamed with "y.txt" becomes C:\a\y.txt.
        strNewName = CStr(GetFileInfo(NewName, GFIII.Name))
        If strDir = "" Then Return False

        '重複チェック
        If CheckFile(strDir & "\" & strNewName) Then Return False

        'リネーム
        My.Computer.FileSystem.RenameFile(OrgName, strNewName)
        ' Success needs both checks: the new name exists and the old one is gone.
        If CheckFile(strDir & "\" & strNewName) Then
            '旧ファイルの消滅を確認
            If CheckFile(OrgName) = False Then Return True
        End If
        Return False

    End Function

    '###############################################################################
    '# 関数名    : GetFileInfo
    '# 処理説明  : ファイル情報取得処理
    '###############################################################################
    Public Function GetFileInfo(FileName As String, InfoIndex As GFIII) As Object
        Dim ret As Object = Nothing
        On Error Resume Next

        ' FileInfo is built from the path string, so Name and DirectoryName come from the path
        ' itself. With errors resumed, a property that raises leaves ret as Nothing.
        Dim fi As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(FileName)
        ' 情報の出力
        Select Case InfoIndex
            Case GFIII.LastWriteTime    'ファイル更新日時
                ret = fi.LastWriteTime
            Case GFIII.Length           'ファイルサイズ
                ret = fi.Length
            Case GFIII.FolderName       'フォルダ名
                ret = fi.DirectoryName
            Case GFIII.Name             'ファイル名
                ret = fi.Name
            Case GFIII.CreationTime
                ret = fi.CreationTime
        End Select
        Return ret
    End Function


    '#####################################################################
    '# 関数名    : CheckFile
    '# 処理説明  : ファイルの存在チェックを行う関数
    '#####################################################################
    Public Function CheckFile(Filename As String) As Boolean
        'ファイル存在チェック関数

        On Error Resume Next
        If My.Computer.FileSystem.FileExists(Filename) Then
            CheckFile = True
        Else
            CheckFile = False
        End If
    End Function

    '#####################################################################
    '# 関数名    : GetDriveFreeSpace
    '# 処理説明  : ドライブの空き容量(MB)を取得
    '#####################################################################
    Public Function GetDriveFreeSpace(DriveName As String) As Integer
        On Error Resume Next
        Dim di As System.IO.DriveInfo
        Dim sDrive As String = ""

        sDrive = DriveName
        ' A name longer than one character is cut to its first letter, so "C:\" becomes "C".
        If 1 <> Len(sDrive) Then
            ' ドライブ名から最初の一文字だけ取得 
            sDrive = Left(sDrive, 1)
        End If

        di = My.Computer.FileSystem.GetDriveInfo(sDrive)

        ' Bytes are converted to megabytes and rounded by CInt. For example, 5,368,709,120 bytes
        ' gives 5120.
        GetDriveFreeSpace = CInt((di.TotalFreeSpace / 1024 / 1024))

    End Function

End Class
