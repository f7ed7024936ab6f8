Imports Microsoft.Win32

Public Class RegistryHelper

    ''' <summary>
    ''' The values match the Win32 predefined root handles, but the methods below only handle
    ''' HKEY_CURRENT_USER, HKEY_LOCAL_MACHINE and HKEY_USERS.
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
    Private mstrSubKey As String = ""

    ' 設定機碼值
    ' HKey:  設定欲操作之REGTOPKEY
    ' SubKey:  目前欲操作之機碼名, 開頭不可有\
    '   例:  Software\Microsoft
    ' KeyName:  機碼項, 開頭不可有\
    ' NewValue:  存入的機碼值
    Public Function SetValue(ByVal KeyName As String, ByVal NewValue As Object) As Boolean

        Dim vtKey As String = ""

        ' Any exception, such as access denied, makes the function return False.
        On Error GoTo ExitFunc

        If HKEY = 0 Then Return False
        If mstrSubKey = "" Then Return False

        ' Any other hive leaves vtKey empty, so the registry call throws and the function returns
        ' False.
        Select Case HKEY
            Case REGTOPKEY.HKEY_CURRENT_USER
                vtKey = "HKEY_CURRENT_USER\" & mstrSubKey
            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                vtKey = "HKEY_LOCAL_MACHINE\" & mstrSubKey
            Case REGTOPKEY.HKEY_USERS
                vtKey = "HKEY_USERS\" & mstrSubKey
        End Select

        ' Creates the subkey path when it does not exist yet.
        My.Computer.Registry.SetValue(vtKey, KeyName, NewValue)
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

        ' Any other hive leaves objReg as Nothing, so 0 is returned.
        Select Case mhkHKey

            Case REGTOPKEY.HKEY_CURRENT_USER
                objReg = Registry.CurrentUser.OpenSubKey(mstrSubKey, False)
            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                objReg = Registry.LocalMachine.OpenSubKey(mstrSubKey, False)
            Case REGTOPKEY.HKEY_USERS
                objReg = Registry.Users.OpenSubKey(mstrSubKey, False)

        End Select

        ' When the key cannot be opened, SubKeys is left unchanged.
        If objReg Is Nothing Then
            Return 0
        End If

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

        ' If DeleteValue throws because the value is absent, execution continues to the check, so
        ' a missing value still ends in True.
        On Error Resume Next

        If mstrSubKey = "" Then Return False

        '清除開頭與結尾的反斜線
        strKeyName = KeyName
        ' Only one backslash is removed at each end, e.g. "\Path\" becomes "Path".
        If "\" = Left(strKeyName, 1) Then strKeyName = Mid(strKeyName, 2)
        If "\" = Right(strKeyName, 1) Then strKeyName = Left(strKeyName, Len(strKeyName) - 1)

        '刪除機碼項
        strKey = strKeyName
        strKeyName = ""

        ' Any other hive matches no case and returns True without touching the registry.
        Select Case mhkHKey

            Case REGTOPKEY.HKEY_CURRENT_USER
                objReg = Registry.CurrentUser.OpenSubKey(mstrSubKey, True)
                If objReg Is Nothing Then Return False
                objReg.DeleteValue(strKey)
                objReg = Nothing
                '檢查是否已刪除
                If Me.GetValue(strKey, "", vt) Then Return False

            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                objReg = Registry.LocalMachine.OpenSubKey(mstrSubKey, True)
                If objReg Is Nothing Then Return False
                objReg.DeleteValue(strKey)
                objReg = Nothing
                '檢查是否已刪除
                If Me.GetValue(strKey, "", vt) Then Return False

            Case REGTOPKEY.HKEY_USERS
                objReg = Registry.Users.OpenSubKey(mstrSubKey, True)
                If objReg Is Nothing Then Return False
                objReg.DeleteValue(strKey)
                objReg = Nothing
                '檢查是否已刪除
                If Me.GetValue(strKey, "", vt) Then Return False

        End Select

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
        Dim vtKey As String = ""

        On Error Resume Next

        'Always return the default value (incase of failure)
        Value = DefValue
        If HKEY = 0 Then Return False
        If mstrSubKey = "" Then Return False

        Select Case HKEY
            Case REGTOPKEY.HKEY_CURRENT_USER
                vtKey = "HKEY_CURRENT_USER\" & mstrSubKey
            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                vtKey = "HKEY_LOCAL_MACHINE\" & mstrSubKey
            Case REGTOPKEY.HKEY_USERS
                vtKey = "HKEY_USERS\" & mstrSubKey
        End Select

        ' Returns Nothing both when the key is missing and when the value is missing, so both give
        ' False.
        vtRes = My.Computer.Registry.GetValue(vtKey, KeyName, Nothing)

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

        ' No error handler here, so exceptions such as access denied reach the caller.
        If mstrSubKey = "" Then Return False

        '清除開頭與結尾的反斜線
        strKey = KeyName
        If "\" = Left(strKey, 1) Then strKey = Mid(strKey, 2)
        If "\" = Right(strKey, 1) Then strKey = Left(strKey, Len(strKey) - 1)

        '刪除次機碼
        strName = mstrSubKey & "\" & strKey

        Select Case mhkHKey

            Case REGTOPKEY.HKEY_CURRENT_USER
                objReg = Registry.CurrentUser.OpenSubKey(strName, False)
                ' Checked first because DeleteSubKeyTree throws when the subkey does not exist.
                If objReg Is Nothing Then Return False
                Registry.CurrentUser.DeleteSubKeyTree(strName)
                objReg = Nothing
                ' The subkey is opened again to confirm the delete, and False is returned if it
                ' still exists.
                objReg = Registry.CurrentUser.OpenSubKey(strName, False)
                If Not objReg Is Nothing Then
                    objReg.Close()
                    Return False
                End If

            Case REGTOPKEY.HKEY_LOCAL_MACHINE
                objReg = Registry.LocalMachine.OpenSubKey(strName, False)
                If objReg Is Nothing Then Return False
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
                Registry.Users.DeleteSubKeyTree(strName)
                objReg = Nothing
                objReg = Registry.Users.OpenSubKey(strName, False)
                If Not objReg Is Nothing Then
                    objReg.Close()
                    Return False
                End If

        End Select

        Return True

    End Function

    Public Property HKEY() As REGTOPKEY
        Get
            HKEY = mhkHKey
        End Get
        Set(ByVal vData As REGTOPKEY)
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
                mstrSubKey = strSubKey
                Exit Property
            End If

            ' For example, "\Software\App\" is stored as "Software\App", and only one backslash is
            ' removed at each end.
            If "\" = Left(strSubKey, 1) Then strSubKey = Mid(strSubKey, 2)
            If "\" = Right(strSubKey, 1) Then strSubKey = Left(strSubKey, Len(strSubKey) - 1)

            mstrSubKey = strSubKey

        End Set
    End Property
End Class
