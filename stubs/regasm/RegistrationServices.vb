''' <summary>
''' Stand-in for the .NET COM registration of the Windows host (RegistrationServices, which
''' Mono leaves unimplemented). It is compiled into TorteZa, whose root namespace is searched
''' before the imported System.Runtime.InteropServices, so the code's New RegistrationServices
''' takes it. The registration is written for real into this machine's registry (Mono keeps
''' HKCR under MONO_REGISTRY_PATH): for each public, COM-visible class with a public
''' parameterless constructor, HKCR\CLSID\{guid}\InprocServer32 (Class, Assembly,
''' RuntimeVersion, and CodeBase with SetCodeBase) and HKCR\ProgId\CLSID.
''' </summary>
Public Class RegistrationServices

    Public Function RegisterAssembly(ByVal assembly As Reflection.Assembly, ByVal flags As AssemblyRegistrationFlags) As Boolean
        Dim intCount As Integer = 0
        For Each t As Type In ComClasses(assembly)
            Dim strClsid As String = ClassId(t)
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey("CLSID\" & strClsid & "\InprocServer32")
                key.SetValue("", "mscoree.dll")
                key.SetValue("Class", t.FullName)
                key.SetValue("Assembly", assembly.FullName)
                key.SetValue("RuntimeVersion", assembly.ImageRuntimeVersion)
                If (flags And AssemblyRegistrationFlags.SetCodeBase) <> 0 Then key.SetValue("CodeBase", assembly.CodeBase)
            End Using
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.CreateSubKey(ProgId(t) & "\CLSID")
                key.SetValue("", strClsid)
            End Using
            intCount += 1
        Next
        Return intCount > 0
    End Function

    Public Function UnregisterAssembly(ByVal assembly As Reflection.Assembly) As Boolean
        Dim intCount As Integer = 0
        For Each t As Type In ComClasses(assembly)
            Dim strClsid As String = ClassId(t)
            If Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("CLSID\" & strClsid) Is Nothing Then Continue For
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree("CLSID\" & strClsid)
            Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(ProgId(t), False)
            intCount += 1
        Next
        Return intCount > 0
    End Function

    ''' <summary>
    ''' The classes COM can create: public, not abstract or generic, with a public parameterless
    ''' constructor, and COM-visible by their own ComVisible or else the assembly's (default True).
    ''' </summary>
    Private Shared Function ComClasses(ByVal assembly As Reflection.Assembly) As List(Of Type)
        Dim asmVisible As ComVisibleAttribute = Attribute.GetCustomAttribute(assembly, GetType(ComVisibleAttribute))
        Dim lstClasses As New List(Of Type)
        For Each t As Type In assembly.GetExportedTypes()
            If Not t.IsClass OrElse t.IsAbstract OrElse t.IsGenericTypeDefinition OrElse t.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
            Dim attrVisible As ComVisibleAttribute = If(Attribute.GetCustomAttribute(t, GetType(ComVisibleAttribute)), asmVisible)
            If attrVisible Is Nothing OrElse attrVisible.Value Then lstClasses.Add(t)
        Next
        Return lstClasses
    End Function

    ''' <summary>
    ''' The class's Guid attribute, or else a GUID made from the class and assembly names, the
    ''' same at every registration.
    ''' </summary>
    Private Shared Function ClassId(ByVal t As Type) As String
        Dim guidClass As Guid = t.GUID
        If guidClass = Guid.Empty Then
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                guidClass = New Guid(md5.ComputeHash(Text.Encoding.UTF8.GetBytes(t.FullName & "," & t.Assembly.GetName().Name)))
            End Using
        End If
        Return guidClass.ToString("B").ToUpper()
    End Function

    Private Shared Function ProgId(ByVal t As Type) As String
        Dim attrProgId As ProgIdAttribute = Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute))
        Return If(attrProgId Is Nothing, t.FullName, attrProgId.Value)
    End Function
End Class
