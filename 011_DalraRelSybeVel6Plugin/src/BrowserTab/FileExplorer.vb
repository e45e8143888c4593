' Switches the view mode of the shell folder view hosted inside a WebBrowser control. The public
' entry point walks the browser's child windows to find the list view, its header and the shell
' view window, and stores their handles in shared fields. It then sends a WM_COMMAND carrying the
' chosen view id to the shell view window. Each call re-runs the search, so handles never carry
' over between calls, and failures are reported through a ByRef message rather than exceptions.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Security.Principal
Imports System.Security.Permissions
Imports System.Windows.Forms
Imports Microsoft.VisualBasic


Namespace BrowserTab
    Partial Public Class FileExplorer


#Region " Constants and Enumerations "

        Private Const LV_VIEW_ICON As Integer = &H0
        Private Const LV_VIEW_DETAILS As Integer = &H1
        Private Const LV_VIEW_SMALLICON As Integer = &H2
        Private Const LV_VIEW_LIST As Integer = &H3
        Private Const LV_VIEW_TILE As Integer = &H4

        Private Const EM_HIDEBALLOONTIP As Integer = &H1500 + 4
        Private Const LVM_SETVIEW As Integer = 4238

        Private Const WM_COMMAND As Integer = &H111
        Private Const ODM_VIEW_ICONS As Integer = 28713
        Private Const ODM_VIEW_LIST As Integer = 28715
        Private Const ODM_VIEW_DETAIL As Integer = 28716
        Private Const ODM_VIEW_THUMBS As Integer = 28717
        Private Const ODM_VIEW_TILES As Integer = 28718
        Private Const SW_HIDE As Integer = 0
        Private Const SW_NORMAL As Integer = 1

        ''' <summary>
        ''' Each member is a WM_COMMAND identifier that the shell view window handles as a view
        ''' switch, so the enum value goes straight into wParam.
        ''' </summary>
        Public Enum enmODMView As Integer
            Icons = ODM_VIEW_ICONS
            List = ODM_VIEW_LIST
            Detail = ODM_VIEW_DETAIL
            Thumbs = ODM_VIEW_THUMBS
            Tiles = ODM_VIEW_TILES
        End Enum

#End Region

#Region " Private API Declarations "

        Private Declare Function EnumChildWindows Lib "user32.dll" (ByVal hwndParent As HandleRef, ByVal lpEnumFunc As EnumChildrenCallback, ByVal lParam As HandleRef) As Boolean
        Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As HandleRef, ByVal Msg As UInt32, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
        Private Declare Auto Function RealGetWindowClass Lib "user32.dll" (ByVal hwnd As IntPtr, <Out()> ByVal pszType As System.Text.StringBuilder, ByVal cchType As UInt32) As UInt32
        Private Declare Auto Function ShowWindow Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean

#End Region

#Region " Constants "

        Private Const cClassNameListView As String = "SysListView32"
        Private Const cClassNameHeader As String = "SysHeader32"
        Private Const cClassNameShellDLLDefView As String = "SHELLDLL_DefView"

#End Region

#Region " Class Variables "

        ''' <summary>
        ''' A zero handle that wraps no object, used both to clear the shared handles and as the
        ''' enumeration's lParam.
        ''' </summary>
        Private Shared ReadOnly NullHandleRef As New HandleRef(Nothing, IntPtr.Zero)
        ''' <summary>
        ''' These handles are shared across all calls and instances, and are only meaningful right
        ''' after FindHandles, since each lookup overwrites them.
        ''' </summary>
        Private Shared m_lHandleListView As HandleRef
        Private Shared m_lHandleShellDLLDevView As HandleRef
        Private Shared m_lHandleHeader As HandleRef

#End Region

#Region " Find Handles "

        Private Shared Sub FindHandles(ByVal oWebBrowser As WebBrowser)

            ' Cleared first so that a window the enumeration does not find reads as zero instead
            ' of a stale handle from an earlier browser.
            m_lHandleListView = NullHandleRef
            m_lHandleShellDLLDevView = NullHandleRef
            m_lHandleHeader = NullHandleRef

            Dim lWindowDelegate As EnumChildrenCallback = AddressOf EnumChildren
            ' HandleRef keeps the WebBrowser reachable until the native enumeration returns.
            Dim lHdnRefWebBrowserControl As HandleRef = New HandleRef(oWebBrowser, oWebBrowser.Handle)
            ' The return value is ignored; success is judged afterwards from which shared handles
            ' are non-zero.
            EnumChildWindows(lHdnRefWebBrowserControl, lWindowDelegate, NullHandleRef)

        End Sub

#End Region

#Region " Try Set View "

        ''' <summary>
        ''' Passes the enum on as its integer id: for example, enmODMView.Detail becomes
        ''' ODM_VIEW_DETAIL, which is sent unchanged as wParam.
        ''' </summary>
        Public Shared Function TrySetViewInFileExplorer(ByVal oWebBrowser As WebBrowser, ByVal lView As enmODMView, ByRef sErrorMessage As String) As Boolean
            Return TrySetViewInFileExplorer(oWebBrowser, CInt(lView), sErrorMessage)
        End Function

        Private Shared Function TrySetViewInFileExplorer(ByVal oWebBrowser As WebBrowser, ByVal lView As Integer, ByRef sErrorMessage As String) As Boolean
            Dim bSuccessful As Boolean = False
            sErrorMessage = String.Empty
            FindHandles(oWebBrowser)
            ' All three windows must be found even though only the shell view receives the
            ' message. The checks run in this order, so the error names the first missing class.
            If m_lHandleListView.Handle = IntPtr.Zero Then
                sErrorMessage = String.Format("Unable to find handle of class '{0}' in WebBrowser control", _
                cClassNameListView)
            ElseIf m_lHandleShellDLLDevView.Handle = IntPtr.Zero Then
                sErrorMessage = String.Format("Unable to find handle of class '{0}' in WebBrowser control", _
                cClassNameShellDLLDefView)
            ElseIf m_lHandleHeader.Handle = IntPtr.Zero Then
                sErrorMessage = String.Format("Unable to find handle of class '{0}' in WebBrowser control", _
                cClassNameHeader)
            Else
                Try
                    ' The message goes to the shell view, not the list view. Its result is
                    ' ignored, so success only means no exception was raised.
                    SendMessage(m_lHandleShellDLLDevView, WM_COMMAND, lView, 0)
                Catch ex As Exception
                    sErrorMessage = String.Format("An error occurred while setting the view value '{0}' of the ListView control in the WebBrowser control", lView)
                    ' Leaves with the function's default return value of False while keeping the
                    ' error text.
                    Exit Function
                End Try
                bSuccessful = True
            End If
            Return bSuccessful

        End Function


#End Region

        ''' <summary>
        ''' Matches the native child-window callback: hwnd is each child window, and lParam is the
        ''' value passed to EnumChildWindows. Returning True continues the enumeration.
        ''' </summary>
        Private Delegate Function EnumChildrenCallback(ByVal hwnd As IntPtr, ByVal lParam As IntPtr) As Boolean

    End Class

End Namespace
