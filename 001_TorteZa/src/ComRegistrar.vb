' Registers or unregisters a COM server DLL in this process by loading it, finding its
' self-registration export and calling it through a managed delegate. Both public methods follow
' the same order: confirm the file exists, call LoadLibrary, call GetProcAddress, wrap the pointer
' in a delegate, invoke it, call FreeLibrary, then map the returned HRESULT to a Boolean. The
' hModule field holds the loaded handle only for the length of one call.
Imports System.Runtime.InteropServices
Public Class ComRegistrar
    Private hModule As IntPtr

    Private Delegate Function DllRegisterServer() As Integer
    Private Delegate Function DllUnRegisterServer() As Integer
    Private RegisterServer As DllRegisterServer
    Private UnRegisterServer As DllUnRegisterServer
    <DllImport("Kernel32.dll", CharSet:=CharSet.Ansi)> _
    Private Shared Function LoadLibrary(lpDllName As String) As IntPtr
    End Function
    <DllImport("Kernel32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function FreeLibrary(hModule As IntPtr) As Integer
    End Function
    ''' <summary>
    ''' GetProcAddress exists only in an ANSI form, so the export name is marshalled as ANSI text.
    ''' </summary>
    <DllImport("Kernel32.dll", CharSet:=CharSet.Ansi)> _
    Private Shared Function GetProcAddress(hModule As IntPtr, lpProcName As String) As IntPtr
    End Function

    ''' <summary>
    ''' COM登録を行う
    ''' </summary>
    ''' <param name="DllFilename">対象のdll</param>
    ''' <returns>成功=True 失敗=False</returns>
    Public Function RegisterCOM(DllFilename As String) As Boolean
        ' Under Resume Next, an exception from the native entry point leaves ret at -1 and
        ' execution still reaches FreeLibrary. The method then reports False instead of throwing.
        On Error Resume Next
        Dim FuncPtr As IntPtr
        ' Stays non-zero (failure) when the entry point cannot be called or throws.
        Dim ret As Integer = -1

        ' A missing path returns False before anything is loaded, so LoadLibrary is never asked to
        ' search for the name.
        If CheckFile(DllFilename) = False Then
            Return False
        End If

        hModule = LoadLibrary(DllFilename)

        If hModule = IntPtr.Zero Then
            Return False
        End If

        ' GetProcAddress matches export names case-sensitively, so the exact spelling matters.
        FuncPtr = GetProcAddress(hModule, "DllRegisterServer")

        If FuncPtr <> IntPtr.Zero Then
            RegisterServer = DirectCast(Marshal.GetDelegateForFunctionPointer(FuncPtr, GetType(DllRegisterServer)), DllRegisterServer)
        Else
            FreeLibrary(hModule)
            Return False
        End If

        ret = RegisterServer.Invoke
        FreeLibrary(hModule)

        ' Only S_OK (0) counts as success. Any other HRESULT, including positive codes, gives
        ' False.
        If ret = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' COM登録解除を行う
    ''' </summary>
    ''' <param name="DllFilename">対象のdll</param>
    ''' <returns>成功=True 失敗=False</returns>
    Public Function UnRegisterCOM(DllFilename As String) As Boolean
        On Error Resume Next
        Dim FuncPtr As IntPtr
        ' Stays non-zero (failure) when the entry point cannot be called or throws.
        Dim ret As Integer = -1

        If CheckFile(DllFilename) = False Then
            Return False
        End If

        hModule = LoadLibrary(DllFilename)

        If hModule = IntPtr.Zero Then
            Return False
        End If

        ' The export uses a lowercase "r", as the standard export name does; the spelling of the
        ' delegate type has no effect.
        FuncPtr = GetProcAddress(hModule, "DllUnregisterServer")

        If FuncPtr <> IntPtr.Zero Then
            UnRegisterServer = DirectCast(Marshal.GetDelegateForFunctionPointer(FuncPtr, GetType(DllUnRegisterServer)), DllUnRegisterServer)
        Else
            FreeLibrary(hModule)
            Return False
        End If

        ret = UnRegisterServer.Invoke
        FreeLibrary(hModule)

        If ret = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ファイルが存在するか調べる
    ''' </summary>
    Private Function CheckFile(Filename As String) As Boolean
        On Error Resume Next
        If My.Computer.FileSystem.FileExists(Filename) Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
