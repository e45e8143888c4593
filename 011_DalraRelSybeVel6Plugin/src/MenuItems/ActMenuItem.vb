#Region "Imports"

Imports System.Windows.Forms

Imports Act.UI
Imports Act.UI.Core

Imports DalraRel.ACTRemote
Imports DalraRel.SybeVel6.Plugin.MenuItems

#End Region ' Imports

Namespace MenuItems

  ''' <summary>
  ''' Keeps one configurable button in an ACT command bar, rebuilds it when a setting changes while
  ''' it exists, removes it on deactivation and passes its clicks on through Click.
  ''' </summary>
  Public Class ActMenuItem
    Implements IHasErrorManager

#Region "Member"

    ' ACT Application
    Private WithEvents oActApp As ActApplication

    ' Error Manager
    Private oErrorManager As IErrorManager

    ' Menu Item Objekt
    Private WithEvents _MenuItem As CommandBarButton

    Private _sCommandBar As String
    Private _sURNDestination As String
    Private _sURNMenu As String
    Private _sText As String
    Private _sToolTip As String

    ' Eventhandler der aufgerufen wird, wenn auf den Menü geklickt wird.
    Private _oMenuHandler As EventHandler = Nothing

    ' Index >= 0 Menüeinträge werden an einer bestimmten Position eingefügt.
    '       < 0 Am Ende des Menüs einfügen.
    Private _Index As Integer = -1

    Private _oIcon As System.Drawing.Icon = Nothing

    ' Shortcut Key z.B. Keys.Control Or Keys.Shift Or Keys.L
    Private _oShortcutKey() As Keys = Nothing

    ' Seperator vor Menüeintrag einfügen.
    ' Wirkt nicht bei Toolbar-Icons.
    ' http://msdn.microsoft.com/en-us/library/ms268886(VS.80).aspx
    Private _bSeperator As Boolean = False

    ' speichert ob der Menüeintrag erfolgreich ist
    Private _bIsCreated As Boolean = False

    ' Pluginstatus aktiv/inaktiv
    Private _bActivated As Boolean = False

#End Region

#Region "Event"

    ' Eventhandler definieren, der aufgerufen werden kann, wenn auf den Menüeintrag geklickt wird.
    ' so können wir den EventHandler im Plugin selbst schreiben und behalten so den Zugriff auf alle Funktionen.
    Public Event Click(ByVal CommandBarControl As Object, ByVal e As EventArgs)

    Private Sub _MenuItem_Click(ByVal CommandBarControl As Object, ByVal e As EventArgs) _
        Handles _MenuItem.Click

      RaiseEvent Click(CommandBarControl, e)

    End Sub

#End Region ' Event

#Region "Properties"

    Public Property CommandBar() As String
      Get
        Return _sCommandBar
      End Get
      Set(ByVal value As String)
        ' While the entry exists, a changed value rebuilds it; otherwise the value is only stored
        ' and used at the next create.
        If _bIsCreated And _sCommandBar <> value Then
          remove()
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
        If _bIsCreated And _sURNDestination <> value Then
          remove()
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
        If _bIsCreated And _sURNMenu <> value Then
          remove()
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
        If _bIsCreated And _sText <> value Then
          remove()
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
        If _bIsCreated And _sToolTip <> value Then
          remove()
          _sToolTip = value
          create()
        Else
          _sToolTip = value
        End If
      End Set
    End Property

    Public Property Index() As Integer
      Get
        Return _Index
      End Get
      Set(ByVal value As Integer)
        If _bIsCreated And _Index <> value Then
          remove()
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
        ' Rebuilds on every assignment, even with an equal value.
        If _bIsCreated Then
          remove()
          _oIcon = value
          create()
        Else
          _oIcon = value
        End If
      End Set
    End Property

    Public Property ShortcutKey() As Keys()
      Get
        Return _oShortcutKey
      End Get
      Set(ByVal value As Keys())
        ' Rebuilds on every assignment, even with the same array.
        If _bIsCreated Then
          remove()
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
        ' Rebuilds on every assignment, even with an unchanged value.
        If _bIsCreated Then
          remove()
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

    Public ReadOnly Property ErrorManager() As IErrorManager _
        Implements IHasErrorManager.ErrorManager
      Get
        Return oErrorManager
      End Get
    End Property

#End Region ' Properties

#Region "Construction"

    Public Sub New(ByRef actApp As ActApplication)
      Try
        oActApp = actApp

        ' A failure here is swallowed and leaves ErrorManager as Nothing, so create then stops at
        ' its first line with the exception message.
        Try
          If oErrorManager Is Nothing Then
            oErrorManager = New Global.DalraRel.SybeVel6.Plugin.ErrorManager("Class: " & MyClass.GetType().FullName)
          End If
        Catch ex As Exception
        End Try

      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try

    End Sub

    ''' <summary>
    ''' The entry exists only while activated; view events call checkMenuItem and recreate it when
    ''' it is missing.
    ''' </summary>
    Public Sub activate()
      Try
        _bActivated = True
        checkMenuItem()
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Clears the flag before removal so later view events do not recreate the entry.
    ''' </summary>
    Public Sub deactivate()
      Try
        _bActivated = False
        checkMenuItem()
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

#End Region ' Construction

#Region "Instanz ist mit MenuItem verbunden"

    Private Sub create()
      Try
        ' An error left over from an earlier call would otherwise make this attempt count as
        ' failed.
        ErrorManager.ClearError()
        createMenuItem()
        If Not ErrorManager.HasAnError Then
          If (_MenuItem Is Nothing) Then _bIsCreated = False Else _bIsCreated = True
        Else
          _bIsCreated = False
          ' On failure the reference is dropped and the message shown once, then cleared so the
          ' next create starts clean.
          _MenuItem = Nothing
          MsgBox(ErrorManager.ErrorMessage, MsgBoxStyle.Exclamation)
          ErrorManager.ClearError()
        End If
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

    Private Sub remove()
      Try
        ' Besides disposing the stored button, every control with this URN (optionally followed by
        ' ":" and a suffix) is removed from all bars, including copies not held here.
        If (_MenuItem IsNot Nothing) Then
          _MenuItem.Dispose()
          _MenuItem = Nothing
        End If
        If Not String.IsNullOrEmpty(_sURNMenu) Then
          removeMenuItems(_sURNMenu)
        End If
        _bIsCreated = False

      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

    Private Sub checkMenuItem()
      Try
        If _bActivated Then
          ' if there is no MenuItem, then create new one
          If Not MenuItemExists() Then create()
        Else
          remove()
        End If

      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

#Region "Events für Menüeinträge, die in allen Views vorhanden sind"

    Private Sub oActApp_CurrentViewChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles oActApp.CurrentViewChanged
      Try
        checkMenuItem()
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

    Private Sub oActApp_ViewLoaded(ByVal sender As Object, ByVal e As Act.UI.ViewEventArgs) _
        Handles oActApp.ViewLoaded
      Try
        checkMenuItem()
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

#End Region ' Events

    ''' <summary>
    ''' Menüeinträge erzeugen
    ''' </summary>
    Protected Sub createMenuItem()
      Try
        Dim oDestination As CommandBarControl = Nothing
        ' A missing bar exits without setting an error, so create shows no message and only
        ' _MenuItem decides _bIsCreated.
        Dim oBar As CommandBar = oActApp.Explorer.CommandBarCollection.Item(_sCommandBar)
        ' Pfad existiert nicht.
        If (oBar Is Nothing) Then Exit Sub

        ' Ziel suchen, in dem der MenuPoint erzeugt wird.
        If (Not String.IsNullOrEmpty(_sURNDestination)) Then
          oDestination = oBar.ControlCollection(_sURNDestination)
          If oDestination Is Nothing Then
            ErrorManager.SetError(String.Format("Fehler: Das Menü mit der URN [{0}] wurde nicht gefunden." & vbCrLf &
                                                "Daher kann der Menüeintrag [{1}] nicht eingefügt werden.", _sURNDestination, _sText))
            Exit Sub
          End If
        End If

        ' URN muss gesetzt werden,
        ' sonst wird die Shortcut-Taste nicht um das fehlende URN ergänzt.
        If Not String.IsNullOrEmpty(_sURNMenu) Then
          ' Every existing entry with this URN (optionally followed by ":" and a suffix) is removed
          ' first, so recreating never leaves duplicates in any bar.
          removeMenuItems(_sURNMenu)
        Else
          ErrorManager.SetError(String.Format("Fehler: Für den Menüeintrag [{0}] wurde keine URN festgelegt." & vbCrLf &
                                              "Daher kann der Menüeintrag [{0}] nicht eingefügt werden.", _sText))
          Exit Sub
        End If

        ' _oMenuHandler is never assigned in this class, so clicks reach subscribers only through
        ' _MenuItem_Click raising Click.
        _MenuItem = New CommandBarButton(_sText, _sToolTip, _oMenuHandler, _sURNMenu, String.Empty)

        If (_oIcon Is Nothing) Then
          _MenuItem.DisplayStyle = CommandBarControl.ItemDisplayStyle.Text
        Else
          ' siehe Hilfe: Toolbar
          _MenuItem.Icon = _oIcon

          ' Toolbar mit Icon und Text
          ' Ansonsten wird nur das Icon angezeigt.
          If String.Compare(_sCommandBar, "ACT! Toolbar", True) = 0 Then
            ' Text next to the icon only on the bar named "ACT! Toolbar" (case-insensitive); other
            ' bars keep the button's default style.
            _MenuItem.DisplayStyle = CommandBarControl.ItemDisplayStyle.ImageAndText
          End If
        End If
        _MenuItem.HasSeparator = _bSeperator
        ' Icon für Ribbon
        _MenuItem.LargeImage = Plugin.ResSybeVel.Logo32_SybeVel

        ' Menüeinträge einfügen 
        If (oDestination IsNot Nothing) Then
          ' Index < 0 appends at the end; 0 or more inserts at that position among the
          ' destination's sub items.
          If (_Index < 0) Then
            oDestination.AddSubItem(_MenuItem)
          Else
            oDestination.AddSubItem(_MenuItem, _Index)
          End If
        Else
          oBar.ControlCollection.Add(_MenuItem)
          ' Keep both assignments in this order so the button ends up visible after being added
          ' directly to the bar.
          _MenuItem.IsVisible = False
          _MenuItem.IsVisible = True
        End If

        ' Tastenkombinationen
        If (_oShortcutKey IsNot Nothing) Then

          ' Tastenkombination wieder frei geben, die schon von einem anderen Menüeintrag belegt ist.
          If ShortcutManager.getKey(_oShortcutKey) <> Keys.None Then
            With New ShortcutManager(oActApp)
              If .ShortcutList.ContainsKey(ShortcutManager.getKey(_oShortcutKey)) Then
                ' The key combination is taken from whichever control holds it before it is given
                ' to this button, so one combination never triggers two entries.
                .ShortcutList.Item(ShortcutManager.getKey(_oShortcutKey)).ShortcutKeys = New Keys() {}
              End If
            End With
          End If

          _MenuItem.ShortcutKeys = _oShortcutKey
        End If

        ' Called by name through reflection so the bar lays itself out again after the change.
        Reflect.InvokeMethod(oBar, "RecalcLayout", Nothing, False)

      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try

    End Sub

    ''' <summary>
    ''' Menüeinträge entfernen 
    ''' </summary>
    Private Sub removeMenuItems(ByVal startString As String)
      Try
        ' suchen der Menüpunkte
        For i As Integer = 0 To oActApp.Explorer.CommandBarCollection.Count - 1
          'U.a. ACT! Menubar, ACT! Toolbar
          With oActApp.Explorer.CommandBarCollection.Item(i)

            Dim k As Integer = 0
            ' The count is read again on every pass, and after a removal the scan restarts at 0 (k
            ' = -1, then k += 1), because later controls move down one index.
            Do While k < .ControlCollection.Count
              Dim oControl As CommandBarControl = .ControlCollection(k)

              ' Entfernen von evtl. vorhandenen Untereinträgen, die auch alle gelöscht werden müssen
              removeSubMenuItems(oControl, startString)

              'U.a. die Urn des Menüs "URN_ACT_CUSTOM_2110:1"
              If oControl.Command = startString OrElse oControl.Command.StartsWith(startString & ":") Then
                ' Falls Shortcut vorhanden, Shortcut vom Icon entfernen,
                oControl.ShortcutKeys = New Keys() {}

                .ControlCollection.Remove(oControl)

                ' Reset counter
                k = -1
              End If

              k += 1
            Loop

          End With
        Next

      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

    Private Sub removeSubMenuItems(ByVal oControl As CommandBarControl, ByVal startString As String)
      Try
        If (oControl.SubItems IsNot Nothing) Then
          Dim i As Integer = 0
          ' Same restart rule as in removeMenuItems: after RemoveSubItem the array is read again
          ' from index 0.
          Do While i < oControl.SubItems.Length
            Dim oSubItem As CommandBarControl = oControl.SubItems(i)
            removeSubMenuItems(oSubItem, startString)

            If oSubItem.Command = startString OrElse oSubItem.Command.StartsWith(startString & ":") Then
              oControl.RemoveSubItem(oSubItem)
              ' Iteration updaten
              i = -1
            End If

            i += 1
          Loop
        End If
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Menüeinträge suchen, um zu überprüfen, 
    ''' ob sie vorhanden sind
    ''' </summary>
    Public Function MenuItemExists() As Boolean
      Dim i As Integer
      Dim oBar As CommandBar
      Dim oDestination As CommandBarControl = Nothing

      ' Menüeintrag erfolgreich hinzugefügt.
      ' Beim Laden wurde noch keine Url vergeben.
      ' Daher tritt im Falle eines Fehlers beim Neuladen keine Fehlermeldung auf.
      ' Diese existiert noch vom 1. Stand bei Erfolg.
      ' Es gibt keine Fehlermeldung, wenn keine URL angegeben ist,
      ' da das Grundmenü hinzugefügt wird, das die URL benötigt.
      If (_MenuItem Is Nothing) Then Return False

      ' Pfad existiert nicht.
      oBar = oActApp.Explorer.CommandBarCollection.Item(_sCommandBar)
      If (oBar Is Nothing) Then Return False

      ' Ziel suchen, in dem der MenuPoint erzeugt wird.
      If (Not String.IsNullOrEmpty(_sURNDestination)) Then
        oDestination = oBar.ControlCollection(_sURNDestination)
        If (oDestination Is Nothing) Then Return False
      End If

      If String.IsNullOrEmpty(_sURNMenu) Then Return False

      ' Menüeinträge einfügen 
      If oDestination IsNot Nothing Then
        For i = 0 To oDestination.SubItems.Length - 1
          ' Found only by Equals against the stored button, so an entry with the same URN that was
          ' built by another instance counts as missing.
          If _MenuItem.Equals(oDestination.SubItems(i)) Then
            ' Objekt gefunden
            Return True
          End If
        Next

      Else
        For i = 0 To oBar.ControlCollection.Count - 1
          If _MenuItem.Equals(oBar.ControlCollection(i)) Then
            ' Objekt gefunden
            Return True
          End If
        Next
      End If

      ' nichts gefunden
      Return False

    End Function

    ''' <summary>
    ''' Tastenkombination setzen
    ''' it is useful for changing shortcut run-time
    ''' interesting when disabling ShortcutManager
    ''' </summary>
    Public Sub setMenuShortcut()
      Try
        ' Only Nothing is tested; GetBarControl looks the URN up across all bars.
        If (_sURNMenu IsNot Nothing) Then
          Dim ctrl As CommandBarControl = oActApp.Explorer.CommandBarCollection.GetBarControl(_sURNMenu)
          If (ctrl IsNot Nothing) Then
            ctrl.ShortcutKeys = _oShortcutKey
          End If
        End If
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Tastenkombination entfernen
    ''' it is useful for changing shortcut run-time
    ''' interesting when disabling ShortcutManager
    ''' </summary>
    Public Sub removeMenuShortcut()
      Try
        If (_sURNMenu IsNot Nothing) Then
          Dim ctrl As CommandBarControl = oActApp.Explorer.CommandBarCollection.GetBarControl(_sURNMenu)
          If (ctrl IsNot Nothing) Then
            ctrl.ShortcutKeys = New Keys() {}
          End If
        End If
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

    ''' <summary>
    ''' Tastenkombination aktualisieren
    ''' </summary>
    Public Sub updateMenuShortcut()
      Try
        If (_sURNMenu IsNot Nothing) Then
          Dim ctrl As CommandBarControl = oActApp.Explorer.CommandBarCollection.GetBarControl(_sURNMenu)
          If (ctrl IsNot Nothing) Then
            ' Copies the shortcut from the live control back into the field without rebuilding, so
            ' a later create uses it.
            _oShortcutKey = ctrl.ShortcutKeys
          End If
        End If
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
      End Try
    End Sub

#End Region ' Instanz ist mit MenuItem verbunden

#Region "Hilfsobjekte"

    ''' <summary>
    ''' Namen des ACT-URN für das entsprechende Menü weitergeben.
    ''' </summary>
    Public Function getActMenuURN(ByVal oActMenu As ActGlobal.ActMenus) As String
      Try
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
          ' Unmapped menus, and any exception below, give an empty string.
          Case Else : Return String.Empty
        End Select
      Catch ex As Exception
        MSGlobal.ErrorMsgBox(ex)
        Return String.Empty
      End Try
    End Function

    Public Function getConnectedMenuBar() As String
      Return ResMenuItems.Connected_MenuBar
    End Function

#End Region ' Hilfsobjekte

  End Class

End Namespace
