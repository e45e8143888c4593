' Manages one command bar button in the ACT! UI: where it goes, its text, icon, separator and
' shortcut. Configuration set before the button exists is only stored. Once the button is created,
' changing a setting removes it and builds it again. activate and deactivate set a flag and call
' checkMenuItem, which builds the button if it is missing or tears it down. The application's view
' events run the same check again, so the button is restored if it disappears from the bars. Any
' existing control whose command begins with the menu URN is removed before a build and on
' removal, and clicks on the button are re-raised as this class's Click event.
Imports Act.Framework.Base.ErrorManagement
Imports System.Drawing
Imports System.Windows.Forms
Imports Act.Framework.Base.Shortcuts

Imports Act.UI
Imports Act.UI.Core

Namespace MenuItems
Public Class ActMenuItem


#Region "Declarations"

    Implements IHasErrorManager

    ''' <summary>
    ''' Declared WithEvents so that CurrentViewChanged and ViewLoaded reach the handlers below,
    ''' which re-run checkMenuItem.
    ''' </summary>
    Private WithEvents oActApp As ActApplication
    Private oErrorManager As IErrorManager

    ''' <summary>
    ''' This is the button currently handed to the host. It is Nothing whenever remove has run or a
    ''' build did not get as far as creating it.
    ''' </summary>
    Private WithEvents _MenuItem As CommandBarButton

    Private _sCommandBar As String
    Private _sURNDestination As String
    Private _sURNMenu As String

    Private _sText As String
    Private _sToolTip As String
    ''' <summary>
    ''' This field is never assigned after its declaration, so the button is built with no handler
    ''' and callers learn of clicks only through the Click event.
    ''' </summary>
    Private _oMenuHandler As System.EventHandler = Nothing
    ''' <summary>
    ''' The default of -1 appends the button under the destination control; a value of 0 or more is
    ''' passed as the insert position. It is not used when the button goes straight onto a bar.
    ''' </summary>
    Private _Index As Int32 = -1
    Private _oIcon As System.Drawing.Icon = Nothing
    Private _oShortcutKey() As System.Windows.Forms.Keys = Nothing
    Private _bSeperator As Boolean = False
    ''' <summary>
    ''' _bIsCreated tracks whether a button is currently built, and _bActivated tracks whether one
    ''' is wanted. checkMenuItem reconciles the two.
    ''' </summary>
    Private _bIsCreated As Boolean = False
    Private _bActivated As Boolean = False

    Public Event Click(ByVal CommandBarControl As Object, ByVal e As System.EventArgs)
    Private Sub _MenuItem_Click(ByVal CommandBarControl As Object, ByVal e As System.EventArgs) Handles _MenuItem.Click
        RaiseEvent Click(CommandBarControl, e)
    End Sub

#End Region


#Region "Properties/Get-Status/IsCreated"

    Public Property CommandBar() As String
        Get
            Return _sCommandBar
        End Get
        Set(ByVal value As String)
            ' The setter rebuilds only when the item is created and the text actually differs.
            ' Otherwise it just stores the value, which the next create will use.
            If _bIsCreated And value <> _sCommandBar Then
                [remove]()
                _sCommandBar = value
                create()
            Else
                _sCommandBar = value
            End If
        End Set
    End Property

    Public Property URNDestination() As String
        Get
            Return _sURNDestination
        End Get
        Set(ByVal value As String)
            If _bIsCreated And value <> _sURNDestination Then
                [remove]()
                _sURNDestination = value
                create()
            Else
                _sURNDestination = value
            End If
        End Set
    End Property

    Public Property URNMenu() As String
        Get
            Return _sURNMenu
        End Get
        Set(ByVal value As String)
            If _bIsCreated And value <> _sURNMenu Then
                [remove]()
                _sURNMenu = value
                create()
            Else
                _sURNMenu = value
            End If
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _sText
        End Get
        Set(ByVal value As String)
            If _bIsCreated And value <> _sText Then
                [remove]()
                _sText = value
                create()
            Else
                _sText = value
            End If
        End Set
    End Property

    Public Property ToolTip() As String
        Get
            Return _sToolTip
        End Get
        Set(ByVal value As String)
            If _bIsCreated And value <> _sToolTip Then
                [remove]()
                _sToolTip = value
                create()
            Else
                _sToolTip = value
            End If
        End Set
    End Property

    Public Property Index() As Int32
        Get
            Return _Index
        End Get
        Set(ByVal value As Int32)
            If _bIsCreated And value <> _Index Then
                [remove]()
                _Index = value
                create()
            Else
                _Index = value
            End If
        End Set
    End Property

    Public Property Icon() As System.Drawing.Icon
        Get
            Return _oIcon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            ' Unlike the string and index setters, this one rebuilds whenever the item is created,
            ' even if the same icon is assigned again. The ShortcutKey and Seperator setters do
            ' the same.
            If _bIsCreated Then
                [remove]()
                _oIcon = value
                create()
            Else
                _oIcon = value
            End If
        End Set
    End Property

    Public Property ShortcutKey() As System.Windows.Forms.Keys()
        Get
            Return _oShortcutKey
        End Get
        Set(ByVal value As System.Windows.Forms.Keys())
            If _bIsCreated Then
                [remove]()
                _oShortcutKey = value
                create()
            Else
                _oShortcutKey = value
            End If
        End Set
    End Property

    Public Property Seperator() As Boolean
        Get
            Return _bSeperator
        End Get
        Set(ByVal value As Boolean)
            If _bIsCreated Then
                [remove]()
                _bSeperator = value
                create()
            Else
                _bSeperator = value
            End If
        End Set
    End Property

    Private ReadOnly Property IsCreated() As Boolean
        Get
            Return _bIsCreated
        End Get
    End Property

    Public ReadOnly Property Activated() As Boolean
        Get
            Return _bActivated
        End Get
    End Property

    Public ReadOnly Property ErrorManager() As Act.Framework.Base.ErrorManagement.IErrorManager Implements Act.Framework.Base.ErrorManagement.IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

#End Region

#Region "New-Activate-Deactivate"

    ''' <summary>
    ''' The error manager is always Nothing at this point, so every instance gets its own, labelled
    ''' with the full type name. Assigning actApp hooks up its view events through WithEvents.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication)
        Try
            ' ActApp
            Me.oActApp = actApp

            ' Set the ErrorManager
            Try
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch ex As Exception
                'no recovery
            End Try

        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.New()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Setting the flag first matters, because checkMenuItem reads it to decide between building
    ''' and removing the button.
    ''' </summary>
    Public Sub activate()
        Try
            _bActivated = True
            Me.checkMenuItem()
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.activate()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub deactivate()
        Try
            _bActivated = False
            Me.checkMenuItem()
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.deactivate()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region


#Region "Creating a MenuItem"

    Private Sub create()
        Try
            ' Any earlier error is cleared first, so that only a failure from this createMenuItem
            ' call is reported.
            Me.ErrorManager.ClearError()

            Me.createMenuItem()
            ' If no error was recorded, the item counts as created only when createMenuItem
            ' actually produced a button. If the named command bar does not exist yet, it returns
            ' early without an error and the item stays uncreated until a later check.
            If Not Me.ErrorManager.HasAnError Then                              ' Kein Fehler
                If _MenuItem Is Nothing Then                                    ' CommandBar ist nicht aktiv
                    _bIsCreated = False
                Else                                                            ' CommandBar ist aktiv
                    _bIsCreated = True
                End If
            Else                                                                ' Fehler aufgetreten
                ' A recorded error drops the button reference and is shown once, then cleared, so
                ' the next attempt starts fresh.
                _bIsCreated = False
                _MenuItem = Nothing
                MsgBox(Me.ErrorManager.ErrorMessage, Microsoft.VisualBasic.MsgBoxStyle.Exclamation)
                Me.ErrorManager.ClearError()
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.create()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub [remove]()
        Try
            If _MenuItem IsNot Nothing Then
                _MenuItem.Dispose()
                _MenuItem = Nothing
            End If

            ' Controls are also removed from every bar by URN prefix, which catches copies that
            ' this instance no longer references.
            If Not String.IsNullOrEmpty(_sURNMenu) Then
                Me.removeMenuItems(_sURNMenu)
            End If

            _bIsCreated = False
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.remove()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region


#Region "CheckMenuItem"

    Private Sub checkMenuItem()
        Try
            ' When the button is wanted, it is rebuilt only if the held button can no longer be
            ' found where it belongs. When it is not wanted, it is always removed.
            If _bActivated Then
                If Not Me.MenuItemExists Then
                    Me.create()
                End If
            Else
                [remove]()
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.checkMenuItem()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' A view change can rebuild the host's bars. Re-checking here puts the button back if it was
    ''' lost.
    ''' </summary>
    Private Sub oActApp_CurrentViewChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentViewChanged
        Try
            checkMenuItem()
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.oActApp_CurrentViewChanged()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub oActApp_ViewLoaded(ByVal sender As Object, ByVal e As Act.UI.ViewEventArgs) Handles oActApp.ViewLoaded
        Try
            checkMenuItem()
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.oActApp_ViewLoaded()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region


#Region "Create, remove MenuItem"

    Protected Sub createMenuItem()
        Try
            Dim oCommandBar As Act.UI.Core.CommandBar
            Dim oControl As CommandBarControl = Nothing

            ' A missing command bar is not treated as an error: the method just exits and leaves
            ' the item uncreated.
            oCommandBar = oActApp.Explorer.CommandBarCollection(_sCommandBar)
            If oCommandBar Is Nothing Then Exit Sub

            ' Wurde eine Destination-URN angegeben?
            If Not String.IsNullOrEmpty(_sURNDestination) Then

                ' SubItem existiert?
                oControl = oCommandBar.ControlCollection(_sURNDestination)
                ' A destination that was named but cannot be found is recorded as an error, so
                ' create will show it and mark the item uncreated.
                If oControl Is Nothing Then
                    Me.ErrorManager.SetError("Fehler: Das Menü mit der URN [" & _sURNDestination & "] wurde nicht gefunden." & vbCrLf & _
                                             "Daher kann der Menüeintrag [" & _sText & "] nicht eingefügt werden.")
                    Exit Sub
                End If

            End If

            ' Ist für den Menüeintrag eine URN gegeben?
            If String.IsNullOrEmpty(_sURNMenu) Then
                Me.ErrorManager.SetError("Fehler: Für den Menüeintrag [" & _sText & "] wurde keine URN festgelegt." & vbCrLf & _
                                         "Daher kann der Menüeintrag [" & _sText & "] nicht eingefügt werden.")
                Exit Sub
            End If

            ' Leftover controls carrying this URN prefix, on any bar, are cleared before the new
            ' button is made, so rebuilding never leaves duplicates.
            removeMenuItems(_sURNMenu)

            ' CommandBarButton erstellen
            _MenuItem = New CommandBarButton(_sText, _sToolTip, _oMenuHandler, _sURNMenu, String.Empty)

            ' Bild zuweisen
            If _oIcon Is Nothing Then
                ' Without an icon the button shows text only. With an icon it shows the picture
                ' only on the bar named "ACT! Toolbar", compared case-insensitively, and keeps the
                ' default style on other bars.
                _MenuItem.DisplayStyle = CommandBarControl.ItemDisplayStyle.TextOnly
            Else
                _MenuItem.Icon = _oIcon
                If String.Compare(_sCommandBar, "ACT! Toolbar", True) = 0 Then
                    _MenuItem.DisplayStyle = CommandBarControl.ItemDisplayStyle.PictureOnly
                End If
            End If

            ' Seperator einfügen
            _MenuItem.HasSeparator = _bSeperator

            ' Logo
            _MenuItem.LargeImage = ResSybeVel.Logo32_SybeVel

            ' MenuItem einfügen
            If oControl IsNot Nothing Then
                ' The button becomes a sub item of the destination control. Index decides whether
                ' it is appended or inserted at a position.
                If _Index < 0 Then
                    oControl.AddSubItem(_MenuItem)
                Else
                    oControl.AddSubItem(_MenuItem, _Index)
                End If
            Else
                ' With no destination URN, the button goes straight into the bar's top-level
                ' controls.
                oCommandBar.ControlCollection.Add(_MenuItem)
                _MenuItem.IsVisible = False
                _MenuItem.IsVisible = True
            End If

            ' Shortcut ?
            If _oShortcutKey IsNot Nothing Then
                ' Another entry in ShortcutList that holds the same key combination has its keys
                ' emptied first, so the combination ends up bound only to this button.
                If ShortcutManager.getKey(_oShortcutKey) <> Keys.None Then
                    Dim cShortcutManager As New ShortcutManager(oActApp)
                    If cShortcutManager.ShortcutList.ContainsKey(ShortcutManager.getKey(_oShortcutKey)) Then
                        cShortcutManager.ShortcutList(ShortcutManager.getKey(_oShortcutKey)).ShortcutKeys = New System.Windows.Forms.Keys() {}
                    End If
                End If

                _MenuItem.ShortcutKeys = _oShortcutKey
            End If

            ' RecalcLayout is called by name through Reflect as the last step, after every change
            ' to the bar is done.
            Reflect.InvokeMethod(oCommandBar, "RecalcLayout", Nothing, False)
        Catch ex As Exception
            ' Exceptions here only show a message and are not recorded in the error manager, so
            ' create then decides from whether _MenuItem was set.
            MsgBox("Fehler in ActMenuItem.createMenuItem()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub removeMenuItems(ByVal startString As String)
        Try
            Dim oCommandBar As Act.UI.Core.CommandBar
            Dim oControl As Act.UI.Core.CommandBarControl
            Dim iCount As Int32
            Dim i As Int32
            ' Every command bar is scanned, not just the configured one, so a matching control is
            ' removed wherever it was placed.
            For iCount = 0 To oActApp.Explorer.CommandBarCollection.Count - 1
                oCommandBar = oActApp.Explorer.CommandBarCollection(iCount)
                i = 0
                While i < oCommandBar.ControlCollection.Count
                    oControl = oCommandBar.ControlCollection(i)

                    removeSubMenuItems(oControl, startString)

                    ' The match is by prefix. A startString of "X" also removes controls whose
                    ' command is "X2". Shortcut keys are emptied before removal, which frees the
                    ' combination.
                    If oControl.Command.StartsWith(startString) Then
                        oControl.ShortcutKeys = New System.Windows.Forms.Keys() {}
                        oCommandBar.ControlCollection.Remove(oControl)
                        ' After a removal the indices shift, so the scan restarts from 0 (-1 plus
                        ' the increment below). Each top-level control's sub items are pruned
                        ' before the control itself is tested.
                        i = -1
                    End If
                    i += 1
                End While
            Next
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.removeMenuItems()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub removeSubMenuItems(ByVal oControl As Act.UI.Core.CommandBarControl, ByVal startString As String)
        Try
            If oControl.SubItems IsNot Nothing Then
                Dim oSubControl As Act.UI.Core.CommandBarControl
                Dim i As Int32 = 0
                While i < oControl.SubItems.Length
                    oSubControl = oControl.SubItems(i)

                    ' Recursion runs depth-first, so nested matches are removed before their
                    ' parent is checked. After each removal the loop restarts from the first sub
                    ' item.
                    removeSubMenuItems(oSubControl, startString)

                    If oSubControl.Command.StartsWith(startString) Then
                        oControl.RemoveSubItem(oSubControl)
                        i = -1
                    End If
                    i += 1
                End While
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.removeSubMenuItems()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

#End Region


#Region "Check MenuItem"

    Public Function MenuItemExists() As Boolean

        ' Existence means that this exact button instance is still attached. A matching control
        ' that was built elsewhere does not count.
        If _MenuItem Is Nothing Then Return False

        Dim i As Int32

        Dim oDestinationControl As CommandBarControl = Nothing
        Dim oCommandBar As Act.UI.Core.CommandBar

        oCommandBar = oActApp.Explorer.CommandBarCollection.Item(_sCommandBar)
        ' A missing bar, a missing destination or an empty menu URN all return False, which makes
        ' checkMenuItem attempt a rebuild.
        If oCommandBar Is Nothing Then Return False

        ' Wurde eine Destination-URN angegeben?
        If Not String.IsNullOrEmpty(_sURNDestination) Then

            ' SubItem existiert?
            oDestinationControl = oCommandBar.ControlCollection(_sURNDestination)
            If oDestinationControl Is Nothing Then Return False

        End If

        ' Ist für den Menüeintrag eine URN gegeben?
        If String.IsNullOrEmpty(_sURNMenu) Then Return False

        ' Only the direct sub items of the destination, or the top-level controls of the bar, are
        ' searched. Deeper nesting is not checked.
        If oDestinationControl IsNot Nothing Then
            ' DestinationURN vorhanden
            For i = 0 To oDestinationControl.SubItems.Length - 1
                If _MenuItem.Equals(oDestinationControl.SubItems(i)) Then
                    Return True
                End If
            Next
            Return False
        Else
            ' NO DestinationURN vorhanden
            For i = 0 To oCommandBar.ControlCollection.Count - 1
                If _MenuItem.Equals(oCommandBar.ControlCollection(i)) Then
                    Return True
                End If
            Next
            Return False
        End If
    End Function

#End Region


#Region "Shortcut"
    Public Sub setMenuShortcut()
        Try
            If _sURNMenu IsNot Nothing Then
                ' The control is looked up by its URN through GetBarControl. If it is not found,
                ' nothing changes.
                Dim oControl As CommandBarControl = oActApp.Explorer.CommandBarCollection.GetBarControl(_sURNMenu)
                If oControl IsNot Nothing Then
                    oControl.ShortcutKeys = _oShortcutKey
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.setMenuShortcut()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub removeMenuShortcut()
        Try
            If _sURNMenu IsNot Nothing Then
                Dim oControl As CommandBarControl = oActApp.Explorer.CommandBarCollection.GetBarControl(_sURNMenu)
                If oControl IsNot Nothing Then
                    oControl.ShortcutKeys = New System.Windows.Forms.Keys() {}
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.removeMenuShortcut()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub

    Public Sub updateMenuShortcut()
        Try
            If _sURNMenu IsNot Nothing Then
                Dim oControl As CommandBarControl = oActApp.Explorer.CommandBarCollection.GetBarControl(_sURNMenu)
                If oControl IsNot Nothing Then
                    ' This reads back whatever keys the control now has, for example after the
                    ' user reassigned them. It writes the field directly rather than through the
                    ' ShortcutKey setter, so no rebuild is triggered.
                    _oShortcutKey = oControl.ShortcutKeys
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.updateMenuShortcut()" & vbCrLf & vbCrLf & ex.ToString)
        End Try
    End Sub
#End Region


#Region "Helper"
    Public Function getActMenuURN(ByVal oActMenu As ActGlobal.ActMenus) As String
        Try
            ' Each ActMenus value maps to a URN from the ResMenuItems resources. An unlisted value
            ' gives an empty string, which as URNDestination would place the button directly on
            ' the bar.
            Select Case oActMenu
                Case ActGlobal.ActMenus.File : Return ResMenuItems.MenuFile
                Case ActGlobal.ActMenus.Edit : Return ResMenuItems.MenuEdit
                Case ActGlobal.ActMenus.View : Return ResMenuItems.MenuView
                Case ActGlobal.ActMenus.Lookup : Return ResMenuItems.MenuLookup
                Case ActGlobal.ActMenus.Contacts : Return ResMenuItems.MenuContacts
                Case ActGlobal.ActMenus.Groups : Return ResMenuItems.MenuGroups
                Case ActGlobal.ActMenus.Schedule : Return ResMenuItems.MenuSchedule
                Case ActGlobal.ActMenus.Write : Return ResMenuItems.MenuWrite
                Case ActGlobal.ActMenus.Reports : Return ResMenuItems.MenuReports
                Case ActGlobal.ActMenus.Tools : Return ResMenuItems.MenuTools
                Case ActGlobal.ActMenus.Window : Return ResMenuItems.MenuWindow
                Case ActGlobal.ActMenus.Help : Return ResMenuItems.MenuHelp
                Case Else : Return String.Empty
            End Select
        Catch ex As Exception
            MsgBox("Fehler in ActMenuItem.getActMenuURN()" & vbCrLf & vbCrLf & ex.ToString)
            Return String.Empty
        End Try
    End Function

    Public Function getConnectedMenuBar() As String
        Return ResMenuItems.Connected_MenuBar
    End Function
#End Region

End Class
End Namespace
