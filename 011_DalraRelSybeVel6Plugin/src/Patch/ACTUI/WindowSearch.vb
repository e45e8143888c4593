' Finds the first window under a root window whose text and class name both start with given
' strings, compared case-insensitively. The constructor fixes the root, an optional owner and the
' lowercased search strings. GetHandle sets whether nested children are searched and starts a walk
' over the root's child list using GetWindow. Each candidate must pass the owner and visibility
' filters before its text and class are read. The first match ends the search, and any exception
' is logged and yields IntPtr.Zero.
Namespace Patch.ACTUI
''' <summary>
''' This class holds an API haeder function for searching windows.
''' </summary>
Public Class WindowSearch

#Region "API Constants"
    Private Const WM_GETTEXT As Integer = &HD
    Private Const WM_GETTEXTLENGTH As Integer = &HE
    Private Const SMTO_ABORTIFHUNG As Integer = &H2
#End Region

#Region "API Externals"
    ''' <summary>
    ''' GetWindow is used with the enumeration below both to walk sibling lists and to read a
    ''' window's owner.
    ''' </summary>
    Private Declare Auto Function GetWindow Lib "User32.dll" (ByVal hwnd As IntPtr, ByVal uCmd As enmGetWindowCommand) As IntPtr
    Private Declare Auto Function GetWindowText Lib "User32.dll" (ByVal hwnd As IntPtr, ByVal lpString As System.Text.StringBuilder, ByVal cch As Integer) As Integer
    Private Declare Auto Function GetWindowTextLength Lib "User32.dll" (ByVal hwnd As IntPtr) As Integer
    Private Declare Auto Sub GetClassName Lib "User32.dll" (ByVal hWnd As IntPtr, ByVal lpClassName As System.Text.StringBuilder, ByVal nMaxCount As Integer)
    Public Declare Auto Function GetDesktopWindow Lib "User32.dll" Alias "GetDesktopWindow" () As IntPtr
    Private Declare Auto Function GetWindowLong32 Lib "user32.dll" Alias "GetWindowLong" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As IntPtr
    Private Declare Auto Function GetWindowLongPtr64 Lib "user32.dll" Alias "GetWindowLongPtr" (ByVal hWnd As IntPtr, ByVal nIndex As Integer) As IntPtr
    ''' <summary>
    ''' Picks the export by pointer size: a 64-bit process (IntPtr.Size = 8) calls GetWindowLongPtr,
    ''' otherwise GetWindowLong, so the value is read at the process's native width.
    ''' </summary>
    Public Shared Function GetWindowLongPtr(ByVal hWnd As IntPtr, ByVal nIndex As Integer) As IntPtr
        If IntPtr.Size = 8 Then
            Return GetWindowLongPtr64(hWnd, nIndex)
        Else
            Return GetWindowLong32(hWnd, nIndex)
        End If
    End Function
#End Region

#Region "Private Enumerations"
    Private Enum enmGetWindowCommand As Integer
        GW_HWNDFIRST = 0
        GW_HWNDLAST = 1
        GW_HWNDNEXT = 2
        GW_HWNDPREV = 3
        GW_OWNER = 4
        GW_CHILD = 5
        GW_ENABLEDPOPUP = 6
    End Enum

    Private Enum enmWindowStyle As Integer
        ''' <summary>
        ''' Style bit tested against the GWL_STYLE value to skip windows that are not visible.
        ''' </summary>
        WS_VISIBLE = &H10000000                 '268435456
    End Enum

    Public Enum enmGetWindowsLong As Integer
        GWL_WNDPROC = (-4)
        GWL_HINSTANCE = (-6)
        GWL_HWNDPARENT = (-8)
        GWL_STYLE = (-16)
        GWL_EXSTYLE = (-20)
        GWL_USERDATA = (-21)
        GWL_ID = (-12)
    End Enum
#End Region
    Private m_hRoot As IntPtr
    Private m_hOwner As IntPtr
    Private m_sClassName As String
    Private m_sWindowText As String
    ''' <summary>
    ''' Set on each GetHandle call rather than in the constructor, so one instance can be searched
    ''' flat and then recursively.
    ''' </summary>
    Private m_bRecursive As Boolean
    Private m_bValidateOwner As Boolean
    Private m_bValidateIsVisible As Boolean

    ''' <summary>
    ''' Only supplies defaults; the public constructor chains here first, and nothing else changes
    ''' m_bValidateIsVisible, so visibility checking stays on.
    ''' </summary>
    Private Sub New()
        m_hRoot = IntPtr.Zero                   'root handle of search (full recursive for all child windows)
        m_hOwner = IntPtr.Zero                  'handle of owner window if validation is enabled
        m_sClassName = String.Empty             'classname to find (begins with,full length is not required)
        m_sWindowText = String.Empty            'windowtext to find (begins with, full length is not required)
        m_bValidateOwner = False                'handel must be owned by an owner -> but may be childwind -no
        m_bValidateIsVisible = True             'handle must be visible
    End Sub

    Public Sub New(ByVal RootHandle As IntPtr,
                   ByVal OwnerHandle As IntPtr,
                   ByVal ClassName As String,
                   ByVal WindowText As String)
        Me.New()

        ' A zero root means the desktop window, so its children, the top-level windows, are
        ' searched.
        If RootHandle = IntPtr.Zero Then
            m_hRoot = GetDesktopWindow()
        Else
            m_hRoot = RootHandle
        End If
        m_hOwner = OwnerHandle
        ' Owner filtering is enabled only when a non-zero owner handle is given.
        m_bValidateOwner = (m_hOwner <> IntPtr.Zero)

        ' Lowercasing the search strings here and each candidate string later makes the prefix
        ' test case-insensitive. An empty string matches any non-empty text or class. Both
        ' arguments must not be Nothing, or ToLower throws.
        m_sClassName = ClassName.ToLower
        m_sWindowText = WindowText.ToLower
    End Sub

    Public Function GetHandle(Recursive As Boolean) As IntPtr

        m_bRecursive = Recursive

        Return WindowTextBeginsWithAndClassName(m_hRoot)

    End Function

    ''' <summary>
    ''' Returns the first matching window among ParentHandle's children, or IntPtr.Zero. With
    ''' recursion on, a child's descendants are searched before the child itself is tested, so a
    ''' nested match wins over its ancestor. Descendants are searched even when the child later
    ''' fails the owner or visibility filter.
    ''' </summary>
    Private Function WindowTextBeginsWithAndClassName(ByVal ParentHandle As IntPtr) As IntPtr
        Dim hChildWindow As IntPtr
        Dim hTempWindow As IntPtr
        Dim hTempOwner As IntPtr
        Dim hOptions As IntPtr
        Dim hFirstChildOfTempWindow As IntPtr
        Dim iNumTextChars As Integer
        Dim iNumClassChars As Integer
        Dim sTextBuilder As System.Text.StringBuilder
        Dim sClassBuilder As System.Text.StringBuilder
        Dim sWndText As String
        Dim sWndClass As String
        Try
            hTempWindow = ParentHandle          'Get the first child handle of the current parent
            hChildWindow = GetWindow(hTempWindow, enmGetWindowCommand.GW_CHILD)
            Do While (hChildWindow <> IntPtr.Zero)    'While we have a window handle
                'Call this function recursively here (POSSIBLE E-Stack Problem???)
                If m_bRecursive Then
                    hFirstChildOfTempWindow = GetWindow(hChildWindow, enmGetWindowCommand.GW_CHILD)
                    If hFirstChildOfTempWindow <> IntPtr.Zero Then
                        ' The recursive call applies the same filters. A zero result only means
                        ' that subtree had no match, so the loop goes on to test this child.
                        hTempWindow = WindowTextBeginsWithAndClassName(hChildWindow)
                        If hTempWindow <> IntPtr.Zero Then
                            Return hTempWindow
                        End If
                    End If
                End If
                'AssertWindow Owner is ok
                If m_bValidateOwner = True Then
                    hTempOwner = GetWindow(hChildWindow, enmGetWindowCommand.GW_OWNER)
                    ' The owner must equal the given handle exactly; a window without an owner
                    ' yields IntPtr.Zero here and is skipped.
                    If hTempOwner <> m_hOwner Then      'if current window has id owner
                        ' Each skip must advance to the next sibling before Continue Do, or the
                        ' loop would test the same window again and again.
                        hChildWindow = GetWindow(hChildWindow, enmGetWindowCommand.GW_HWNDNEXT)
                        Continue Do
                    End If
                End If
                'AssertIsVisible
                If m_bValidateIsVisible = True Then
                    hOptions = GetWindowLongPtr(hChildWindow, enmGetWindowsLong.GWL_STYLE)
                    Try            'Lade Options aus windows 
                        ' Masks the 64-bit or 32-bit form of the value to match the width returned
                        ' by GetWindowLongPtr.
                        If IntPtr.Size = 8 Then
                            If (hOptions.ToInt64 And enmWindowStyle.WS_VISIBLE) = 0 Then      'if atr then no
                                hChildWindow = GetWindow(hChildWindow, enmGetWindowCommand.GW_HWNDNEXT)
                                Continue Do
                            End If
                        Else
                            If (hOptions.ToInt32 And enmWindowStyle.WS_VISIBLE) = 0 Then      'if atr then no
                                hChildWindow = GetWindow(hChildWindow, enmGetWindowCommand.GW_HWNDNEXT)
                                Continue Do
                            End If
                        End If
                    Catch ex As Exception
                        MSGlobal.WriteACTEventLog(System.Diagnostics.EventLogEntryType.Error,
                                              String.Format("An error occurred (ValidateIsVisible) while WindowSearch.WindowTextBeginsWithAndClassName with WindowText='{0}' and ClassName='{1}'. ", m_sWindowText, m_sClassName) + ex.Message, Nothing)
                        ' Ends this level with no match; in a recursive call the caller goes on
                        ' with its next sibling.
                        Return IntPtr.Zero
                    End Try
                End If
                'Begin the search of text-begins with
                iNumTextChars = GetWindowTextLength(hChildWindow)
                ' Windows with no text never match, even when the search text is empty.
                If iNumTextChars > 0 Then      'if length
                    ' Capacity is length plus one to leave room for the terminating null, e.g. a
                    ' 5-character title needs 6.
                    sTextBuilder = New System.Text.StringBuilder("", iNumTextChars + 1)
                    iNumTextChars = GetWindowText(hChildWindow, sTextBuilder, sTextBuilder.Capacity)
                    sWndText = sTextBuilder.ToString
                    ' IndexOf returning 0 means the title starts with the search text: searching
                    ' "note" matches "Notepad - file".
                    If sWndText.ToLower.IndexOf(m_sWindowText) = 0 Then      'has windowtext
                        'Get the current windows class name
                        sClassBuilder = New System.Text.StringBuilder("", 512)
                        ' The class name is read only for windows whose text already matched, into
                        ' a 512-character buffer, and is tested with the same prefix rule.
                        GetClassName(hChildWindow, sClassBuilder, sClassBuilder.Capacity)
                        sWndClass = sClassBuilder.ToString()
                        If sWndClass.ToLower.IndexOf(m_sClassName) = 0 Then      'has classname
                            Return hChildWindow
                        End If
                    End If
                End If
                hChildWindow = GetWindow(hChildWindow, enmGetWindowCommand.GW_HWNDNEXT)
            Loop
        Catch ex As Exception
            ' Any failure while walking is logged together with the search strings, and this level
            ' returns no match.
            MSGlobal.WriteACTEventLog(System.Diagnostics.EventLogEntryType.Error,
                                              String.Format("An error occurred while WindowSearch.WindowTextBeginsWithAndClassName with WindowText='{0}' and ClassName='{1}'. ", m_sWindowText, m_sClassName) + ex.Message, Nothing)
            Return IntPtr.Zero
        End Try
    End Function

End Class
End Namespace
