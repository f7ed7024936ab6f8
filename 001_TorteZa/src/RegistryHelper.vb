' Reads and writes registry values and subkeys under one hive and subkey path held in instance
' state, and separately reads and writes sections and keys of a Shift-JIS INI file. Callers set
' HKEY and SubKey first; each registry method then picks the base hive with a Select Case, opens
' or creates the subkey for that one call and closes it again. DeleteKey and DeleteSubKey check
' their own work afterwards, DeleteKey by reading the value back through GetValue. The INI methods
' ignore the registry state: each reads the whole file through ReadINILines, which finds the
' section's header line and the next header, then uses INIKeyName to match "key=value" lines, and
' SetINIValue writes the whole file back.
Imports Microsoft.Win32

Public Class RegistryHelper

    ''' <summary>
    ''' The members are only compared in the Select Case statements, and only CURRENT_USER,
    ''' LOCAL_MACHINE and USERS have branches, so the other hives are treated as unmapped.
    ''' </summary>
    Public Enum REGTOPKEY
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
        HKEY_PERFORMANCE_DATA = &H80000004
        HKEY_CURRENT_CONFIG = &H80000005
        HKEY_DYN_DATA = &H80000006
    End Enum

    'default value
    Private mhkHKey As REGTOPKEY = 0
    ''' <summary>
    ''' Empty means no subkey is chosen: SetValue, GetValue, DeleteKey and DeleteSubKey return False
    ''' with it, while GetSubkeys does not check it.
    ''' </summary>
    Private mstrSubKey As String = ""

    ' 設定機碼值
    ' HKey:  設定欲操作之REGTOPKEY
    ' SubKey:  目前欲操作之機碼名, 開頭不可有\
    '   例:  Software\Microsoft
    ' KeyName:  機碼項, 開頭不可有\
    ' NewValue:  存入的機碼值
    Public Function SetValue(ByVal KeyName As String, ByVal NewValue As Object) As Boolean

        Dim objBase As RegistryKey = Nothing
        Dim objReg As RegistryKey

        ' Any exception from the registry calls jumps to ExitFunc, so a failure reaches the caller
        ' only as False.
        On Error GoTo ExitFunc

        If HKEY = 0 Then Return False
        If mstrSubKey = "" Then Return False

        ' Any other hive leaves objBase empty, so the registry call throws and the function returns
        ' False.
        Select Case HKEY
            Case REGTOPKEY.HKEY_CURRENT_USER
                objBase = Registry.CurrentUser
            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                objBase = Registry.LocalMachine
            Case REGTOPKEY.HKEY_USERS
                objBase = Registry.Users
        End Select

        ' Creates the subkey path when it does not exist yet. The key is closed after use: Mono's
        ' Registry.SetValue/GetValue leave theirs open for the life of the process, and an open key
        ' keeps the values first read, so another program's later writes were never seen.
        objReg = objBase.CreateSubKey(mstrSubKey)
        objReg.SetValue(KeyName, NewValue)
        objReg.Close()
        Return True

ExitFunc:
        Return False

    End Function

    ' 取得所有次層機碼
    ' HKey:  設定欲操作之REGTOPKEY
    ' SubKey:  目前欲操作之機碼名, 開頭不可有\
    '   例:  Software\Microsoft
    ' SubKeys: 次機碼數組, 若無機碼則為空陣列
    ' 傳回值:  所得到之次機碼數目
    Public Function GetSubkeys(ByRef SubKeys() As String) As Integer

        Dim objReg As RegistryKey = Nothing
        Dim ScnCount As Integer

        Select Case mhkHKey

            Case REGTOPKEY.HKEY_CURRENT_USER
                objReg = Registry.CurrentUser.OpenSubKey(mstrSubKey, False)
            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                objReg = Registry.LocalMachine.OpenSubKey(mstrSubKey, False)
            Case REGTOPKEY.HKEY_USERS
                objReg = Registry.Users.OpenSubKey(mstrSubKey, False)

        End Select

        ' For an unmapped hive or a subkey that cannot be opened, SubKeys keeps whatever the
        ' caller passed in and 0 is returned.
        If objReg Is Nothing Then
            Return 0
        End If

        ' Only the names of immediate children are returned, not full paths.
        SubKeys = objReg.GetSubKeyNames()
        ScnCount = objReg.SubKeyCount

        objReg.Close()
        objReg = Nothing

        Return ScnCount

    End Function

    ' 刪除機碼項
    ' HKey:  設定欲操作之REGTOPKEY
    ' SubKey:  目前欲操作之機碼名, 開頭不可有\
    '   例:  Software\Microsoft
    ' KeyName:  機碼項, 開頭不可有\
    ' 傳回值: 是否成功刪除此機碼項
    Public Function DeleteKey(ByVal KeyName As String) As Boolean

        Dim strKey As String = ""
        Dim strKeyName As String = ""
        Dim objReg As Microsoft.Win32.RegistryKey
        Dim vt As Object = Nothing

        ' With Resume Next, a DeleteValue that throws (for example on an absent value) does not
        ' stop the method; the GetValue check after it decides the result.
        On Error Resume Next

        If mstrSubKey = "" Then Return False

        '清除開頭與結尾的反斜線
        strKeyName = KeyName
        ' Only one backslash is stripped at each end, so "\Name\" becomes "Name".
        If "\" = Left(strKeyName, 1) Then strKeyName = Mid(strKeyName, 2)
        If "\" = Right(strKeyName, 1) Then strKeyName = Left(strKeyName, Len(strKeyName) - 1)

        '刪除機碼項
        strKey = strKeyName
        strKeyName = ""

        Select Case mhkHKey

            Case REGTOPKEY.HKEY_CURRENT_USER
                objReg = Registry.CurrentUser.OpenSubKey(mstrSubKey, True)
                If objReg Is Nothing Then Return False
                objReg.DeleteValue(strKey)
                objReg.Close()
                objReg = Nothing
                '檢查是否已刪除
                If Me.GetValue(strKey, "", vt) Then Return False

            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                objReg = Registry.LocalMachine.OpenSubKey(mstrSubKey, True)
                If objReg Is Nothing Then Return False
                objReg.DeleteValue(strKey)
                objReg.Close()
                objReg = Nothing
                '檢查是否已刪除
                If Me.GetValue(strKey, "", vt) Then Return False

            Case REGTOPKEY.HKEY_USERS
                objReg = Registry.Users.OpenSubKey(mstrSubKey, True)
                If objReg Is Nothing Then Return False
                objReg.DeleteValue(strKey)
                objReg.Close()
                objReg = Nothing
                '檢查是否已刪除
                If Me.GetValue(strKey, "", vt) Then Return False

        End Select

        ' Unmapped hives skip every case and also arrive here.
        Return True

    End Function

    ' 取得機碼值
    ' HKey:  設定欲操作之REGTOPKEY
    ' SubKey:  目前欲操作之機碼名, 開頭不可有\
    '   例:  Software\Microsoft
    ' KeyName:  機碼項, 開頭不可有\
    ' DefValue:  若不指定機碼值(Value) 則取得此預設值
    ' Value:  除字串資料之外, 請傳變體數據, 以取正確資料
    '         若此回為空值, 則傳入之變體數據必須為空值
    ' 傳回值:  True 取值成功
    '          False 取值不成功
    Public Function GetValue(ByVal KeyName As String, _
                             ByVal DefValue As Object, _
                             ByRef Value As Object) As Boolean

        Dim vtRes As Object
        Dim objBase As RegistryKey = Nothing
        Dim objReg As RegistryKey = Nothing

        On Error Resume Next

        'Always return the default value (incase of failure)
        Value = DefValue
        If HKEY = 0 Then Return False
        If mstrSubKey = "" Then Return False

        Select Case HKEY
            Case REGTOPKEY.HKEY_CURRENT_USER
                objBase = Registry.CurrentUser
            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                objBase = Registry.LocalMachine
            Case REGTOPKEY.HKEY_USERS
                objBase = Registry.Users
        End Select

        ' Nothing both when the key is missing (the calls fail and vtRes stays Nothing) and when the
        ' value is missing, so both give False. The key is closed after use, as in SetValue.
        objReg = objBase.OpenSubKey(mstrSubKey, False)
        ' A stored empty string is not Nothing, so it counts as success and Value becomes "".
        vtRes = objReg.GetValue(KeyName, Nothing)
        objReg.Close()

        If vtRes Is Nothing Then

            GetValue = False
            Exit Function

        Else

            Value = vtRes
            GetValue = True
            Exit Function

        End If

    End Function

    ' 刪除次機碼
    ' HKey:  設定欲操作之REGTOPKEY
    ' SubKey:  目前欲操作之機碼名, 開頭不可有\
    '   例:  Software\Microsoft
    ' KeyName:  欲移除的次機碼, 開頭不可有\
    Public Function DeleteSubKey(ByVal KeyName As String) As Boolean

        Dim strName As String = ""
        Dim strKey As String = ""
        Dim objReg As Microsoft.Win32.RegistryKey

        If mstrSubKey = "" Then Return False

        '清除開頭與結尾的反斜線
        strKey = KeyName
        If "\" = Left(strKey, 1) Then strKey = Mid(strKey, 2)
        If "\" = Right(strKey, 1) Then strKey = Left(strKey, Len(strKey) - 1)

        '刪除次機碼
        strName = mstrSubKey & "\" & strKey

        Select Case mhkHKey

            Case REGTOPKEY.HKEY_CURRENT_USER
                ' Opening first confirms that the key exists, so a missing key returns False
                ' before any deletion is tried.
                objReg = Registry.CurrentUser.OpenSubKey(strName, False)
                If objReg Is Nothing Then Return False
                objReg.Close()
                ' DeleteSubKeyTree removes the key with all its descendants. There is no error
                ' handler here, so an exception from it reaches the caller; the reopen below
                ' checks that the key is gone.
                Registry.CurrentUser.DeleteSubKeyTree(strName)
                objReg = Nothing
                objReg = Registry.CurrentUser.OpenSubKey(strName, False)
                If Not objReg Is Nothing Then
                    objReg.Close()
                    Return False
                End If

            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                objReg = Registry.LocalMachine.OpenSubKey(strName, False)
                If objReg Is Nothing Then Return False
                objReg.Close()
                Registry.LocalMachine.DeleteSubKeyTree(strName)
                objReg = Nothing
                objReg = Registry.LocalMachine.OpenSubKey(strName, False)
                If Not objReg Is Nothing Then
                    objReg.Close()
                    Return False
                End If

            Case REGTOPKEY.HKEY_USERS
                objReg = Registry.Users.OpenSubKey(strName, False)
                If objReg Is Nothing Then Return False
                objReg.Close()
                Registry.Users.DeleteSubKeyTree(strName)
                objReg = Nothing
                objReg = Registry.Users.OpenSubKey(strName, False)
                If Not objReg Is Nothing Then
                    objReg.Close()
                    Return False
                End If

        End Select

        ' Unmapped hives also end here without touching the registry.
        Return True

    End Function

    ' INIファイル(Shift-JIS, CRLF)の値を取得
    ' Value:  記録されている値(前後の引用符は除く), 無ければDefValue
    ' 傳回值:  True キーがある
    Public Function GetINIValue(ByVal Section As String, ByVal Key As String, ByVal DefValue As Object, _
                                ByRef Value As Object, ByVal FileName As String) As Boolean
        Dim intHead, intTail, i As Integer
        ' For a missing section Head and Tail are both -1, so the loop below runs zero times and
        ' DefValue stays.
        Dim objLines As List(Of String) = ReadINILines(FileName, Section, intHead, intTail)
        Dim strBuf As String

        Value = DefValue
        For i = intHead + 1 To intTail - 1
            ' The key match ignores case, and the first matching line in the section wins.
            If INIKeyName(objLines(i)) <> "" AndAlso StrComp(INIKeyName(objLines(i)), Key, CompareMethod.Text) = 0 Then
                ' The value is taken from after the first "=", so "a = b=c" yields "b=c".
                strBuf = Trim(Mid(objLines(i), InStr(objLines(i), "=") + 1))
                ' Quotes are stripped only when both ends hold the same quote character: "abc" in
                ' double quotes gives abc, while a double quote paired with a single quote is kept
                ' as written.
                If Len(strBuf) >= 2 AndAlso Left(strBuf, 1) = Right(strBuf, 1) AndAlso (Left(strBuf, 1) = """" Or Left(strBuf, 1) = "'") Then
                    strBuf = Mid(strBuf, 2, Len(strBuf) - 2)
                End If
                Value = strBuf
                Return True
            End If
        Next
        Return False

    End Function

    ' INIファイルへ値を書き込む
    ' Key:  Nothingならセクションごと削除
    ' Value:  Nothingならキーを削除
    ' QuoteFlg:  Trueなら値を引用符で囲む
    Public Function SetINIValue(ByVal Section As String, ByVal Key As String, ByVal Value As Object, _
                                ByVal FileName As String, ByVal QuoteFlg As Boolean) As Boolean
        Dim intHead, intTail, i As Integer
        Dim objLines As List(Of String) = ReadINILines(FileName, Section, intHead, intTail)
        Dim strLine As String = ""

        If Key Is Nothing Then
            ' Removes the header and every line up to the next header: for [A], x=1, [B] the Head
            ' is 0 and the Tail is 2, so the first two lines go.
            If intHead >= 0 Then objLines.RemoveRange(intHead, intTail - intHead)
        Else
            If Value IsNot Nothing Then
                ' When Value is Nothing, strLine stays "" and is never inserted, so that path only
                ' deletes.
                strLine = Key & "=" & IIf(QuoteFlg, """" & CStr(Value) & """", CStr(Value))
            End If
            ' Exit For leaves i on the matching line, while a full pass ends with i = intTail, so
            ' i < intTail tests for a match. For a missing section i is 0 and intTail is -1, so
            ' that test fails as well.
            For i = intHead + 1 To intTail - 1
                If StrComp(INIKeyName(objLines(i)), Key, CompareMethod.Text) = 0 Then Exit For
            Next
            If i < intTail Then
                objLines.RemoveAt(i)
                If Value IsNot Nothing Then objLines.Insert(i, strLine)
            ElseIf Value IsNot Nothing Then
                ' A missing section is appended at the end of the file. intHead stays -1, but the
                ' new header is not blank, so the loop below stops on it and the key goes right
                ' after it.
                If intHead < 0 Then
                    objLines.Add("[" & Section & "]")
                    intTail = objLines.Count
                End If
                '空行の前に追加
                Do While intTail - 1 > intHead AndAlso Trim(objLines(intTail - 1)) = ""
                    intTail = intTail - 1
                Loop
                objLines.Insert(intTail, strLine)
            End If
        End If
        ' The file is rewritten on every call, even when nothing changed. Lines are joined with
        ' CRLF plus one trailing CRLF, and an emptied list writes an empty file.
        IO.File.WriteAllText(FileName, String.Join(vbCrLf, objLines.ToArray()) & IIf(objLines.Count > 0, vbCrLf, ""), Text.Encoding.GetEncoding(932))
        Return True

    End Function

    ' セクションの「キー=値」行を取得
    ' Result:  各行の後にNUL, 最後にもう一つNUL
    ' 傳回值:  True セクションがある
    Public Function GetINIEnumSection(ByVal Section As String, ByRef Result As String, ByVal FileName As String) As Boolean
        Dim intHead, intTail, i As Integer
        Dim objLines As List(Of String) = ReadINILines(FileName, Section, intHead, intTail)

        Result = ""
        For i = intHead + 1 To intTail - 1
            ' Lines are trimmed, and headers, blank lines and lines without "=" are skipped.
            ' Example: x=1 and y=2 give "x=1" NUL "y=2" NUL NUL, and a missing section gives a
            ' lone NUL.
            If INIKeyName(objLines(i)) <> "" Then Result = Result & Trim(objLines(i)) & vbNullChar
        Next
        Result = Result & vbNullChar
        Return intHead >= 0

    End Function

    ' INIファイルの行と, Sectionの見出し行・次のセクションの見出し行(セクションが無ければ共に-1)
    Private Function ReadINILines(ByVal FileName As String, ByVal Section As String, _
                                  ByRef Head As Integer, ByRef Tail As Integer) As List(Of String)
        Dim objLines As New List(Of String)

        If IO.File.Exists(FileName) Then
            ' CRLF is folded to LF before splitting, so files with bare LF line ends split the
            ' same way.
            objLines.AddRange(Split(Replace(IO.File.ReadAllText(FileName, Text.Encoding.GetEncoding(932)), vbCrLf, vbLf), vbLf))
            ' Split always yields at least one element, so Count - 1 is in range; an empty file
            ' ends up with no lines.
            If objLines(objLines.Count - 1) = "" Then objLines.RemoveAt(objLines.Count - 1)
        End If
        Head = -1
        ' Exit For at the next header leaves Tail on that header, while a full pass leaves it at
        ' Count, so the section's lines always span Head+1 to Tail-1. Example: for [A], x=1, [B],
        ' y=2, section A gives Head 0 and Tail 2, and B gives Head 2 and Tail 4.
        For Tail = 0 To objLines.Count - 1
            If Left(Trim(objLines(Tail)), 1) = "[" Then
                If Head >= 0 Then Exit For
                ' The comparison trims and ignores case, so "  [main]" matches Section "Main".
                ' Lines before the first header belong to no section.
                If StrComp(Trim(objLines(Tail)), "[" & Section & "]", CompareMethod.Text) = 0 Then Head = Tail
            End If
        Next
        If Head < 0 Then Tail = -1
        Return objLines

    End Function

    ' 「キー=値」行のキー名, それ以外の行は""
    Private Function INIKeyName(ByVal Line As String) As String
        ' Example: "  port = 80" gives "port", and "[x=y]" gives "" because the header test comes
        ' first.
        If InStr(Line, "=") = 0 Or Left(Trim(Line), 1) = "[" Then Return ""
        Return Trim(Left(Line, InStr(Line, "=") - 1))
    End Function

    Public Property HKEY() As REGTOPKEY
        Get
            HKEY = mhkHKey
        End Get
        Set(ByVal vData As REGTOPKEY)
            ' Any value is stored unchecked; one outside the three mapped hives makes the registry
            ' methods fail or do nothing.
            mhkHKey = vData
        End Set
    End Property

    Public Property SubKey() As String
        Get
            SubKey = mstrSubKey
        End Get
        Set(ByVal vData As String)

            Dim strSubKey As String = ""

            strSubKey = vData

            '清除開頭與結尾的反斜線
            If strSubKey = "" Then
                ' Setting "" clears the subkey.
                mstrSubKey = strSubKey
                Exit Property
            End If

            ' Only one backslash is stripped at each end, so "\Software\App\" becomes
            ' "Software\App". A lone "\" becomes "" and so turns off the registry methods.
            If "\" = Left(strSubKey, 1) Then strSubKey = Mid(strSubKey, 2)
            If "\" = Right(strSubKey, 1) Then strSubKey = Left(strSubKey, Len(strSubKey) - 1)

            mstrSubKey = strSubKey

        End Set
    End Property
End Class
