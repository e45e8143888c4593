' Wraps user32 window-lookup calls in shared helpers that each return a window handle, or
' IntPtr.Zero when nothing matches or an exception is caught. GetIt and Search group the lookups
' by class name, window title, parent handle or a child handle to continue after. Most helpers
' pass straight through to FindWindow or FindWindowEx. The "begins with" helpers walk the window
' tree with GetWindow and compare prefixes without regard to case. Every helper first stores its
' arguments in the shared fields through the private properties, then reads them back for the
' call, so concurrent callers overwrite one another's values.
Imports System.Runtime.InteropServices

Namespace Patch.ACTUI


    ''' <summary>
    ''' <seealso cref="http://msdn.microsoft.com/en-us/library/windows/desktop/ms648395(v=vs.85).aspx/">
    '''     About Window Classes
    ''' </seealso>
    ''' 
    ''' <seealso cref="http://msdn.microsoft.com/en-us/library/windows/desktop/ms633494(v=vs.85).aspx/">
    '''     MessageOnly Windows
    ''' </seealso>
    ''' </summary>
    Public Class WindowHandler

        '''<see cref="http://www.codeproject.com/Articles/3576/XP-s-Fading-Menu-A-Dip-In/" />
        '''<summary>
        ''' WM_GETTEXT
        ''' </summary>
        Const WM_GETTEXT As Int32 = &HD
        ''' <summary>
        ''' Sent together with WM_GETTEXT in by_WindowNameBeginsAndClassName, so the text buffer can
        ''' be sized before the text is copied.
        ''' </summary>
        Const WM_GETTEXTLENGTH As Int32 = &HE




        ''' <summary>
        ''' Passed as the flags of SendMessageTimeout in RespondingWithinMs, so a window whose
        ''' thread appears hung returns at once instead of using up the whole timeout.
        ''' </summary>
        Const SMTO_ABORTIFHUNG As Integer = 2

        ''' <summary>
        ''' Shared scratch fields that every lookup overwrites before its native call; they keep the
        ''' last caller's arguments afterwards and are not isolated per thread.
        ''' </summary>
        Private Shared m_sClassName As String
        Private Shared m_sWindowName As String
        Private Shared m_oParentHandle As IntPtr
        Private Shared m_oChildHandle As IntPtr


        ''' <summary>
        ''' A Nothing class or title matches any value, and only top-level windows are searched; the
        ''' first match in Z order is returned, or IntPtr.Zero if none matches.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="FindWindow")>
        Private Shared Function FindWindow(ByVal lpClassName As String,
                                           ByVal lpWindowName As String) _
                                           As IntPtr
        End Function

        ''' <summary>
        ''' Searches only the direct children of parentHandle, starting after childAfter in Z order;
        ''' a zero parent means the top-level windows and a zero childAfter starts at the first
        ''' child. SetLastError lets a caller read the failure cause through
        ''' Marshal.GetLastWin32Error.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="FindWindowEx", CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function FindWindowEx(ByVal parentHandle As IntPtr,
                                             ByVal childAfter As IntPtr,
                                             ByVal lpszClass As String,
                                             ByVal lpszWindow As String) _
                                             As IntPtr
        End Function

        ''' <summary>
        ''' Integer-argument form of SendMessage, used by ClickMouseButton with both message
        ''' parameters set to zero.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="SendMessageA")>
        Private Shared Function SendMessageA(ByVal hWnd As IntPtr,
                                             ByVal uMsg As Integer,
                                             ByVal wParam As Integer,
                                             ByVal lParam As Integer) _
                                             As Integer
        End Function

        ''' <summary>
        '''<see cref="http://www.codeproject.com/Articles/3576/XP-s-Fading-Menu-A-Dip-In" />
        '''<see cref="http://www.freevbcode.com/ShowCode.Asp?ID=412/" />                                                    
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="SendMessage")>
        Private Shared Function SendMessage(ByVal hWnd As IntPtr,
                                            ByVal msg As Int32,
                                            ByVal wParam As IntPtr,
                                            ByVal lParam As IntPtr) _
                                            As IntPtr
        End Function

        ''' <summary>
        ''' Returns IntPtr.Zero when the requested relative does not exist, which is how every tree
        ''' walk below detects the end of a sibling list or a window with no children.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="GetWindow", ExactSpelling:=True, CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function GetWindow(ByVal hwnd As IntPtr,
                                          ByVal uCmd As enmGetWindowCommand) _
                                          As IntPtr
        End Function

        ''' <summary>
        ''' Values match the GetWindow command codes; the walks in this file use only GW_CHILD, to
        ''' descend, and GW_HWNDNEXT, to step to the next sibling.
        ''' </summary>
        Private Enum enmGetWindowCommand As Integer
            GW_HWNDFIRST = 0
            GW_HWNDLAST = 1
            GW_HWNDNEXT = 2
            GW_HWNDPREV = 3
            GW_OWNER = 4
            GW_CHILD = 5
            GW_ENABLEDPOPUP = 6
        End Enum

        ''' <summary>
        ''' Copies at most cch minus one characters plus a terminator into lpString and returns the
        ''' number of characters copied.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="GetWindowText", CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function GetWindowText(ByVal hwnd As IntPtr,
                                              ByVal lpString As System.Text.StringBuilder,
                                              ByVal cch As Integer) _
                                              As Integer
        End Function

        ''' <summary>
        ''' Length in characters without the terminator, which is why callers allocate one extra
        ''' character.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="GetWindowTextLength", CharSet:=CharSet.Auto, SetLastError:=True)>
        Private Shared Function GetWindowTextLength(ByVal hwnd As IntPtr) _
                                                    As Integer
        End Function

        ''' <summary>
        ''' Declared as a Sub, so the copied length is discarded and callers use only the text left
        ''' in the builder; every caller passes a 512-character buffer.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="GetClassName", CharSet:=CharSet.Auto)>
        Private Shared Sub GetClassName(ByVal hWnd As IntPtr,
                                        ByVal lpClassName As System.Text.StringBuilder,
                                        ByVal nMaxCount As Integer)
        End Sub

        ''' <summary>
        ''' The first GW_CHILD of the desktop window is the topmost top-level window, where
        ''' by_WindowNameBeginsAndClassName starts its walk.
        ''' </summary>
        <DllImport("User32.dll", EntryPoint:="GetDesktopWindow", ExactSpelling:=True, CharSet:=CharSet.Auto)>
        Public Shared Function GetDesktopWindow() As IntPtr
        End Function

        ''' <summary>
        ''' Returns nonzero only when the target processed the message within the timeout; zero
        ''' means a timeout, a hung thread or a failed call. pdwResult receives the message's own
        ''' result.
        ''' </summary>
        <DllImport("user32.dll", EntryPoint:="SendMessageTimeout", CharSet:=CharSet.Auto)>
        Public Shared Function SendMessageTimeout(ByVal hWnd As System.Runtime.InteropServices.HandleRef,
                                                  ByVal msg As Integer,
                                                  ByVal wParam As IntPtr,
                                                  ByVal lParam As IntPtr,
                                                  ByVal flags As Integer,
                                                  ByVal timeout As Integer,
                                                  ByRef pdwResult As IntPtr
                                                 ) As IntPtr
        End Function

        ''' <summary>
        ''' <seealso cref="http://msdn.microsoft.com/en-us/library/windows/desktop/ms648395(v=vs.85).aspx/"/>
        ''' In the following example GetDesktopWindow is used to get the handle of the desktop. 
        ''' GetWindow with the GW_Child constant is then used to get the topmost child window of the desktop. 
        ''' GetWindow with the GW_HWNDNEXT constant then gets the handle of the next child window until GetWindow
        ''' returns IntPtr.Zero (no more child windows) 
        ''' https://msdn.microsoft.com/en-us/library/aa446876(v=vs.85).aspx
        ''' </summary>
        Private Declare Ansi Function SendMessageByInt _
                         Lib "user32.dll" _
                         Alias "SendMessageA" _
                         (ByVal hWnd As IntPtr,
                         ByVal uMsg As Integer,
                         ByVal wParam As Integer,
                         ByVal lParam As Integer) _
                         As Integer
        ''' <summary>
        ''' Declare Ansi marshals the StringBuilder as an ANSI buffer that the target window fills
        ''' in place, so it fits WM_GETTEXT.
        ''' </summary>
        Private Declare Ansi Function SendMessageByString _
                         Lib "user32.dll" _
                         Alias "SendMessageA" _
                         (ByVal hWnd As IntPtr,
                         ByVal uMsg As Integer,
                         ByVal wParam As Integer,
                         ByVal lParam As System.Text.StringBuilder) _
                         As Integer
        'Property begin

        Private Shared Property ClassName() As String
            Get
                Return m_sClassName
            End Get
            Set(ByVal value As String)
                m_sClassName = value
            End Set
        End Property

        Private Shared Property WindowName() As String
            Get
                Return m_sWindowName
            End Get
            Set(ByVal value As String)
                m_sWindowName = value
            End Set
        End Property

        Private Shared Property ParentHandle() As IntPtr
            Get
                Return m_oParentHandle
            End Get
            Set(ByVal value As IntPtr)
                m_oParentHandle = value
            End Set
        End Property

        Private Shared Property ChildHandle() As IntPtr
            Get
                Return m_oChildHandle
            End Get
            Set(ByVal value As IntPtr)
                m_oChildHandle = value
            End Set
        End Property
        'Property end

        Public Shared ReadOnly Property hwnd_DesktopIcons As IntPtr
            Get
                ' Returns the first top-level window of class "Progman" with any title, or
                ' IntPtr.Zero.
                Return FindWindowEx(IntPtr.Zero, IntPtr.Zero, "Progman", Nothing)
            End Get

        End Property


        Public Shared ReadOnly Property hwnd_StartBar As IntPtr
            Get
                ' Returns the first top-level window of class "Shell_traywnd" with any title, or
                ' IntPtr.Zero.
                Return FindWindow("Shell_traywnd", Nothing)
            End Get
        End Property
        ''' <summary>
        ''' http://www.codeproject.com/Articles/3576/XP-s-Fading-Menu-A-Dip-In
        ''' </summary>
        ''' <remarks>  Works win7</remarks>
        Public Shared ReadOnly Property hwnd_StartBarOrb As IntPtr
            Get
                ' Returns whichever top-level window of class "Button" comes first in Z order,
                ' with any title.
                Return FindWindow("Button", Nothing)
            End Get

        End Property

        ''' <summary>
        ''' Sends message 245 with zero wParam and lParam and waits until the target has handled it,
        ''' because SendMessage does not return until then.
        ''' </summary>
        Public Shared Sub ClickMouseButton(ByVal oHandle As IntPtr)
            Dim intValue As Integer = 245

            Try
                SendMessageA(oHandle, intValue, 0, 0)
            Catch ex As Exception
                ' The only helper that reports an exception to the user instead of silently
                ' returning a value.
                MsgBox(ex.Message)
            End Try

        End Sub

        ''#Region GetIt
        ''' <summary>
        ''' 
        ''' </summary>
        ''' <remarks>
        ''' <seealso cref="http://msdn.microsoft.com/en-us/library/windows/desktop/ms648395(v=vs.85).aspx/">
        ''' About Window Classes
        ''' </seealso>
        ''' </remarks>
        Public Class GetIt

            ''' <summary>
            ''' Exact class match among top-level windows with any title; a thrown exception and
            ''' "not found" both give IntPtr.Zero, so callers cannot tell them apart.
            ''' </summary>
            Public Shared Function by_ClassName(ByVal value As String) As IntPtr
                Try
                    WindowHandler.ClassName = value
                    Return FindWindow(WindowHandler.ClassName, Nothing)
                Catch ex As Exception
                    Return IntPtr.Zero
                End Try
            End Function

            ''' <summary>
            ''' Matches the whole title, not a prefix, among top-level windows of any class.
            ''' </summary>
            Public Shared Function by_WindowName(ByVal value As String) As IntPtr
                Try
                    WindowHandler.WindowName = value
                    Return FindWindow(Nothing, WindowHandler.WindowName)

                Catch ex As Exception
                    Return IntPtr.Zero
                End Try
            End Function

            ''' <summary>
            ''' Both the class and the whole title must match for a top-level window to be returned.
            ''' </summary>
            Public Shared Function by_WindowNameAndClassName(ByVal v_ClassName As String,
                                                             ByVal v_WindowName As String) _
                                                             As IntPtr

                Try
                    WindowHandler.ClassName = v_ClassName
                    WindowHandler.WindowName = v_WindowName

                    Return FindWindow(WindowHandler.ClassName, WindowHandler.WindowName)

                Catch ex As Exception
                    Return IntPtr.Zero
                End Try
            End Function

            ''' <summary>
            ''' Walks the top-level windows in Z order and returns the first one whose title starts
            ''' with v_WindowName and whose class starts with v_ClassName, ignoring case. For
            ''' example, with "note" and "not" a window titled "Notepad - a.txt" passes, because
            ''' "notepad - a.txt".IndexOf("note") is 0. The search ends with IntPtr.Zero on a
            ''' non-responding window, on any title containing "synchro", after 1000 windows, or at
            ''' the end of the list, where the function falls through to its default return value.
            ''' </summary>
            Public Shared Function by_WindowNameBeginsAndClassName(ByVal v_ClassName As String,
                                                                   ByVal v_WindowName As String) _
                                                                   As IntPtr
                Try
                    WindowHandler.ClassName = v_ClassName
                    WindowHandler.WindowName = v_WindowName
                    Dim hwnd As IntPtr
                    Dim count As Integer

                    ' Caps the walk at 1000 windows, so a changing or cyclic Z order cannot keep
                    ' the loop running indefinitely.
                    Const SafetyCount As Int32 = 1000

                    '***********************************************************************************************
                    'GetWindow Command Parameter
                    'Gets the handle of the next window in the Z order of the same type as the supplied handle.
                    count = 0

                    hwnd = GetWindow(GetDesktopWindow(), enmGetWindowCommand.GW_CHILD)
                    Do While hwnd <> IntPtr.Zero

                        ' A single window that fails to answer within 50 ms ends the entire search
                        ' with IntPtr.Zero rather than being skipped. The probe also comes before
                        ' WM_GETTEXT, so the blocking SendMessage calls below are not sent to a
                        ' hung window.
                        If (RespondingWithinMs(hwnd, 50) = False) Then
                            Return IntPtr.Zero
                        End If
                        ' The count is raised before the test, so windows 1 through 1000 are
                        ' examined and the 1001st leaves the loop.
                        count = count + 1
                        If count > SafetyCount Then Exit Do

                        Dim MessageLength As Integer
                        Dim WindowText As String

                        ' Windows with a zero-length title are skipped completely, so this method
                        ' never matches on class name alone.
                        MessageLength = SendMessageByInt(hwnd, WM_GETTEXTLENGTH, 0, 0)
                        If (MessageLength > 0) Then
                            Dim WText As New System.Text.StringBuilder(MessageLength)

                            'WParam First Parameter
                            'lParam Second lParam Pointer  to Text
                            Dim iretval As Integer
                            ' wParam gives the buffer size including the terminator; the return
                            ' value is the number of characters copied.
                            iretval = SendMessageByString(hwnd, WM_GETTEXT, MessageLength + 1, WText)
                            ' iretval == Text Length
                            If Not iretval = Nothing Then
                                WindowText = WText.ToString
                            Else
                                WindowText = String.Empty
                            End If
                            ' A title containing "synchro" anywhere, in any case, such as
                            ' "Synchronize", stops the whole search with IntPtr.Zero, even if a
                            ' later window would have matched.
                            If WindowText.ToLower.IndexOf("synchro") >= 0 Then
                                Return IntPtr.Zero
                            End If

                            ' IndexOf returning 0 means a prefix match, and an empty WindowName
                            ' matches every titled window. A Nothing WindowName throws at ToLower,
                            ' and the catch turns that into IntPtr.Zero.
                            If WindowText.ToLower.IndexOf(WindowHandler.WindowName.ToLower) = 0 Then
                                ' The builder is replaced with a 512-character buffer to receive
                                ' the class name for the second prefix test.
                                WText = New System.Text.StringBuilder(String.Empty, 512)
                                GetClassName(hwnd, WText, WText.Capacity)
                                Dim sClassName As String
                                sClassName = WText.ToString
                                If sClassName.ToLower.IndexOf(WindowHandler.ClassName.ToLower) = 0 Then
                                    Return hwnd
                                End If
                            End If
                        End If

                        ' Steps to the next sibling in Z order; IntPtr.Zero ends the loop.
                        hwnd = GetWindow(hwnd, enmGetWindowCommand.GW_HWNDNEXT)
                    Loop
                Catch ex As Exception
                    Return IntPtr.Zero

                End Try

            End Function

            ''' <summary>
            ''' Sends message 0 with zero arguments, abort-if-hung and a limit of timeoutMs
            ''' milliseconds. Returns True only if the window processed it in time. The reply
            ''' written to the local hwnd is not used.
            ''' </summary>
            Private Shared Function RespondingWithinMs(ByVal oWindowsHandle As IntPtr, ByVal timeoutMs As Integer) As Boolean
                Dim result As IntPtr
                Dim hwnd As IntPtr
                ' A Nothing wrapper makes the HandleRef carry only the raw handle, with no managed
                ' object tied to it.
                Dim hwndRef As New HandleRef(Nothing, oWindowsHandle)

                result = SendMessageTimeout(hwndRef,
                                            0,
                                            IntPtr.Zero,
                                            IntPtr.Zero,
                                            SMTO_ABORTIFHUNG,
                                            timeoutMs,
                                            hwnd)
                Return result <> IntPtr.Zero
            End Function


            ''' <summary>
            ''' Returns the top-level window that follows v_ChildHandle in Z order, with any class
            ''' or title. Passing each result back in steps through all top-level windows, and a
            ''' zero handle gives the first one.
            ''' </summary>
            Public Shared Function byChildHandle(ByVal v_ChildHandle As IntPtr) As IntPtr
                Try
                    WindowHandler.ChildHandle = v_ChildHandle
                    Return FindWindowEx(IntPtr.Zero, WindowHandler.ChildHandle, Nothing, Nothing)
                Catch ex As Exception
                    Return IntPtr.Zero

                End Try
            End Function

            ''' <summary>
            ''' Returns the first direct child of v_ParentHandle; a zero parent gives the first
            ''' top-level window.
            ''' </summary>
            Public Shared Function byParentHandle(ByVal v_ParentHandle As IntPtr) As IntPtr
                Try
                    WindowHandler.ParentHandle = v_ParentHandle
                    Return FindWindowEx(WindowHandler.ParentHandle, IntPtr.Zero, Nothing, Nothing)
                Catch ex As Exception
                    Return IntPtr.Zero

                End Try
            End Function

            ''#Region _byChildHandleAnd
            Public Class _byChildHandleAnd

                ''' <summary>
                ''' Next top-level window after v_ChildHandle whose class matches exactly, with any
                ''' title.
                ''' </summary>
                Public Shared Function andClassName(ByVal v_ChildHandle As IntPtr,
                                                    ByVal v_ClassName As String) _
                                                    As IntPtr
                    Try
                        WindowHandler.ChildHandle = v_ChildHandle
                        WindowHandler.ClassName = v_ClassName
                        Return FindWindowEx(IntPtr.Zero, WindowHandler.ChildHandle, WindowHandler.ClassName, Nothing)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try

                End Function

                ''' <summary>
                ''' Next top-level window after v_ChildHandle whose whole title matches, with any
                ''' class.
                ''' </summary>
                Public Shared Function andWindowName(ByVal v_ChildHandle As IntPtr,
                                                     ByVal v_WindowName As String) _
                                                     As IntPtr
                    Try
                        WindowHandler.ChildHandle = v_ChildHandle
                        WindowHandler.WindowName = v_WindowName
                        Return FindWindowEx(IntPtr.Zero, WindowHandler.ChildHandle, Nothing, WindowHandler.WindowName)
                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' Next top-level window after v_ChildHandle whose class and whole title both
                ''' match.
                ''' </summary>
                Public Shared Function WindowAndClassName(ByVal v_ChildHandle As IntPtr,
                                                          ByVal v_ClassName As String,
                                                          ByVal v_WindowName As String) _
                                                          As IntPtr
                    Try
                        WindowHandler.ChildHandle = v_ChildHandle
                        WindowHandler.ClassName = v_ClassName
                        WindowHandler.WindowName = v_WindowName

                        Return FindWindowEx(IntPtr.Zero, WindowHandler.ChildHandle, WindowHandler.ClassName, WindowHandler.WindowName)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

            End Class
            ''#End Region _byChildHandleAnd

            ''#Region _byParentHandleAnd
            Public Class _byParentHandleAnd

                ''' <summary>
                ''' Searches only the direct children of v_ParentHandle, not deeper descendants, for
                ''' an exact class match.
                ''' </summary>
                Public Shared Function andClassName(ByVal v_ParentHandle As IntPtr,
                                                    ByVal v_ClassName As String) _
                                                    As IntPtr
                    Try
                        WindowHandler.ParentHandle = v_ParentHandle
                        WindowHandler.ClassName = v_ClassName
                        Return FindWindowEx(WindowHandler.ParentHandle, IntPtr.Zero, WindowHandler.ClassName, Nothing)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' First direct child of v_ParentHandle whose whole title matches, with any class.
                ''' </summary>
                Public Shared Function andWindowName(ByVal v_ParentHandle As IntPtr,
                                                     ByVal v_WindowName As String) _
                                                     As IntPtr
                    Try
                        WindowHandler.ParentHandle = v_ParentHandle
                        WindowHandler.WindowName = v_WindowName
                        Return FindWindowEx(WindowHandler.ParentHandle, IntPtr.Zero, Nothing, WindowHandler.WindowName)
                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' Depth-first search under v_ParentHandle for the first window whose title starts
                ''' with v_WindowName, ignoring case. Each child's descendants are searched before
                ''' the child itself is tested. So if child A titled "Options" holds B titled "Op",
                ''' a search for "op" returns B. There is no responsiveness probe and no window cap,
                ''' and the end of the walk gives IntPtr.Zero by default.
                ''' </summary>
                Public Shared Function andWindowNameBeginsWith(ByVal v_ParentHandle As IntPtr,
                                                               ByVal v_WindowName As String) _
                                                               As IntPtr
                    Dim MessageLength As Integer
                    Dim WindowText As String
                    Dim hwnd As IntPtr
                    Try
                        ' Recursive calls rewrite these shared fields, but always with the same
                        ' v_WindowName, so the value read after a recursion returns is unchanged.
                        WindowHandler.ParentHandle = v_ParentHandle
                        WindowHandler.WindowName = v_WindowName

                        '***********************************************************************************************
                        'GetWindow Command Parameter
                        'Gets the handle of the next window in the Z order of the same type as the supplied handle.

                        hwnd = GetWindow(WindowHandler.ParentHandle, enmGetWindowCommand.GW_CHILD)
                        Do While hwnd <> IntPtr.Zero

                            Dim WinChildOfThisChild As IntPtr

                            Dim hFirstChild As IntPtr
                            ' Recurses only when the child has at least one child of its own,
                            ' which avoids a call that could find nothing.
                            hFirstChild = GetWindow(hwnd, enmGetWindowCommand.GW_CHILD)
                            If Not hFirstChild = IntPtr.Zero Then
                                WinChildOfThisChild = andWindowNameBeginsWith(hwnd, v_WindowName)

                                If Not WinChildOfThisChild = IntPtr.Zero Then
                                    Return WinChildOfThisChild
                                End If
                            End If

                            ' Untitled windows are skipped here, though their descendants were
                            ' already searched above.
                            MessageLength = GetWindowTextLength(hwnd)

                            If (MessageLength > 0) Then
                                ' One extra character leaves room for the terminator that
                                ' GetWindowText writes.
                                Dim nameBuilder As New System.Text.StringBuilder(String.Empty, MessageLength + 1)

                                MessageLength = GetWindowText(hwnd, nameBuilder, nameBuilder.Capacity)
                                WindowText = nameBuilder.ToString
                                ' Prefix test: an empty v_WindowName returns the first titled
                                ' window reached, while a Nothing value throws and makes that call
                                ' level return IntPtr.Zero.
                                If WindowText.ToLower.IndexOf(WindowHandler.WindowName.ToLower) = 0 Then
                                    Return hwnd

                                End If
                            End If

                            ' Continues with the next sibling in Z order after the child and its
                            ' subtree have been checked.
                            hwnd = GetWindow(hwnd, enmGetWindowCommand.GW_HWNDNEXT)
                        Loop
                        'Nothing found till now
                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try

                End Function

                ''' <summary>
                ''' First direct child of v_ParentHandle whose class and whole title both match
                ''' exactly.
                ''' </summary>
                Public Shared Function WindowAndClassName(ByVal v_ParentHandle As IntPtr,
                                                          ByVal v_ClassName As String,
                                                          ByVal v_WindowName As String) _
                                                          As IntPtr
                    Try
                        WindowHandler.ParentHandle = v_ParentHandle
                        WindowHandler.ClassName = v_ClassName
                        WindowHandler.WindowName = v_WindowName

                        Return FindWindowEx(WindowHandler.ParentHandle, IntPtr.Zero, WindowHandler.ClassName, WindowHandler.WindowName)
                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' Depth-first like andWindowNameBeginsWith, but a window must also have a class
                ''' starting with v_ClassName, ignoring case. When v_WindowName is empty, untitled
                ''' windows are matched on class alone. For example, with "edit" and "" an untitled
                ''' child of class "Edit" is returned, because "edit".IndexOf("edit") is 0.
                ''' </summary>
                Public Shared Function WindowBeginsWithAndClassName(ByVal v_ParentHandle As IntPtr,
                                                                    ByVal v_ClassName As String,
                                                                    ByVal v_WindowName As String) _
                                                                    As IntPtr
                    Dim MessageLength As Integer
                    Dim WindowText As String
                    Dim ClassText As String

                    Dim hwnd As IntPtr
                    Dim WinChildOfThisChild As IntPtr

                    Try
                        WindowHandler.ParentHandle = v_ParentHandle
                        WindowHandler.ClassName = v_ClassName
                        WindowHandler.WindowName = v_WindowName

                        '***********************************************************************************************
                        'GetWindow Command Parameter
                        'Gets the handle of the next window in the Z order of the same type as the supplied handle.

                        hwnd = GetWindow(WindowHandler.ParentHandle, enmGetWindowCommand.GW_CHILD)
                        Do While hwnd <> IntPtr.Zero

                            Dim hFirstChild As IntPtr
                            hFirstChild = GetWindow(hwnd, enmGetWindowCommand.GW_CHILD)

                            ' Descendants are searched first, so a matching grandchild is returned
                            ' before its matching parent.
                            If Not hFirstChild = IntPtr.Zero Then

                                WinChildOfThisChild = WindowBeginsWithAndClassName(hwnd, v_ClassName, v_WindowName)

                                If Not WinChildOfThisChild = IntPtr.Zero Then

                                    Return WinChildOfThisChild

                                End If
                            End If

                            MessageLength = GetWindowTextLength(hwnd)

                            ' Titled windows must pass both prefix tests. An empty v_WindowName
                            ' passes the first test for every title, so only the class test
                            ' decides.
                            If (MessageLength > 0) Then
                                Dim nameBuilder As New System.Text.StringBuilder(String.Empty, (MessageLength + 1))

                                MessageLength = GetWindowText(hwnd, nameBuilder, nameBuilder.Capacity)
                                WindowText = nameBuilder.ToString
                                ' With a Nothing v_WindowName, the first titled window reached
                                ' throws here and the catch returns IntPtr.Zero for that call
                                ' level.
                                If WindowText.ToLower.IndexOf(WindowHandler.WindowName.ToLower) = 0 Then
                                    nameBuilder = New System.Text.StringBuilder(String.Empty, 512)
                                    GetClassName(hwnd, nameBuilder, nameBuilder.Capacity)
                                    ClassText = nameBuilder.ToString
                                    If ClassText.ToLower.IndexOf(WindowHandler.ClassName.ToLower) = 0 Then

                                        Return hwnd

                                    End If
                                End If
                            ElseIf String.IsNullOrEmpty(WindowHandler.WindowName) Then
                                ' Reached only for untitled windows when v_WindowName is Nothing
                                ' or empty; the class prefix test then decides alone.
                                Dim classBuilder As New System.Text.StringBuilder(String.Empty, 512)
                                GetClassName(hwnd, classBuilder, classBuilder.Capacity)
                                ClassText = classBuilder.ToString
                                If ClassText.ToLower.IndexOf(WindowHandler.ClassName.ToLower) = 0 Then

                                    Return hwnd

                                End If
                            End If

                            ' Moves to the next sibling; after the last one the function falls
                            ' through to its default IntPtr.Zero.
                            hwnd = GetWindow(hwnd, enmGetWindowCommand.GW_HWNDNEXT)
                        Loop

                        'Nothing found till now
                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try

                End Function

            End Class
            ''#End Region _byParentHandleAnd

        End Class
        ''#End Region GetIt


        Public Class Search

            ''' <summary>
            ''' Searches the top-level windows with a zero parent and a zero starting child, so each
            ''' call returns the first match in Z order.
            ''' </summary>
            Public Class Desktop

                ''' <summary>
                ''' Exact class match with any title.
                ''' </summary>
                Public Shared Function byClassName(ByVal value As String) As IntPtr
                    Try
                        WindowHandler.ClassName = value
                        Return FindWindowEx(IntPtr.Zero, IntPtr.Zero, WindowHandler.ClassName, Nothing)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' Whole-title match with any class.
                ''' </summary>
                Public Shared Function byWindowName(ByVal value As String) As IntPtr
                    Try
                        WindowHandler.WindowName = value
                        Return FindWindowEx(IntPtr.Zero, IntPtr.Zero, Nothing, WindowHandler.WindowName)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' Both the class and the whole title must match.
                ''' </summary>
                Public Shared Function byWindowAndClassName(ByVal v_ClassName As String,
                                                            ByVal v_WindowName As String) _
                                                            As IntPtr
                    Try
                        WindowHandler.ClassName = v_ClassName
                        WindowHandler.WindowName = v_WindowName

                        Return FindWindowEx(IntPtr.Zero, IntPtr.Zero, WindowHandler.ClassName, WindowHandler.WindowName)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

            End Class
            ''#End Region Desktop

            ''#Region MessageOnlyWindows
            Public Class MessageOnlyWindows
                ''' <summary>
                ''' Used as the parent handle by every lookup in this class, so whatever value a
                ''' caller stores here decides where all of them search.
                ''' </summary>
                Public Shared HWND_MESSAGE As IntPtr
                ''' <summary>
                ''' First window under HWND_MESSAGE whose class matches exactly.
                ''' </summary>
                Public Shared Function byClassName(ByVal value As String) As IntPtr
                    Try
                        WindowHandler.ClassName = value
                        Return FindWindowEx(HWND_MESSAGE, IntPtr.Zero, WindowHandler.ClassName, Nothing)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' Continues after StartingChildHandle, so feeding each result back in lists every
                ''' window with that class in turn.
                ''' </summary>
                Public Shared Function byClassName(ByVal StartingChildHandle As IntPtr,
                                                   ByVal value As String) _
                                                   As IntPtr
                    Try
                        WindowHandler.ClassName = value
                        WindowHandler.ChildHandle = StartingChildHandle
                        Return FindWindowEx(HWND_MESSAGE, WindowHandler.ChildHandle, WindowHandler.ClassName, Nothing)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try

                End Function

                ''' <summary>
                ''' First window under HWND_MESSAGE whose whole title matches.
                ''' </summary>
                Public Shared Function byWindowName(ByVal value As String) As IntPtr
                    Try
                        WindowHandler.WindowName = value
                        Return FindWindowEx(HWND_MESSAGE, IntPtr.Zero, Nothing, WindowHandler.WindowName)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' Continues the title search after StartingChildHandle, so repeated calls step
                ''' through all matches.
                ''' </summary>
                Public Shared Function byWindowName(ByVal StartingChildHandle As IntPtr, ByVal value As String) As IntPtr
                    Try
                        WindowHandler.WindowName = value
                        WindowHandler.ChildHandle = StartingChildHandle
                        Return FindWindowEx(HWND_MESSAGE, WindowHandler.ChildHandle, Nothing, WindowHandler.WindowName)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' First window under HWND_MESSAGE whose class and whole title both match.
                ''' </summary>
                Public Shared Function byWindowAndClassName(ByVal v_ClassName As String,
                                                            ByVal v_WindowName As String) _
                                                            As IntPtr
                    Try
                        WindowHandler.ClassName = v_ClassName
                        WindowHandler.WindowName = v_WindowName

                        Return FindWindowEx(HWND_MESSAGE, IntPtr.Zero, WindowHandler.ClassName, WindowHandler.WindowName)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function

                ''' <summary>
                ''' Continues after StartingChildHandle with both criteria, so repeated calls with
                ''' the previous result visit each match once until IntPtr.Zero is returned.
                ''' </summary>
                Public Shared Function byWindowAndClassName(ByVal StartingChildHandle As IntPtr,
                                                            ByVal v_ClassName As String,
                                                            ByVal v_WindowName As String) _
                                                            As IntPtr
                    Try
                        WindowHandler.ClassName = v_ClassName
                        WindowHandler.WindowName = v_WindowName
                        WindowHandler.ChildHandle = StartingChildHandle

                        Return FindWindowEx(HWND_MESSAGE, WindowHandler.ChildHandle, WindowHandler.ClassName, WindowHandler.WindowName)

                    Catch ex As Exception
                        Return IntPtr.Zero
                    End Try
                End Function
            End Class
            ''#End Region MessageOnlyWindows
        End Class
        ''#End Region Search
    End Class

End Namespace
