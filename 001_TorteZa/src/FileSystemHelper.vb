''' <summary>
''' Wraps file, folder, shortcut, version and text-file operations behind functions that report
''' failure through their result instead of raising errors, mostly by trapping errors with On Error
''' and then re-checking the file system. CheckFile and CheckFolder are the shared existence tests.
''' The create, copy, delete and rename routines call them after acting and judge success by what
''' now exists, not by whether the call raised an error. The shortcut builders resolve a target
''' folder (through the WScript.Shell COM object or a path the caller gives), make sure it exists,
''' then write a .lnk file. Text reads and writes take their encoding as a Windows code page number.
''' </summary>
Public Class FileSystemHelper

    ''' <summary>
    ''' ANSI entry point, so the strings are marshalled as single-byte code-page text; a nonzero
    ''' return means the call succeeded.
    ''' </summary>
    Private Declare Function MoveFileEx Lib "kernel32" Alias "MoveFileExA" (<MarshalAs(UnmanagedType.LPStr)> ByVal _
lpExistingFileName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpNewFileName As String, ByVal _
dwFlags As Integer) _
As Integer

    ''' <summary>
    ''' Bit flags for MoveFileEx's dwFlags that can be combined with Or; DeleteFileForReboot passes
    ''' only the delay flag.
    ''' </summary>
    Const MOVEFILE_REPLACE_EXISTING = &H1
    Const MOVEFILE_COPY_ALLOWED = &H2
    Const MOVEFILE_DELAY_UNTIL_REBOOT = &H4

    ''' <summary>
    ''' MakeShortCutMenu maps each value to one WScript.Shell SpecialFolders name; ALLUSERS entries
    ''' are folders shared by all accounts, CURRENTUSERS entries belong to the running user.
    ''' </summary>
    Enum ShortcutLocation
        ALLUSERS_DESKTOP
        ALLUSERS_STARTMENU
        ALLUSERS_PROGRAMS
        ALLUSERS_STARTUP
        CURRENTUSERS_DESKTOP
        CURRENTUSERS_FAVORITES
        CURRENTUSERS_FONTS
        CURRENTUSERS_MYDOCUMENTS
        CURRENTUSERS_NETHOOD
        CURRENTUSERS_PRINTHOOD
        CURRENTUSERS_PROGRAMS
        CURRENTUSERS_RECENT
        CURRENTUSERS_SENDTO
        CURRENTUSERS_STARTMENU
        CURRENTUSERS_STARTUP
        CURRENTUSERS_TEMPLATES
    End Enum


    ''' <summary>
    ''' Selects which FileInfo property GetFileInfo returns; the results differ in type (Date, Long,
    ''' String), so callers must convert the returned Object.
    ''' </summary>
    Enum FileInfoItem
        LastWriteTime = 0
        Length
        FolderName
        Name
    End Enum

    ''' <summary>
    ''' FileOnly and FolderOnly are distinct bits and All is their sum, but GetFileCount matches
    ''' each value exactly rather than testing bits.
    ''' </summary>
    Enum FileCountMode
        FileOnly = 1
        FolderOnly = 2
        All = 3
    End Enum

    Enum FileVersionItem
        FileVersion = 0
        CompanyName
    End Enum


    ''' <summary>
    ''' Any value outside these three falls back to the recycle bin in DeleteFile.
    ''' </summary>
    Enum FILEDELETEMODE
        DeletePermanently = 0
        SendToRecycleBin = 1
        NoMessage = 2
    End Enum

    ''' <summary>
    ''' Values are Windows code pages handed straight to Encoding.GetEncoding, so 932 gives
    ''' Shift-JIS and 65001 gives UTF-8.
    ''' </summary>
    Enum FILEENCODETYPE
        SHIFTJIS = 932
        UTF8 = 65001
    End Enum

    ''' <summary>
    ''' Counts only the immediate children of ParentFolder, because GetFiles and GetDirectories
    ''' search the top level by default. A missing folder raises an error to the caller, since
    ''' nothing here traps it. Example: a folder with 3 files and 2 subfolders gives 3 for FileOnly,
    ''' 2 for FolderOnly and 5 for All.
    ''' </summary>
    Public Function GetFileCount(ByVal ParentFolder As String, ByVal Mode As FileCountMode) As Integer

        Dim fl As Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim dr As Collections.ObjectModel.ReadOnlyCollection(Of String)

        Select Case Mode
            Case FileCountMode.FileOnly
                Return My.Computer.FileSystem.GetFiles(ParentFolder).Count

            Case FileCountMode.FolderOnly
                dr = My.Computer.FileSystem.GetDirectories(ParentFolder)
                Return dr.Count

            Case FileCountMode.All
                fl = My.Computer.FileSystem.GetFiles(ParentFolder)
                dr = My.Computer.FileSystem.GetDirectories(ParentFolder)
                Return (fl.Count + dr.Count)
        End Select

        ' Reached only for a Mode outside 1..3.
        Return 0

    End Function

    ''' <summary>
    ''' Builds Title.lnk in a shell special folder, or in SubPath under it, and creates that folder
    ''' when it is missing. On success ResultPath receives the .lnk path, including when an existing
    ''' file is kept because OverWriteFlg is False. Each False return sets ResultPath to an empty
    ''' string. Errors from the COM calls are not trapped and reach the caller.
    ''' </summary>
    Public Function MakeShortCutMenu(ByVal MakeMode As ShortcutLocation, ByVal SubPath As String, ByVal Title As String, ByVal AppPath As String, ByVal CLine As String, ByVal IconInfo As String, ByVal OverWriteFlg As Boolean, ByRef ResultPath As String) As Boolean

        Dim objWSH As Object
        Dim oURL As Object
        Dim Fnm As String

        '' シェルオブジェクトが取得できなかった場合脱出
        objWSH = CreateObject("WScript.Shell")
        If objWSH Is Nothing Then
            ResultPath = ""
            Return False
        End If

        ' Stays empty for a MakeMode outside the enum; with no SubPath the folder check below then
        ' fails and the function returns False.
        Fnm = ""

        ' オプションによりフォルダ決定
        Select Case MakeMode
            Case ShortcutLocation.ALLUSERS_DESKTOP
                Fnm = objWSH.SpecialFolders.Item("AllUsersDesktop")
            Case ShortcutLocation.ALLUSERS_STARTMENU
                Fnm = objWSH.SpecialFolders.Item("AllUsersStartMenu")
            Case ShortcutLocation.ALLUSERS_PROGRAMS
                Fnm = objWSH.SpecialFolders.Item("AllUsersPrograms")
            Case ShortcutLocation.ALLUSERS_STARTUP
                Fnm = objWSH.SpecialFolders.Item("AllUsersStartup")
            Case ShortcutLocation.CURRENTUSERS_DESKTOP
                Fnm = objWSH.SpecialFolders.Item("Desktop")
            Case ShortcutLocation.CURRENTUSERS_FAVORITES
                Fnm = objWSH.SpecialFolders.Item("Favorites")
            Case ShortcutLocation.CURRENTUSERS_FONTS
                Fnm = objWSH.SpecialFolders.Item("Fonts")
            Case ShortcutLocation.CURRENTUSERS_MYDOCUMENTS
                Fnm = objWSH.SpecialFolders.Item("MyDocuments")
            Case ShortcutLocation.CURRENTUSERS_NETHOOD
                Fnm = objWSH.SpecialFolders.Item("NetHood")
            Case ShortcutLocation.CURRENTUSERS_PRINTHOOD
                Fnm = objWSH.SpecialFolders.Item("PrintHood")
            Case ShortcutLocation.CURRENTUSERS_PROGRAMS
                Fnm = objWSH.SpecialFolders.Item("Programs")
            Case ShortcutLocation.CURRENTUSERS_RECENT
                Fnm = objWSH.SpecialFolders.Item("Recent")
            Case ShortcutLocation.CURRENTUSERS_SENDTO
                Fnm = objWSH.SpecialFolders.Item("SendTo")
            Case ShortcutLocation.CURRENTUSERS_STARTMENU
                Fnm = objWSH.SpecialFolders.Item("StartMenu")
            Case ShortcutLocation.CURRENTUSERS_STARTUP
                Fnm = objWSH.SpecialFolders.Item("Startup")
            Case ShortcutLocation.CURRENTUSERS_TEMPLATES
                Fnm = objWSH.SpecialFolders.Item("Templates")
        End Select

        ' SubPath is joined as a relative folder and may span several levels, for example
        ' "Tools\Sub"; CreateFolder below makes any missing levels.
        If SubPath <> "" Then
            Fnm = Fnm & "\" & SubPath
        End If

        ' もし、フォルダがなかった場合、スクリプト作成のためフォルダを作成
        If CheckFolder(Fnm) = False Then
            CreateFolder(Fnm)
            ' Re-checks rather than trusting CreateFolder's result, so a shortcut is written only
            ' into a folder that exists.
            If CheckFolder(Fnm) = False Then
                ResultPath = ""
                Return False
            End If
        End If

        Fnm = Fnm & "\" & Title & ".lnk"
        ' もし、ファイルが既に存在している場合、必要に応じて再作成
        If CheckFile(Fnm) = True And OverWriteFlg = False Then
            ResultPath = Fnm
            Return True
        End If

        ' CreateShortcut only builds or loads the shortcut object in memory; nothing is written to
        ' disk until Save.
        oURL = objWSH.CreateShortcut(Fnm)
        ' 新しいファイルが作成できなかった
        If oURL Is Nothing Then
            ResultPath = ""
            Return False
        End If

        '' ショートカットファイルを設定する
        '' リンク先
        oURL.TargetPath = AppPath
        '' 起動時のオプション
        oURL.Arguments = CLine
        ' An empty IconInfo leaves the icon to come from the target; a value may carry an icon
        ' index, as in "file.exe,0".
        If IconInfo <> "" Then
            oURL.IconLocation = IconInfo
        End If

        '' 保存する
        oURL.Save()

        '' 後始末
        oURL = Nothing
        objWSH = Nothing

        '' ことだまを作成する
        ResultPath = Fnm
        Return True

    End Function

    ''' <summary>
    ''' If GetFolderPath throws, On Error Resume Next skips the Return, and the function returns
    ''' Nothing.
    ''' </summary>
    Public Function GetSystemFolder() As String
        On Error Resume Next

        Return System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)

    End Function

    ''' <summary>
    ''' Reads the file's version resource and joins major, a dot, then minor and build side by side
    ''' with no separator between them, so parts 2, 1 and 5 give "2.15". Errors, such as a missing
    ''' file, are not trapped.
    ''' </summary>
    Public Function GetFileVersion(ByVal Filename As String) As String

        Dim fv As System.Diagnostics.FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                                                                Filename)
        ' バージョン番号を表示する
        Dim verA As String
        Dim verB As String
        Dim verC As String

        ' Each Integer part is converted implicitly to String on assignment.
        verA = fv.FileMajorPart          ' アセンブリのバージョン(メジャー番号)
        verB = fv.FileMinorPart          ' アセンブリのバージョン(マイナー番号)
        verC = fv.FileBuildPart          ' アセンブリのバージョン(ビルド番号)

        Return verA & "." & verB & verC

    End Function

    ''' <summary>
    ''' Writes Title.lnk into an explicit ParentPath, which must already exist, because this
    ''' function never creates folders; it also clears the shortcut's hotkey. A missing ParentPath,
    ''' or any runtime error, ends at the CREATEMENUITEM label with an empty ResultPath and False.
    ''' OverWriteFlg is ByRef but is only read.
    ''' </summary>
    Public Function CreateMenuItem(ByVal ParentPath As String, ByVal Title As String, ByVal AppPath As String, ByVal CLine As String, ByVal IconInfo As String, ByRef OverWriteFlg As Boolean, ByRef ResultPath As String) As Boolean

        Dim objWSH As Object
        Dim oURL As Object
        Dim Fnm As String

        On Error GoTo CREATEMENUITEM

        '' シェルオブジェクトが取得できなかった場合脱出
        objWSH = CreateObject("WScript.Shell")
        ' This early exit leaves ResultPath as the caller passed it.
        If objWSH Is Nothing Then
            Return False
        End If

        ' フォルダがある場合のみショートカットを作成
        If CheckFolder(ParentPath) = True Then

            Fnm = ParentPath & "\" & Title & ".lnk"
            ' もし、ファイルが既に存在している場合、再作成
            If CheckFile(Fnm) = True And OverWriteFlg = False Then
                ResultPath = Fnm
                Return True
            End If

            oURL = objWSH.CreateShortcut(Fnm)

            '' ショートカットファイルを設定する
            '' リンク先
            oURL.TargetPath = AppPath
            '' 起動時のオプション
            oURL.Arguments = CLine
            '' ホットキ
            oURL.Hotkey = ""
            If IconInfo <> "" Then
                oURL.IconLocation = IconInfo
            End If

            '' 保存する
            oURL.Save()

            '' 後始末
            oURL = Nothing
            objWSH = Nothing

            '' ことだまを作成する
            ResultPath = Fnm
            Return True

        End If

' Reached by falling through when ParentPath does not exist, and by a jump from any trapped error,
' including a failed Save.
CREATEMENUITEM:
        ResultPath = ""
        Return False
    End Function

    ''' <summary>
    ''' Creates Foldername, including any missing parent levels, and reports whether it exists
    ''' afterwards. Errors from CreateDirectory are swallowed, so an invalid or inaccessible path
    ''' simply yields False. A folder that already exists returns True without any call.
    ''' </summary>
    Public Function CreateFolder(ByVal Foldername As String) As Boolean

        '' すでにフォルダがある場合
        On Error Resume Next
        If CheckFolder(Foldername) = True Then
            Return True
        End If

        My.Computer.FileSystem.CreateDirectory(Foldername)

        If CheckFolder(Foldername) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Asks Windows to delete Filename at the next restart instead of now, so a file that is in use
    ''' can still be scheduled for removal. Passing Nothing as the new name together with
    ''' MOVEFILE_DELAY_UNTIL_REBOOT makes MoveFileEx register a delete rather than a move.
    ''' </summary>
    Public Function DeleteFileForReboot(ByVal Filename As String) As Boolean
        ' =================================================================
        ' Description   :ファイルの削除(リブート時)
        ' Parameter     :Filename　- ファイル名
        ' Return Value  : Boolean
        ' =================================================================
        Dim rc As Integer = 0

        On Error Resume Next

        '' まず現在のファイル名に、ドライブ名が含まれていないかを確認する
        '' DeleteFileForRebootは指定の性質上、ドライブ名のないファイルを
        '' 想定していているため
        If InStr(1, Filename, ":\") = 0 Then
            Return False
        End If

        ' A missing file is rejected before MoveFileEx is called.
        If CheckFile(Filename) = False Then
            Return False
        End If

        rc = MoveFileEx(Filename, Nothing, MOVEFILE_DELAY_UNTIL_REBOOT)

        ' Nonzero means the delete was registered, not that the file is gone; the file stays until
        ' the restart.
        If rc <> 0 Then
            Return True  '' 正常終了
        End If

        Return False   '' 異常終了
    End Function

    ''' <summary>
    ''' Returns the FileVersion or CompanyName string from the file's version resource. A missing
    ''' file or any other error jumps to the label and returns an empty string, and an InfoIndex
    ''' that matches no case falls through to the same label.
    ''' </summary>
    Public Function GetFileVersionInfo(ByVal FileName As String, ByVal InfoIndex As FileVersionItem) As Object

        Dim fvi As System.Diagnostics.FileVersionInfo

        On Error GoTo GETFILEVERSIONINFO
        fvi = System.Diagnostics.FileVersionInfo.GetVersionInfo(FileName)

        Select Case InfoIndex
            Case FileVersionItem.FileVersion
                Return fvi.FileVersion
            Case FileVersionItem.CompanyName
                Return fvi.CompanyName
        End Select

GETFILEVERSIONINFO:
        Return ""

    End Function

    ''' <summary>
    ''' Deletes an existing file in the way DeleteMode selects and returns True only when no error
    ''' was raised; a missing file returns False before anything is attempted. Errors, including the
    ''' user cancelling a shell error dialog, jump to the DELETEFILE label and return False.
    ''' </summary>
    Public Function DeleteFile(ByVal Filename As String, ByVal DeleteMode As FILEDELETEMODE) As Boolean
        ' =================================================================
        ' Description   :ファイルの削除
        ' Parameter     :Filename　- ファイル名
        ' Return Value  : Boolean
        ' =================================================================
        On Error GoTo DELETEFILE

        If CheckFile(Filename) = False Then
            Return False
        End If

        Select Case DeleteMode
            Case FILEDELETEMODE.DeletePermanently
                '' ファイルを完全削除
                My.Computer.FileSystem.DeleteFile(Filename, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)
            Case FILEDELETEMODE.SendToRecycleBin
                '' ゴミ箱に送る
                My.Computer.FileSystem.DeleteFile(Filename, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            ' Skips the shell entirely: attributes are reset to normal first so that a read-only,
            ' hidden or system file can be removed by Kill, which shows no dialog and bypasses the
            ' recycle bin.
            Case FILEDELETEMODE.NoMessage
                ''  Read Only を削除し削除
                SetAttr(Filename, vbNormal)
                'v 2.22 削除に失敗したことを検知して direct kill
                Kill(Filename)
                If Err.Number <> 0 Then
                    GoTo DELETEFILE
                End If
            ' Any other DeleteMode value behaves like SendToRecycleBin.
            Case Else
                '' ゴミ箱に送る
                My.Computer.FileSystem.DeleteFile(Filename, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End Select

        Return True

DELETEFILE:
        Return False        '' 正常削除失敗

    End Function

    ''' <summary>
    ''' True only for an existing directory; a path naming a file, an empty string or Nothing gives
    ''' False.
    ''' </summary>
    Public Function CheckFolder(ByVal Folder As String) As Boolean
        ' =================================================================
        ' Description   :フォルダの存在確認
        ' Parameter     :Folder　- フォルダ
        ' Return Value  : Boolean
        ' =================================================================
        On Error Resume Next

        If My.Computer.FileSystem.DirectoryExists(Folder) = True Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Deletes Folder with all its files and subfolders and swallows errors, judging success only
    ''' by whether the folder still exists afterwards. A folder that never existed therefore also
    ''' returns True, while a partial deletion that leaves the folder in place returns False.
    ''' </summary>
    Public Function DeleteFolder(ByVal Folder As String) As Boolean
        ' =================================================================
        ' Description   :フォルダの削除
        ' Parameter     :Folder　- フォルダ名
        ' Return Value  : Boolean
        ' =================================================================
        On Error Resume Next

        My.Computer.FileSystem.DeleteDirectory(Folder, FileIO.DeleteDirectoryOption.DeleteAllContents)

        If CheckFolder(Folder) = True Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Copies BasePath\FileName to CopyPath\FileName, joining each part with a backslash, so
    ''' BasePath "C:\src" and FileName "a.txt" give "C:\src\a.txt". Success means only that the
    ''' destination exists afterwards. When OverWriteFlg is False and the destination already
    ''' exists, the copy error is swallowed and True is still returned, with the old file left in
    ''' place.
    ''' </summary>
    Public Function CopyFile(ByVal FileName As String, ByVal BasePath As String, ByVal CopyPath As String, ByVal OverWriteFlg As Boolean) As Boolean
        ' =================================================================
        ' Description   :コピー
        ' Parameter     :FileName   - コピー対象ファイル名
        '                BasePath   - コピー元フォルダ
        '                CopyPath   - コピー先フォルダ
        ' Return Value  : Boolean
        '                    true  - 成功
        '                    false - 失敗
        ' =================================================================
        Dim Source As String
        Dim Dest As String

        On Error Resume Next
        Source = BasePath & "\" & FileName
        Dest = CopyPath & "\" & FileName
        My.Computer.FileSystem.CopyFile(Source, Dest, OverWriteFlg)

        If CheckFile(Dest) = True Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Writes or appends NewText using the code page EncodeType names, and without append mode
    ''' replaces an existing file. Any error, including an unsupported code page or an inaccessible
    ''' path, jumps to the label and returns False.
    ''' </summary>
    Public Function TextFileWrite(ByVal Filename As String, ByVal NewText As String, ByVal IsAppendMode As Boolean, ByVal EncodeType As FILEENCODETYPE) As Boolean
        ' =================================================================
        ' Description   :テキストファイル書き込み
        ' Parameter     :Filename　- ファイル名
        '                NewText   - 書き込みテキスト
        '                IsAppendMode - 追加書き込み
        '                EncodeType - エンコード
        ' Return Value  : Boolean
        '                    true  - 成功
        '                    false - 失敗
        ' =================================================================
        On Error GoTo TEXTFILEWRITE

        My.Computer.FileSystem.WriteAllText(Filename, NewText, IsAppendMode, System.Text.Encoding.GetEncoding(EncodeType))

        Return True
' Only errors reach this label, because the successful path returns before it.
TEXTFILEWRITE:
        Return False
    End Function

    ''' <summary>
    ''' Returns the whole file decoded with the given code page. A missing file or a failed read
    ''' gives an empty string, because a trapped error leaves ReadText at its initial value. An
    ''' empty file also gives an empty string, so the result alone does not tell these cases apart.
    ''' </summary>
    Public Function TextFileReadAll(ByVal Filename As String, ByVal EncodeType As FILEENCODETYPE) As String
        ' =================================================================
        ' Description   :テキストファイル読み
        ' Parameter     :Filename　- ファイル名
        ' Return Value  : 
        '               : 失敗の場合、空
        ' =================================================================
        Dim ReadText As String
        ReadText = ""

        On Error Resume Next
        If My.Computer.FileSystem.FileExists(Filename) = False Then
            Return ""
        End If

        ReadText = My.Computer.FileSystem.ReadAllText(Filename, System.Text.Encoding.GetEncoding(EncodeType))

        Return ReadText

    End Function

    ''' <summary>
    ''' Renames a file in place: NewName is a bare file name in the same folder, not a path. Each
    ''' failed precondition returns False: a missing source, an empty NewName, a folder that cannot
    ''' be resolved, or an existing file with the new name. Success requires the new name to exist
    ''' and the old one to be gone afterwards, while any error from RenameFile itself is swallowed.
    ''' </summary>
    Public Function Rename(ByVal OrgName As String, ByVal NewName As String) As Boolean
        ' =================================================================
        ' Description   :ファイルの移動
        ' Parameter     :OrgName　- オリジナルファイル名
        '                NewName　- 新名称
        ' Return Value  : Boolean
        ' =================================================================
        Dim FolderPath As String
        FolderPath = ""

        On Error Resume Next

        If CheckFile(OrgName) = False Then
            Return False
        End If

        If Len(NewName) = 0 Then
            Return False
        End If

        FolderPath = GetFileInfo(OrgName, FileInfoItem.FolderName)
        If FolderPath = "" Then
            Return False
        End If

        ' Example: OrgName "C:\work\a.txt" with NewName "b.txt" checks "C:\work\b.txt". On a
        ' case-insensitive volume a case-only change such as "A.txt" finds the original file here
        ' and is refused.
        If CheckFile(FolderPath & "\" & NewName) = True Then
            Return False
        End If

        My.Computer.FileSystem.RenameFile(OrgName, NewName)
        If CheckFile(FolderPath & "\" & NewName) = True Then
            If CheckFile(OrgName) = False Then
                Return True
            End If
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns one property of an existing file as Object: a Date for LastWriteTime, a Long byte
    ''' count for Length, the folder path for FolderName, or the name with extension for Name. A
    ''' missing file returns an empty string, while an InfoIndex that matches no case returns
    ''' Nothing.
    ''' </summary>
    Public Function GetFileInfo(ByVal FileName As String, ByVal InfoIndex As FileInfoItem) As Object
        ' =================================================================
        ' Description   :ファイル情報の取得
        ' Parameter     :FileName　- ファイル名
        '                InfoIndex　- 取得するファイル情報を指定する FileInfoItem索引を指定
        '                             正しくない場合、空文字列
        ' Return Value  : Object
        ' =================================================================
        Dim fInfo As System.IO.FileInfo

        On Error Resume Next

        '' ファイルが存在しない場合、空文字列を返す
        If CheckFile(FileName) = False Then
            Return ""
        End If

        fInfo = My.Computer.FileSystem.GetFileInfo(FileName)

        GetFileInfo = Nothing

        ' Select Case
        Select Case InfoIndex

            Case FileInfoItem.LastWriteTime
                GetFileInfo = fInfo.LastWriteTime

            Case FileInfoItem.Length
                GetFileInfo = fInfo.Length

            Case FileInfoItem.FolderName
                GetFileInfo = fInfo.DirectoryName

            Case FileInfoItem.Name
                GetFileInfo = fInfo.Name

        End Select

    End Function

    ''' <summary>
    ''' True only for an existing file; a directory path, an empty string or Nothing gives False.
    ''' </summary>
    Public Function CheckFile(ByVal Filename As String) As Boolean
        ' =================================================================
        ' Description   :ファイルの存在確認
        ' Parameter     :Filename　- ファイル名
        ' Return Value  : Boolean
        ' =================================================================
        On Error Resume Next

        If My.Computer.FileSystem.FileExists(Filename) = True Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns the free space on a drive in whole megabytes. Only the first character of DriveName
    ''' is used, so "C", "C:" and "C:\Temp" all query drive C. Any error, such as an empty name or a
    ''' drive that does not exist, skips the assignment and leaves Fsize at 0.
    ''' </summary>
    Public Function GetDriveFreeSpace(ByVal DriveName As String) As Integer

        Dim diCurrentDrive As System.IO.DriveInfo
        Dim CurrentDriveName As String
        Dim Fsize As Integer

        CurrentDriveName = ""
        Fsize = 0

        On Error Resume Next

        CurrentDriveName = DriveName
        If 1 <> Len(CurrentDriveName) Then
            CurrentDriveName = Left(CurrentDriveName, 1)
        End If

        ' The byte count is divided by 1024 twice, and CType rounds to the nearest integer,
        ' sending halves to the even value. For example, 1,572,864 bytes is 1.5 MB and returns 2,
        ' and 2,621,440 bytes is 2.5 MB and also returns 2.
        diCurrentDrive = My.Computer.FileSystem.GetDriveInfo(CurrentDriveName)

        ''  byte in MB 
        Fsize = CType(diCurrentDrive.TotalFreeSpace / 1024 / 1024, Integer)

        Return Fsize

    End Function

End Class
