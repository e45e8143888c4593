Namespace BrowserTab
    Partial Public Class FileExplorer
        ''' <summary>
        ''' EnumChildWindows callback: keeps the handles of the file view's list, its shell view and
        ''' its header, found by window class name. Returns True so the enumeration goes on.
        ''' </summary>
        Private Shared Function EnumChildren(ByVal hwnd As IntPtr, ByVal lParam As IntPtr) As Boolean
            Dim sbClass As New System.Text.StringBuilder(256)
            RealGetWindowClass(hwnd, sbClass, CUInt(sbClass.Capacity))
            Select Case sbClass.ToString()
                Case cClassNameListView : m_lHandleListView = New Runtime.InteropServices.HandleRef(Nothing, hwnd)
                Case cClassNameShellDLLDefView : m_lHandleShellDLLDevView = New Runtime.InteropServices.HandleRef(Nothing, hwnd)
                Case cClassNameHeader : m_lHandleHeader = New Runtime.InteropServices.HandleRef(Nothing, hwnd)
            End Select
            Return True
        End Function
    End Class
End Namespace
