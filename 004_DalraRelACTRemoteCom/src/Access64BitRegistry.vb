Option Explicit On
Option Strict On
Imports System.Reflection
''' <summary>
''' Opens registry subkeys through RegOpenKeyEx so a chosen Wow64 view can be requested, then wraps
''' the native handle in a RegistryKey by reflection.
''' </summary>
Class Access64BitRegistry

#Region " Declarations "
    ''' <summary>
    ''' Declare external function RegOpenKeyEx.
    ''' </summary>
    ''' <param name="hKey">The handle to an already opened registry key.</param>
    ''' <param name="subKey">The name of the subkey to the passed registry key.</param>
    ''' <param name="ulOptions">ulOptions options should be set to zero.</param>
    ''' <param name="samDesired">A bitmask specifying the access rights desired on the key.</param>
    ''' <param name="phkResult">Out parameter which holds the returned Registry handle.</param>
    ''' <returns>Returns Zero if call is successful; otherwise a non-zero error code is returned. The function fails if the key could not be opened for the access rights specified.</returns>
    <Runtime.InteropServices.DllImport("advapi32.dll", EntryPoint:="RegOpenKeyEx", CharSet:=Runtime.InteropServices.CharSet.Auto)>
    Private Shared Function RegOpenKeyEx(ByVal hKey As IntPtr, ByVal subKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
    End Function

    ''' <summary>
    ''' Some registry rights.
    ''' </summary>
    Private Enum RegistryRights As Integer
        ''' <summary>
        ''' These values are ORed with a RegWow64Options flag, so they must keep the &amp;H100 and
        ''' &amp;H200 bits clear; 131097 is &amp;H20019 and 131078 is &amp;H20006.
        ''' </summary>
        ReadKey = 131097
        WriteKey = 131078
    End Enum

    ''' <summary>
    ''' When a 64-bit application opens a 32-bit Windows registry key the child key accessed, instead of redirected to: HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node. 
    ''' In order to access the 64-bit registry, a 64-bit application should use the following flags.
    ''' </summary>
    Friend Enum RegWow64Options As Integer
        ''' <summary>
        ''' None.
        ''' </summary>
        None = &H0

        ''' <summary>
        ''' Indicates that an application on 64-bit Windows should open the 64-bit key.
        ''' </summary>
        KEY_WOW64_64KEY = &H100

        ''' <summary>
        ''' Indicates that an application on 64-bit Windows should open the 32-bit key
        ''' </summary>
        KEY_WOW64_32KEY = &H200

    End Enum

#End Region 'Declarations

#Region " Construction "
    Friend Shared Function IsCurrentProcess64Bit() As Boolean
        ' IntPtr is 8 bytes only in a 64-bit process and 4 bytes in a 32-bit one.
        If IntPtr.Size = 8 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Opens the specified by RegistrySubKey under parent RegistryKey using specified options, does not open
    ''' the HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node sub key.
    ''' </summary>
    ''' <param name="parentKey">The already opened parent registry key.</param>
    ''' <param name="subKeyName">The full registry path in string format to the sub key to open.</param>
    ''' <param name="writable">Set to true if write access is needed to the key.</param>
    ''' <param name="options">
    ''' <para>A value that specifies whether 64-bit machine should use Wow64 redirection.
    ''' When a 64-bit application opens a 32-bit Windows registry key the child key accessed, instead of redirected to: HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node. 
    ''' Set options to KEY_WOW64_64KEY to enable access to the 64-bit Registry View.
    ''' </para>
    ''' </param>
    ''' <returns>Returns the requested subKey RegistryKey object if successful, null otherwise.</returns>
    ''' <remarks>This method doesn't need to be called on 32-bit machines.</remarks>
    Friend Shared Function OpenSubKey(ByVal parentKey As Microsoft.Win32.RegistryKey, ByVal subKeyName As String, ByVal writable As Boolean, ByVal options As RegWow64Options) As Microsoft.Win32.RegistryKey

        Dim returnValue As Integer, subKeyHandle As Integer
        Dim desiredRights As Integer = CType(RegistryRights.ReadKey, Integer)

        ' Write access is added to the read access.
        If writable Then
            desiredRights = desiredRights Or CType(RegistryRights.WriteKey, Integer)
        End If

        ' A missing parent or a zero handle returns Nothing before any native call is made.
        If parentKey Is Nothing OrElse GetRegistryKeyHandle(parentKey) = IntPtr.Zero Then
            Return Nothing
        End If

        ' The Wow64 flag is ORed into the access mask, e.g. ReadKey Or KEY_WOW64_64KEY = 131097 +
        ' 256 = 131353.
        returnValue = RegOpenKeyEx(hKey:=GetRegistryKeyHandle(parentKey), subKey:=subKeyName, ulOptions:=0, samDesired:=desiredRights Or CType(options, Integer), phkResult:=subKeyHandle)

        ' Any non-zero error code, such as a missing key or denied access, gives Nothing, so
        ' callers cannot tell the causes apart.
        If Not returnValue = 0 Then
            Return Nothing
        End If

        Dim subKeyPtr As New IntPtr(subKeyHandle)
        ' The wrapper is told it does not own the handle, so its release code will not close the
        ' subkey handle.
        Return PointerToRegistryKey(hKey:=subKeyPtr, writable:=writable, ownsHandle:=False, options:=options)

    End Function
#End Region 'Construction

#Region " Helper Methods "
    ''' <summary>
    ''' Returns the handle held by the specified RegistryKey.
    ''' </summary>
    ''' <param name="registryKey">RegistryKey object.</param>
    ''' <returns>Returns handle of the specified RegistryKey.</returns>
    Private Shared Function GetRegistryKeyHandle(ByVal registryKey As Microsoft.Win32.RegistryKey) As IntPtr

        Dim registryKeyType As Type = GetType(Microsoft.Win32.RegistryKey)
        ' Reads the private "hkey" field of RegistryKey by reflection; if that field is absent,
        ' GetValue is called on Nothing and a NullReferenceException is thrown.
        Dim registryKeyHKey As FieldInfo = registryKeyType.GetField("hkey", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim safeHandle As Runtime.InteropServices.SafeHandle = CType(registryKeyHKey.GetValue(registryKey), Runtime.InteropServices.SafeHandle)
        ' DangerousGetHandle adds no reference, so the parent key must stay open while the raw
        ' handle is used.
        Return safeHandle.DangerousGetHandle

    End Function

    ''' <summary>
    ''' Wraps an IntPtr with a SafeHandles.SafeRegistryHandle then uses the private registry key constructor to 
    ''' return a new RegistryKey object based on the handle.
    ''' </summary>
    ''' <param name="hKey">The handle to wrap inside the Microsoft.Win32.SafeHandles.SafeRegistryHandle.</param>
    ''' <param name="writable">Specifies whether write permission was requested for the handle.</param>
    ''' <param name="ownsHandle">Specifies whether the SafeRegistryHandle owns the handle.</param>
    ''' <param name="options">The view the key was opened in.</param>
    ''' <returns>Returns an instance of a RegistryKey object.</returns>
    Private Shared Function PointerToRegistryKey(ByVal hKey As IntPtr, ByVal writable As Boolean, ByVal ownsHandle As Boolean, ByVal options As RegWow64Options) As Microsoft.Win32.RegistryKey

        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
        ' SafeRegistryHandle is looked up in the same assembly that defines
        ' SafeHandleZeroOrMinusOneIsInvalid.
        Dim safeRegistryHandleType As Type = GetType(Microsoft.Win32.SafeHandles.SafeHandleZeroOrMinusOneIsInvalid).Assembly.GetType("Microsoft.Win32.SafeHandles.SafeRegistryHandle")
        Dim safeRegistryHandleConstructor As ConstructorInfo = safeRegistryHandleType.GetConstructor(flags, Nothing, New Type() {GetType(IntPtr), GetType(Boolean)}, Nothing)
        Dim safeHandle As Object = safeRegistryHandleConstructor.Invoke(New Object() {hKey, ownsHandle})
        Dim returnKey As Microsoft.Win32.RegistryKey = Nothing
        Dim registryKeyConstructor As ConstructorInfo
        Dim para() As Type
        Dim registryKeyType As Type = GetType(Microsoft.Win32.RegistryKey)

        registryKeyConstructor = registryKeyType.GetConstructor(flags, Nothing, New Type() {safeRegistryHandleType, GetType(Boolean)}, Nothing)

        ' When the two-argument RegistryKey constructor does not exist, the three-argument form
        ' taking a RegistryView is tried instead.
        If registryKeyConstructor Is Nothing Then
            Dim registryView As Type = Type.GetType("Microsoft.Win32.RegistryView")
            If Not registryView Is Nothing Then
                para = New Type() {safeRegistryHandleType, GetType(Boolean), registryView}
                registryKeyConstructor = registryKeyType.GetConstructor(flags, Nothing, para, Nothing)
                ' The view passed here is the one given to OpenSubKey (RegistryView has the same
                ' values: 0, &H100 for 64-bit, &H200 for 32-bit).
                returnKey = CType(registryKeyConstructor.Invoke(New Object() {safeHandle, writable, options}), Microsoft.Win32.RegistryKey)
                Return returnKey
            End If
        Else
            returnKey = CType(registryKeyConstructor.Invoke(New Object() {safeHandle, writable}), Microsoft.Win32.RegistryKey)
        End If

        ' Returns Nothing when neither constructor form can be resolved.
        Return returnKey

    End Function

#End Region 'Helper Methods

End Class
