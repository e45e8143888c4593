' Builds a lookup from keyboard shortcuts to the command bar controls that own them. It walks
' every command bar of the host application's explorer and descends into each control's sub-items.
' Each control's shortcut key array is folded into one Keys value by adding its members, and that
' value becomes the key in the sorted list. Shared helpers turn such a combined value back into a
' display name or a key array, and decide which key presses a shortcut input should ignore. Errors
' appear in message boxes, and the failing method then returns an empty or Nothing result.
Option Explicit On
Option Strict On

Imports Act.UI
Imports Act.UI.Core
Imports Act.Shared.Diagnostics

Public Class ShortcutManager
    Implements IHasErrorManager

    Private WithEvents oActApp As ActApplication
    ''' <summary>
    ''' Created once in the constructor; a failure there is swallowed, so the ErrorManager property
    ''' can return Nothing.
    ''' </summary>
    Private oErrorManager As IErrorManager
    Public ReadOnly Property ErrorManager As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    Public Sub New(ByRef actApp As ActApplication)
        Try
            Me.oActApp = actApp

            Try
                If oErrorManager Is Nothing Then oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
            Catch ex As Exception

            End Try

            ' Builds the list right away, so ShortcutList is filled as soon as construction
            ' succeeds.
            updateShortcutList()
        Catch ex As Exception
            MsgBox("Fehler in ShortcutManager.New()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Keyed by the combined Keys value of a shortcut; holds Nothing if the last build hit an
    ''' exception.
    ''' </summary>
    Private _ShortcutList As Generic.SortedList(Of Keys, CommandBarControl)
    Public ReadOnly Property ShortcutList() As Generic.SortedList(Of Keys, CommandBarControl)
        Get
            Return _ShortcutList
        End Get
    End Property

    Public Sub updateShortcutList()
        _ShortcutList = createShortcutList()
    End Sub

    Public Function createShortcutList() As Generic.SortedList(Of Keys, CommandBarControl)
        Try
            Dim oList As New Generic.SortedList(Of Keys, CommandBarControl)
            Dim i As Integer
            Dim j As Integer
            Dim oCommandBar As CommandBar
            Dim oControl As CommandBarControl

            For i = 0 To oActApp.Explorer.CommandBarCollection.Count - 1
                oCommandBar = oActApp.Explorer.CommandBarCollection.Item(i)
                For j = 0 To oCommandBar.ControlCollection.Count - 1
                    oControl = oCommandBar.ControlCollection.Item(j)
                    ' Sub-items are registered before the control itself, and the first entry for
                    ' a key wins, so a nested control keeps a shortcut it shares with its parent.
                    addSubItemShortcuts(oControl, oList)
                    addControlShortcuts(oControl, oList)
                Next
            Next

            Return oList

        Catch ex As Exception
            MsgBox("Fehler in ShortcutManager.createShortcutList()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    Private Sub addSubItemShortcuts(ByVal oControl As CommandBarControl, ByRef oList As Generic.SortedList(Of Keys, CommandBarControl))
        Try
            If Not oControl.SubItems Is Nothing Then
                Dim i As Integer
                Dim oNextControl As CommandBarControl

                For i = 0 To oControl.SubItems.Length - 1
                    oNextControl = oControl.SubItems(i)
                    ' Recursion goes depth-first through nested sub-items and stops at controls
                    ' whose SubItems is Nothing.
                    addSubItemShortcuts(oNextControl, oList)
                    addControlShortcuts(oNextControl, oList)
                Next
            End If
        Catch ex As Exception
            MsgBox("Fehler in ShortcutManager.addSubItemShortcuts()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub addControlShortcuts(ByVal oControl As CommandBarControl, ByRef oList As Generic.SortedList(Of Keys, CommandBarControl))
        Try
            If Not oControl.ShortcutKeys Is Nothing AndAlso oControl.ShortcutKeys.Length > 0 Then
                ' Works on a copy so that sorting leaves the order of the control's own
                ' ShortcutKeys untouched.
                Dim oTempShortcutKeys() As Keys = DirectCast(oControl.ShortcutKeys.Clone(), Keys())
                Dim oKey As Keys
                Array.Sort(oTempShortcutKeys)
                oKey = getKey(oTempShortcutKeys)
                ' Duplicate shortcuts are not overwritten: the control found first during the walk
                ' keeps the key.
                If Not oList.ContainsKey(oKey) Then oList.Add(oKey, oControl)
            End If
        Catch ex As Exception
            MsgBox("Fehler in ShortcutManager.addControlShortcuts()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Shared Function getKeyName(ByVal oKey As Keys) As String
        Try
            Dim sReturn As String = String.Empty
            Dim iKey As Integer = CType(oKey, Integer)

            ' Peels off the modifier flags from the highest down (Alt, Ctrl, Shift) before naming
            ' the remaining key code; for example Ctrl+Shift+F is &H30046, which loses &H20000 and
            ' &H10000 to leave &H46 and yields "Ctrl+Shift+F".
            If iKey >= &H40000 Then
                iKey -= &H40000
                sReturn &= "Alt+"
            End If
            If iKey >= &H20000 Then
                iKey -= &H20000
                sReturn &= "Ctrl+"
            End If
            If iKey >= &H10000 Then
                iKey -= &H10000
                sReturn &= "Shift+"
            End If
            ' A pure modifier combination leaves zero here, so the name then ends with a plus
            ' sign.
            If iKey > 0 Then
                sReturn &= CType(iKey, Keys).ToString
            End If

            Return sReturn
        Catch ex As Exception
            MsgBox("Fehler in ShortcutManager.getKeyName()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function

    Public Shared Function getKeyArray(ByVal oKey As Keys) As Keys()
        Try

            Dim iListKeys As New Generic.List(Of Keys)
            ' None yields an empty array.
            If oKey = Keys.None Then Return New Keys() {}
            iListKeys.Clear()
            Dim iKeyLeft As Integer = CInt(oKey)

            If iKeyLeft >= Keys.Alt Then
                iKeyLeft -= Keys.Alt
                iListKeys.Add(Keys.Alt)
            End If
            If iKeyLeft >= Keys.Control Then
                iKeyLeft -= Keys.Control
                iListKeys.Add(Keys.Control)
            End If
            If iKeyLeft >= Keys.Shift Then
                iKeyLeft -= Keys.Shift
                iListKeys.Add(Keys.Shift)
            End If
            ' The condition also holds when only modifiers were present, so the array then ends
            ' with a Keys.None element; Control+S gives {Control, S}.
            If iKeyLeft >= 0 Then
                iListKeys.Add(CType(iKeyLeft, Keys))
            End If

            Return iListKeys.ToArray()
        Catch ex As Exception
            MsgBox("Fehler in ShortcutManager.getKeyArray()" & vbCrLf & vbCrLf & ex.ToString)
            Return Nothing
        End Try
    End Function

    Public Shared Function getKey(ByVal oShortcut As Keys()) As Keys
        Try
            Dim oKey As Keys = Keys.None
            Dim i As Integer

            If (Not oShortcut Is Nothing) Then
                For i = 0 To oShortcut.Length - 1
                    ' Adds the parts rather than OR-ing flags; {Control, S} becomes &H20000 + &H53
                    ' = &H20053, the same value that getKeyName and getKeyArray take apart.
                    oKey = CType(oKey + oShortcut(i), Keys)
                Next
            End If

            Return oKey
        Catch ex As Exception
            MsgBox("Fehler in ShortcutManager.getKey()" & vbCrLf & vbCrLf & ex.ToString)
            Return Keys.None
        End Try

    End Function

    Public Shared Function ignoreKey(ByVal e As KeyEventArgs, Optional ByVal oTextbox As TextBox = Nothing) As Boolean
        ' Key values &H70 to &H87 are the function keys F1 to F24, which are never ignored, with
        ' or without modifiers.
        If &H70 <= e.KeyValue AndAlso e.KeyValue <= &H87 Then Return False
        If e.Modifiers.Equals(Keys.None) Then
            ' Backspace with no modifier empties the given text box, and the key is still reported
            ' as ignored.
            If e.KeyData.Equals(Keys.Back) AndAlso oTextbox IsNot Nothing Then oTextbox.Clear()
            Return True
        End If
        ' Xor with Shift yields None only when Shift is the sole modifier.
        If (e.Modifiers Xor Keys.Shift).Equals(Keys.None) Then
            Return True
        End If

        If (e.Modifiers Xor Keys.Control).Equals(Keys.None) Then
            ' True only when KeyData is exactly Control plus Backspace.
            If (e.KeyData Xor (e.Modifiers Xor Keys.Back)).Equals(Keys.None) Then
                Return True
            End If
        End If

        ' KeyData Xor Modifiers leaves the bare key code, and its enum name is checked for OEM
        ' keys such as punctuation; any other key with Alt or Control, or with Shift plus another
        ' modifier, is accepted.
        Return ContainsOEM((e.KeyData Xor e.Modifiers).ToString & String.Empty)
    End Function
    Private Shared Function ContainsOEM(ByVal aString As String) As Boolean
        ' The match is case-sensitive and finds "Oem" anywhere in the name.
        If aString.IndexOf("Oem") <> -1 Then Return True
        Return False
    End Function

End Class
