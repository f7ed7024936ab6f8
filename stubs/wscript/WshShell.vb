''' <summary>
''' Stand-in for the Windows Script Host object "WScript.Shell" (and its WshShortcut), which this
''' machine lacks. CreateObject("WScript.Shell") finds this class by its ProgId. Only what the
''' programs call is here: SpecialFolders by name, mapped to this user's folders, and
''' CreateShortcut, whose shortcut keeps TargetPath, Arguments, IconLocation and Hotkey and
''' writes them to the .lnk file as plain "Name=value" lines (read back when the file exists).
''' </summary>
<ComVisible(True), ProgId("WScript.Shell")>
Public Class WshShell

    Public ReadOnly Property SpecialFolders As New WshSpecialFolders

    Public Function CreateShortcut(ByVal PathLink As String) As WshShortcut
        Return New WshShortcut(PathLink)
    End Function
End Class

Public Class WshSpecialFolders
    ''' <summary>
    ''' The desktop, start menu and startup names (AllUsers or not) go to the desktop folder,
    ''' ~/.local/share/applications and ~/.config/autostart; other names to the Environment
    ''' folder of that name; an unknown name gives "" as on Windows.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Name As String) As String
        Get
            Dim folder As Environment.SpecialFolder
            Select Case Replace(Name, "AllUsers", "")
                Case "Desktop"
                    Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                Case "StartMenu", "Programs"
                    Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "applications")
                Case "Startup"
                    Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "autostart")
            End Select
            If [Enum].TryParse(Name, folder) Then Return Environment.GetFolderPath(folder)
            Return ""
        End Get
    End Property
End Class

Public Class WshShortcut
    Private ReadOnly mstrPath As String
    Public Property TargetPath As String = ""
    Public Property Arguments As String = ""
    Public Property IconLocation As String = ""
    Public Property Hotkey As String = ""

    Public Sub New(ByVal PathLink As String)
        mstrPath = PathLink
        If Not File.Exists(PathLink) Then Exit Sub
        For Each strLine As String In File.ReadAllLines(PathLink)
            Dim intPos As Integer = InStr(strLine, "=")
            If intPos = 0 Then Continue For
            Dim strValue As String = Mid(strLine, intPos + 1)
            Select Case Left(strLine, intPos - 1)
                Case "TargetPath" : TargetPath = strValue
                Case "Arguments" : Arguments = strValue
                Case "IconLocation" : IconLocation = strValue
                Case "Hotkey" : Hotkey = strValue
            End Select
        Next
    End Sub

    Public Sub Save()
        File.WriteAllLines(mstrPath, {"TargetPath=" & TargetPath, "Arguments=" & Arguments, "IconLocation=" & IconLocation, "Hotkey=" & Hotkey})
    End Sub
End Class
