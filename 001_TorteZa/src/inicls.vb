''' <summary>
''' Reads string values from INI-format files through the Win32 ANSI private-profile API, and falls
''' back to a default supplied by the caller.
''' </summary>
Public Class inicls
    Private Declare Function GetPrivateProfileString Lib "kernel32" Alias _
        "GetPrivateProfileStringA" (<MarshalAs(UnmanagedType.LPStr)> ByVal lpApplicationName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal _
        lpKeyName As String, <MarshalAs(UnmanagedType.LPStr)> ByVal lpDefault As String, ByVal lpReturnedString _
        As String, ByVal nSize As Int32, <MarshalAs(UnmanagedType.LPStr)> ByVal lpFileName As String) As Int32
    Private Declare Function WritePrivateProfileString Lib "kernel32" Alias _
        "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal _
        lpKeyName As String, ByVal lpstring As String, ByVal lpFileName As String) _
        As Int32
    Private Declare Function WritePrivateProfileSection Lib "kernel32" Alias _
        "WritePrivateProfileSectionA" (ByVal lpAppName As String, ByVal lpstring _
        As String, ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' Fills a 2048-character buffer of nulls; the API returns how many characters it copied, and
    ''' the text is cut at the first null. A zero count, which also occurs for a key set to an empty
    ''' value, returns DefValue.
    ''' </summary>
    Public Function GetINI(ByVal Section As String, ByVal Key As String, ByVal DefValue As String, ByVal IniFilename As String) As String
        Dim strTmp As String = New String(Chr(0), 2048)
        Dim RetVal As Int32

        ' 1, 未設定の場合 Section=値なしで初期値その2 に初期設定
        RetVal = GetPrivateProfileString(Section, Key, DefValue, strTmp, Len(strTmp), IniFilename)

        If RetVal <> 0 Then
            RetVal = InStr(strTmp, vbNullChar)
            If RetVal Then strTmp = Left(strTmp, RetVal - 1)
        Else
            strTmp = DefValue
        End If

        Return strTmp

    End Function

End Class
