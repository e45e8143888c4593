' Opens a registry subkey under a chosen 32-bit or 64-bit registry view and hands it back as an
' ordinary RegistryKey. _openSubKey takes the native handle out of the parent key and calls
' RegOpenKeyEx with read rights, optional write rights and the view flag. It then passes the new
' native handle to _pointerToRegistryKey. That function wraps the handle in a SafeRegistryHandle
' and a RegistryKey through non-public constructors found by reflection, so it depends on the
' runtime's internal member names. If no parent handle can be found or the key cannot be opened,
' the result is Nothing.
Option Strict Off

Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Module Access64BitRegistry
    ''' <summary>
    ''' Raw access masks passed as samDesired; Or-ing both gives 131103 (&amp;H2001F) for a writable
    ''' key.
    ''' </summary>
    Private Enum RegistryRights
        ReadKey = 131097 'Value = KEY_READ
        WriteKey = 131078 'Value = KEY_WRITE
    End Enum


    ''' <summary>
    ''' These values are Or-ed into the access mask to pick the registry view; None leaves the
    ''' process's default view.
    ''' </summary>
    Enum RegWow64Options
        None = 0
        KEY_WOW64_64KEY = &H100
        KEY_WOW64_32KEY = &H200
    End Enum

    <DllImport("advapi32.dll", CharSet:=CharSet.Auto)> _
    Private Function RegOpenKeyEx(ByVal hKey As IntPtr, ByVal subKey As String, _
                                 ByVal ulOptions As Int32, ByVal samDesired As Int32, _
                                 ByRef phkResult As IntPtr) As Int32
    End Function

    Public Function _openSubKey(ByVal parentKey As RegistryKey, _
        ByVal subKeyName As String, ByVal writable As Boolean, _
        ByVal options As RegWow64Options) As RegistryKey

        If parentKey Is Nothing OrElse _
        _getRegistryKeyHandle(parentKey) = IntPtr.Zero Then Return Nothing

        Dim result As Int32
        Dim rights As Int32 = CInt(RegistryRights.ReadKey)
        ' Write rights are added to the read rights.
        If writable Then rights = rights Or CInt(RegistryRights.WriteKey)
        Dim rKey As IntPtr
        ' With writable and KEY_WOW64_64KEY, the mask is &H2001F Or &H100 = &H2011F; the reserved
        ' ulOptions argument is passed as 0.
        result = RegOpenKeyEx(_getRegistryKeyHandle(parentKey), _
            subKeyName, 0, rights Or options, rKey)

        ' Any nonzero Win32 error code, such as the one for a missing subkey, becomes Nothing
        ' rather than an exception.
        If Not result = 0 Then Return Nothing

        ' With ownsHandle True, the returned key closes the native handle when it is disposed or
        ' finalized.
        Return _pointerToRegistryKey(rKey, writable, True, options)
    End Function

    Private Function _getRegistryKeyHandle( _
        ByVal registryKey As Microsoft.Win32.RegistryKey) As IntPtr

        Dim keyType As Type = GetType(Microsoft.Win32.RegistryKey)
        Dim info As Reflection.FieldInfo = keyType.GetField( _
            "hkey", Reflection.BindingFlags.NonPublic Or _
            Reflection.BindingFlags.Instance)
        ' Mono's RegistryKey has no "hkey" (no Windows key handle): no handle, so no key is opened.
        If info Is Nothing Then Return IntPtr.Zero
        Dim handle As Runtime.InteropServices.SafeHandle = _
            CType(info.GetValue(registryKey), _
            Runtime.InteropServices.SafeHandle)

        ' The raw value is taken without adding a reference, so the parent key must stay open
        ' while RegOpenKeyEx uses it.
        Return handle.DangerousGetHandle
    End Function


    Private Function _pointerToRegistryKey(ByVal hKey As IntPtr, _
        ByVal writable As Boolean, ByVal ownsHandle As Boolean, _
        ByVal options As RegWow64Options) As RegistryKey

        Dim BindFlags As Reflection.BindingFlags = (Reflection.BindingFlags.Instance _
                        Or Reflection.BindingFlags.NonPublic _
                        Or Reflection.BindingFlags.Public)

        Dim types As Type() = New Type() {GetType(IntPtr), GetType(Boolean)}

        ' SafeRegistryHandle is looked up in the assembly that defines
        ' SafeHandleZeroOrMinusOneIsInvalid and built from (IntPtr, Boolean).
        Dim safeRegistryHandleCtor As Reflection.ConstructorInfo = _
        GetType(Microsoft.Win32.SafeHandles.SafeHandleZeroOrMinusOneIsInvalid). _
        Assembly.GetType("Microsoft.Win32.SafeHandles.SafeRegistryHandle"). _
        GetConstructor(BindFlags, Nothing, types, Nothing)

        Dim safeHandle As Object = safeRegistryHandleCtor.Invoke(New Object() {hKey, ownsHandle})

        Dim registryKey As RegistryKey = Nothing
        Dim keyType As Type = GetType(Microsoft.Win32.RegistryKey)

        types = New Type() {GetType(Microsoft.Win32.SafeHandles. _
        SafeHandleZeroOrMinusOneIsInvalid).Assembly.GetType( _
        "Microsoft.Win32.SafeHandles.SafeRegistryHandle"), GetType(Boolean)}
        ' The (SafeRegistryHandle, Boolean) form is tried first; its Boolean is writable.
        Dim registryKeyCtor As Reflection.ConstructorInfo = _
        keyType.GetConstructor(BindFlags, Nothing, types, Nothing)

        ' If no (SafeRegistryHandle, Boolean) constructor exists, the constructor that also takes
        ' a RegistryView is tried, with the view that options asked for (RegistryView has the
        ' same values: 0, &H100 for 64-bit, &H200 for 32-bit).
        If registryKeyCtor Is Nothing Then
            Dim view As Type = Type.GetType("Microsoft.Win32.RegistryView")
            If view IsNot Nothing Then
                types = New Type() {GetType(Microsoft.Win32.SafeHandles. _
                SafeHandleZeroOrMinusOneIsInvalid).Assembly.GetType( _
                "Microsoft.Win32.SafeHandles.SafeRegistryHandle"), _
                    GetType(Boolean), view}
                registryKeyCtor = keyType.GetConstructor(BindFlags, Nothing, types, Nothing)

                registryKey = DirectCast(registryKeyCtor.Invoke(New Object() _
                 {safeHandle, writable, options}), RegistryKey)

                Return registryKey
            End If

        Else
            registryKey = DirectCast(registryKeyCtor.Invoke(New Object() _
            {safeHandle, writable}), RegistryKey)

        End If

        ' This is Nothing when the first constructor is missing and RegistryView does not exist
        ' either.
        Return registryKey
    End Function
End Module
