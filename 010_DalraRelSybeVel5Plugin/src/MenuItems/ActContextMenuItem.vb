' Adds one custom entry to a context menu of the host application's current view and removes it
' again, following an activated flag. A caller sets the view, an optional tab page name, text,
' tag, click handler, position and image, then calls activate or deactivate. Both calls, and every
' CurrentViewChanged raised by the application, run checkMenuItem. That method acts only while the
' configured view is current: it locates the view's ContextMenu once, either through named members
' of the view or tab page or through setContextMenu/setMenuControls, and then creates or removes
' the entry. Events of the wrapped MenuItem and ContextMenu reach subscribers only while the entry
' is activated.
Imports Act.UI
Imports Act.Shared
Imports Act.Shared.Collections
Imports Act.Shared.Windows.Forms
Imports Act.Shared.Utilities
Imports Act.UI.Notes
Imports Act.UI.CalendarViews
Imports Act.UI.Opportunities
Imports Act.UI.History
Imports Microsoft.Win32


Namespace MenuItems
''' <summary>
''' Each MenuItem that is created carries its wrapper in MenuItem.Tag. Wrappers are matched to menu
''' items by their own Text and Tag strings, so two wrappers with equal Text and Tag share a single
''' menu entry.
''' </summary>
Public Class ActContextMenuItem
    Implements IHasErrorManager

    ''' <summary>
    ''' Declared WithEvents so that CurrentViewChanged is handled below. The same instance is passed
    ''' to the ActGlobal calls that determine the current view and its control.
    ''' </summary>
    Private WithEvents oActApp As ActApplication
    ''' <summary>
    ''' Created in the constructor. Discovery failures in getMenuControls are recorded here, and
    ''' activate and deactivate clear them again.
    ''' </summary>
    Private oErrorManager As IErrorManager
#Region "Class Variables"
    
    ''' <summary>
    ''' Declared WithEvents, so the relay handlers follow whichever MenuItem is assigned: either a
    ''' newly created one or an existing item found by Text and Tag.
    ''' </summary>
    Private WithEvents _MenuItem As MenuItem
    ''' <summary>
    ''' Filled by discovery or by the setters. Once it is not Nothing, checkMenuItem never runs
    ''' discovery again.
    ''' </summary>
    Private WithEvents _ContextMenu As ContextMenu
    Private _Grid As System.Windows.Forms.Control
    ''' <summary>
    ''' Holds whatever Reflect.GetObject returned for GridTabPage, or the value passed to
    ''' setMenuControls. It is typed Object and is only handed on to Reflect.
    ''' </summary>
    Private _TabPage As Object
    Private _HistoryStriker As HistoryTabStriker
    Private _NotesStriker As NotesTabStriker
    Private _OpportunityStriker As OpportunityTabStriker
    ''' <summary>
    ''' Set only on the calendar path, and only when a context menu was found there.
    ''' </summary>
    Private _CalendarUI As CalendarViewUIElement

    Public Const GET_SELECTED_ACTIVITIES As String = "GetSelectedActivities"

#End Region

    Public Event ContextMenu_Collapse(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event ContextMenu_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MenuItem_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MenuItem_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
    Public Event MenuItem_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
    Public Event MenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event MenuItem_Select(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' The view this entry belongs to. checkMenuItem and getMenuControls do nothing unless it
    ''' equals the current view.
    ''' </summary>
    Private _oView As ActGlobal.ActView
    ''' <summary>
    ''' Empty means the menu is taken from the view itself. Any other value selects a tab page by
    ''' its Name.
    ''' </summary>
    Private _sTabPageName As String = String.Empty
    Private _sText As String
    ''' <summary>
    ''' Together with Text, this identifies the entry. It is a separate value from MenuItem.Tag,
    ''' which holds the wrapper object.
    ''' </summary>
    Private _sTag As String
    ''' <summary>
    ''' Passed to the MenuItem constructor, so a click calls it directly whether or not this wrapper
    ''' is activated.
    ''' </summary>
    Private _oMenuHandler As EventHandler

    ''' <summary>
    ''' Fallback absolute position in the menu. With -1 and no relative position, the entry stays at
    ''' the end.
    ''' </summary>
    Private _index As Int32 = -1

    ''' <summary>
    ''' Ordering key among other wrappers in the same menu. A negative value turns off the neighbour
    ''' search in createContextMenuItem.
    ''' </summary>
    Private _relative_index As Int32 = -1

    Private _MenuImage As MenuImage = Nothing
    ''' <summary>
    ''' Position in the image list. If it is out of range, image "0" is used instead.
    ''' </summary>
    Private _MenuImage_Index As Int32 = 0

    ''' <summary>
    ''' Used only when no MenuImage was given, to build a list holding this single icon.
    ''' </summary>
    Private _oIcon As System.Drawing.Icon = Nothing
    Private _bActivated As Boolean = False
    ''' <summary>
    ''' Starts True so that the first deactivate on a matching view runs a removal pass even if
    ''' nothing was created. That pass then finds no match and leaves the menu unchanged.
    ''' </summary>
    Private bIsCreated As Boolean = True


#Region "Class Events"

    ''' <summary>
    ''' Each relay handler forwards the wrapped control's event only while activated, so subscribers
    ''' of a deactivated entry hear nothing. An exception thrown by a subscriber is caught and shown
    ''' in a message box instead of reaching the menu code.
    ''' </summary>
    Private Sub _ContextMenu_Collapse(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ContextMenu.Collapse
        Try
            If Me._bActivated Then RaiseEvent ContextMenu_Collapse(sender, e)
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem._ContextMenu_Collapse()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub _ContextMenu_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ContextMenu.Disposed
        Try
            If Me._bActivated Then RaiseEvent ContextMenu_Disposed(sender, e)
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem._ContextMenu_Disposed()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub _ContextMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles _ContextMenu.Popup
        Try
            If Me._bActivated Then RaiseEvent ContextMenu_Popup(sender, e)
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem._ContextMenu_Popup()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Raised in addition to MenuHandler, which the MenuItem calls itself on every click.
    ''' </summary>
    Private Sub _MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MenuItem.Click
        Try
            If Me._bActivated Then RaiseEvent MenuItem_Click(sender, e)
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem._MenuItem_Click()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub _MenuItem_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MenuItem.Disposed
        Try
            If Me._bActivated Then RaiseEvent MenuItem_Disposed(sender, e)
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem._MenuItem_Disposed()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub _MenuItem_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles _MenuItem.DrawItem
        Try
            If Me._bActivated Then RaiseEvent MenuItem_DrawItem(sender, e)
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem._MenuItem_DrawItem()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub _MenuItem_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles _MenuItem.MeasureItem
        Try
            If Me._bActivated Then RaiseEvent MenuItem_MeasureItem(sender, e)
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem._MenuItem_MeasureItem()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub _MenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MenuItem.Popup
        Try
            If Me._bActivated Then RaiseEvent MenuItem_Popup(sender, e)
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem._MenuItem_Popup()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub _MenuItem_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MenuItem.Select
        Try
            If Me._bActivated Then RaiseEvent MenuItem_Select(sender, e)
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem._MenuItem_Select()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

#End Region

#Region "Class Properties"
    
    ''' <summary>
    ''' Nothing until create runs. It may be an item that another wrapper with the same Text and Tag
    ''' created.
    ''' </summary>
    Public ReadOnly Property MenuItem() As MenuItem
        Get
            Return Me._MenuItem
        End Get
    End Property

    Public ReadOnly Property ContextMenu() As ContextMenu
        Get
            Return Me._ContextMenu
        End Get
    End Property

    Public ReadOnly Property Grid() As System.Windows.Forms.Control
        Get
            Return Me._Grid
        End Get
    End Property

    Public ReadOnly Property TabPage() As Object
        Get
            Return Me._TabPage
        End Get
    End Property

    Public ReadOnly Property HistoryStriker() As HistoryTabStriker
        Get
            Return Me._HistoryStriker
        End Get
    End Property

    Public ReadOnly Property NotesStriker() As NotesTabStriker
        Get
            Return Me._NotesStriker
        End Get
    End Property

    Public ReadOnly Property OpportunityStriker() As OpportunityTabStriker
        Get
            Return Me._OpportunityStriker
        End Get
    End Property

    ''' <summary>
    ''' Filled only when the calendar path of getMenuControls succeeds.
    ''' </summary>
    Public ReadOnly Property CalendarUI() As CalendarViewUIElement
        Get
            Return Me._CalendarUI
        End Get
    End Property

    Public Property View() As ActGlobal.ActView
        Get
            Return Me._oView
        End Get
        Set(ByVal value As ActGlobal.ActView)
            Me._oView = value
        End Set
    End Property

    Public Property TabPageName() As String
        Get
            Return Me._sTabPageName
        End Get
        Set(ByVal value As String)
            Me._sTabPageName = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return Me._sText
        End Get
        Set(ByVal value As String)
            Me._sText = value
        End Set
    End Property

    Public Property Tag() As String
        Get
            Return Me._sTag
        End Get
        Set(ByVal value As String)
            Me._sTag = value
        End Set
    End Property

    Public Property MenuHandler() As EventHandler
        Get
            Return Me._oMenuHandler
        End Get
        Set(ByVal value As EventHandler)
            Me._oMenuHandler = value
        End Set
    End Property

    Public Property Index() As Int32
        Get
            Return Me._index
        End Get
        Set(ByVal value As Int32)
            Me._index = value
        End Set
    End Property

    Public Property Relative_Index() As Int32
        Get
            Return Me._relative_index
        End Get
        Set(ByVal value As Int32)
            Me._relative_index = value
        End Set
    End Property

    Public Property MenuImage() As MenuImage
        Get
            Return Me._MenuImage
        End Get
        Set(ByVal value As MenuImage)
            Me._MenuImage = value
        End Set
    End Property

    Public Property MenuImage_Index() As Int32
        Get
            Return Me._MenuImage_Index
        End Get
        Set(ByVal value As Int32)
            Me._MenuImage_Index = value
        End Set
    End Property

    Public Property Icon() As System.Drawing.Icon
        Get
            Return Me._oIcon
        End Get
        Set(ByVal value As System.Drawing.Icon)
            Me._oIcon = value
        End Set
    End Property

    ''' <summary>
    ''' Gates the event relays and decides whether checkMenuItem creates or removes the entry.
    ''' </summary>
    Public ReadOnly Property IsActivated() As Boolean
        Get
            Return Me._bActivated
        End Get
    End Property

#End Region

    Public ReadOnly Property ErrorManager() As DalraRel.IErrorManager Implements DalraRel.IHasErrorManager.ErrorManager
        Get
            Return Me.oErrorManager
        End Get
    End Property


#Region "Class Methods"


    Public Sub New(ByRef actApp As ActApplication)
        Try
            Me.oActApp = actApp
            Try
                ' A new instance never has a manager yet, so one named after the runtime type is
                ' always built. The inner Try swallows a failure while building it.
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.New()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Setting the flag before checkMenuItem makes the check take the create branch. Errors
    ''' recorded during the check are cleared afterwards, so the caller receives no error state.
    ''' </summary>
    Public Sub activate()
        Try
            Me._bActivated = True
            Me.ErrorManager.ClearError()
            Me.checkMenuItem()
            If Me.ErrorManager.HasAnError Then Me.ErrorManager.ClearError()
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.activate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the flag first makes checkMenuItem take the removal branch, provided bIsCreated is
    ''' True.
    ''' </summary>
    Public Sub deactivate()
        Try
            Me._bActivated = False
            Me.ErrorManager.ClearError()
            Me.checkMenuItem()
            If Me.ErrorManager.HasAnError Then Me.ErrorManager.ClearError()
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.deactivate()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs the check on every view switch, so an activated entry appears once its view becomes
    ''' current. While another view is current, nothing is touched.
    ''' </summary>
    Private Sub oActApp_CurrentViewChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.CurrentViewChanged
        Try
            checkMenuItem()
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.oActApp_CurrentViewChanged()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Supplying the menu here makes checkMenuItem skip discovery. Grid, tab page and striker
    ''' fields keep their earlier values.
    ''' </summary>
    Public Sub setContextMenu(ByVal oContextMenu As ContextMenu)
        Try
            Me._ContextMenu = oContextMenu
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.setContextMenu()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Sets every control except CalendarUI at once, which also bypasses discovery.
    ''' </summary>
    Public Sub setMenuControls(ByVal oContextMenu As ContextMenu, ByVal oGrid As System.Windows.Forms.Control, ByVal oTabPage As Object, ByVal oHistoryStriker As HistoryTabStriker, ByVal oNotesStriker As NotesTabStriker, ByVal oOpportunityStriker As OpportunityTabStriker)
        Try
            Me._ContextMenu = oContextMenu
            Me._Grid = oGrid
            Me._TabPage = oTabPage
            Me._HistoryStriker = oHistoryStriker
            Me._NotesStriker = oNotesStriker
            Me._OpportunityStriker = oOpportunityStriker
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.setMenuControls()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when the current view equals _oView. Otherwise the call changes nothing, so the
    ''' entry is never added to a menu of another view.
    ''' </summary>
    Public Sub checkMenuItem()
        Try
            If ActGlobal.getCurrentActView(Me.oActApp) = Me._oView Then
                If Me._ContextMenu Is Nothing Then
                    getMenuControls()
                    ' If discovery failed, _ContextMenu is still Nothing. Leaving here avoids
                    ' create/remove on no menu, and the next call retries discovery.
                    If Me._ContextMenu Is Nothing Then Exit Sub
                End If
                If Me._bActivated Then
                    ' Runs on every check while activated. The duplicate search in
                    ' createContextMenuItem keeps repeated calls from adding a second entry.
                    Me.create()
                ElseIf Me.bIsCreated Then
                    ' After one removal bIsCreated becomes False, so later deactivated checks skip
                    ' the menu scan until create runs again.
                    Me.remove()
                End If
            End If
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.checkMenuItem()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the context menu (and the grid, tab page, striker or calendar element) for the current
    ''' view. On success it stores the menu and grid; on failure it records an error and leaves
    ''' _ContextMenu unset.
    ''' </summary>
    Private Sub getMenuControls()

        Try
            Dim oContextMenu As ContextMenu = Nothing
            Dim oControlGrid As System.Windows.Forms.Control = Nothing
            Dim oTabPage As System.Windows.Forms.Control
            Dim oTabCtrl As TabControl
            Dim oViewCtrl As System.Windows.Forms.Control
            Dim oCalUI As CalendarViewUIElement
            Dim oStriker As Object

            ' Repeats the view check so that a direct call on a non-matching view stores nothing.
            If ActGlobal.getCurrentActView(Me.oActApp) = Me._oView Then

                oViewCtrl = ActGlobal.getCurrentViewControl(Me.oActApp)
                ' Without the view control no lookup is possible, so the error is recorded and the
                ' fields stay untouched.
                If oViewCtrl Is Nothing Then
                    Me.ErrorManager.SetError("Current View Control wurde nicht gefunden!")
                    Exit Sub
                End If

                If Me._sTabPageName = String.Empty Then

                    Select Case Me._oView
                        Case ActGlobal.ActView.CalendarView

                            ' On the calendar view the menu is read from the object under calUI,
                            ' member CalContextMenu, instead of from a grid. _Grid therefore ends
                            ' up Nothing on this path.
                            oCalUI = TryCast(Reflect.GetObject(oViewCtrl, "calUI", False), CalendarViewUIElement)

                            If Not oCalUI Is Nothing Then oContextMenu = TryCast(Reflect.GetObject(oCalUI, "CalContextMenu", False), ContextMenu)

                            If Not oContextMenu Is Nothing Then
                                Me._CalendarUI = oCalUI
                            End If
                        Case Else
                            ' Tries the member named grid first, then
                            ' ActGlobal.getContextMenuControl. The menu is that control's WinForms
                            ' ContextMenu property.
                            oControlGrid = TryCast(Reflect.GetObject(oViewCtrl, "grid", False), System.Windows.Forms.Control)
                            If oControlGrid Is Nothing Then oControlGrid = ActGlobal.getContextMenuControl(oViewCtrl)

                            If Not oControlGrid Is Nothing Then oContextMenu = oControlGrid.ContextMenu
                    End Select
                Else

                    'Muss jetzt auf Tabseiten geprüft werden
                    oTabCtrl = ActGlobal.getTabControl(oViewCtrl)
                    ' Tab page lookup needs the tab control. Without it the error is recorded and
                    ' no field is changed.
                    If oTabCtrl Is Nothing Then
                        Me.ErrorManager.SetError("Current Tab Control wurde nicht gefunden!")
                        Exit Sub
                    End If
                    ' Only the first page whose Name equals _sTabPageName is used. If none
                    ' matches, oContextMenu stays Nothing and the error below is set.
                    For Each oTabPage In oTabCtrl.TabPages
                        If oTabPage.Name = Me._sTabPageName Then

                            Me._TabPage = Reflect.GetObject(oTabPage, "GridTabPage", False)
                            oStriker = Reflect.GetObject(Me._TabPage, "striker", False)
                            ' The striker is cast to all three types. TryCast yields Nothing on a
                            ' mismatch, so at most one field is set and the other two are cleared.
                            Me._HistoryStriker = TryCast(oStriker, HistoryTabStriker)
                            Me._NotesStriker = TryCast(oStriker, NotesTabStriker)
                            Me._OpportunityStriker = TryCast(oStriker, OpportunityTabStriker)

                            ' Prefers the page's member theGrid and falls back to searching the
                            ' tab page control itself.
                            oControlGrid = TryCast(Reflect.GetObject(Me._TabPage, "theGrid", False), System.Windows.Forms.Control)

                            If oControlGrid Is Nothing Then oControlGrid = ActGlobal.getContextMenuControl(oTabPage)
                            If oControlGrid Is Nothing Then Exit For

                            If Not oControlGrid Is Nothing Then oContextMenu = oControlGrid.ContextMenu

                            Exit For
                        End If
                    Next
                End If

                ' Also reached when no tab page matched. By then _TabPage and the striker fields
                ' may already hold values from a matched page, even though no menu was found.
                If oContextMenu Is Nothing Then
                    Me.ErrorManager.SetError("Current Context Menu wurde nicht gefunden!")
                    Exit Sub
                End If
                ' The menu and grid are stored only on success, which is what lets checkMenuItem
                ' tell success from failure.
                Me._ContextMenu = oContextMenu
                Me._Grid = oControlGrid
            End If

        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.checkMenuItem()" & vbNewLine & vbNewLine & ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' bIsCreated is set even if createContextMenuItem left early because no menu existed; the next
    ''' removal pass then simply finds no match.
    ''' </summary>
    Private Sub create()
        Try
            Me.createContextMenuItem()
            Me.bIsCreated = True
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.create()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub createContextMenuItem()
        Try
            Dim oExistingContextMenuItem As ActContextMenuItem
            Dim index As Int32
            Dim insert_index As Int32 = -1
            Dim oExistingMenuItem As MenuItem
            Try

                If Me._ContextMenu Is Nothing Then Exit Sub

                ' The image is built only once, because later calls find _MenuImage already set.
                If Me._MenuImage Is Nothing Then
                    If Not Me._oIcon Is Nothing Then
                        Me._MenuImage = New Act.Shared.Windows.Forms.MenuImage
                        Me._MenuImage.ImageList = New ImageList
                        Me._MenuImage.ImageList.Images.Add(Me._oIcon)
                    End If
                End If


                '[--- Is MenuItem already there

                Dim bIsThere As Boolean = False

                ' Scans the existing entries for a duplicate and computes a position. For each
                ' wrapper-tagged entry with a smaller Relative_Index, insert_index moves to just
                ' after it. A larger one is taken only if no smaller one was seen before. Example
                ' with own value 5 and entries at 1, 2 and 3 having values 2, 7 and 3: index 1
                ' gives 2; index 2 is skipped because insert_index is already set; index 3 gives
                ' 4.
                For index = 0 To Me._ContextMenu.MenuItems.Count - 1

                    oExistingMenuItem = Me._ContextMenu.MenuItems.Item(index)

                    If Not oExistingMenuItem.Tag Is Nothing Then

                        oExistingContextMenuItem = TryCast(oExistingMenuItem.Tag, ActContextMenuItem)
                        If Not oExistingContextMenuItem Is Nothing Then

                            If Me._relative_index >= 0 Then
                                If oExistingContextMenuItem.Relative_Index < Me._relative_index Then
                                    insert_index = index + 1
                                ElseIf insert_index < 0 Then
                                    If oExistingContextMenuItem.Relative_Index > Me._relative_index Then
                                        insert_index = index
                                    End If
                                End If
                            End If

                            ' Compares the wrapper Text and Tag strings, not the MenuItem
                            ' properties. Equal Text with a different Tag counts as a different
                            ' entry.
                            If String.Equals(Me.Text, oExistingContextMenuItem.Text) And String.Equals(Me.Tag, oExistingContextMenuItem.Tag) Then
                                bIsThere = True
                                ' Adopts the existing item so the WithEvents relays attach to it.
                                ' Index and image are not reapplied to that item.
                                Me._MenuItem = oExistingMenuItem
                                Exit For
                            End If
                        End If
                    End If
                Next


                If Not bIsThere Then

                    '[--- Create and Add new MenuItem
                    Me._MenuItem = New MenuItem(Me._sText, Me._oMenuHandler)
                    ' Storing the wrapper in Tag is what lets later scans recognise this entry and
                    ' read its Relative_Index, Text and Tag.
                    Me._MenuItem.Tag = Me
                    ' The item is appended first; setting Index afterwards moves it to the
                    ' computed position.
                    Me._ContextMenu.MenuItems.Add(Me._MenuItem)

                    '[--- Set Index
                    If insert_index = -1 Then insert_index = Me._index
                    ' Falls back to _index when the relative search found nothing. Example:
                    ' _relative_index -1 and _index 2 gives position 2; if both are -1, the item
                    ' stays last.
                    If insert_index >= 0 Then
                        Me._MenuItem.Index = insert_index
                    End If
                    '---]


                    '[--- Set Image
                    If Not Me._MenuImage Is Nothing Then

                        ' Uses the configured image only if it exists. Example: an icon-only list
                        ' holds one image, so with MenuImage_Index 2 the check 1 > 2 fails and
                        ' image "0" is used.
                        If Me._MenuImage.ImageList.Images.Count > Me._MenuImage_Index Then
                            Me._MenuImage.SetMenuImage(Me._MenuItem, Me._MenuImage_Index.ToString)
                        Else
                            Me._MenuImage.SetMenuImage(Me._MenuItem, "0")
                        End If
                    End If
                    '---]

                End If
                '---]

            Catch ex As Exception
                MsgBox("Fehler bei der Methode createContextMenuItem!" & vbNewLine & vbNewLine & ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.createContextMenuItem()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    Private Sub remove()
        Try
            Me.removeContextMenuItem()
            Me.bIsCreated = False
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.remove()" & vbNewLine & vbNewLine & ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the first entry whose wrapper has equal Text and Tag, which may be an entry another
    ''' wrapper created. _MenuItem keeps referring to the removed item.
    ''' </summary>
    Protected Sub removeContextMenuItem()
        Try

            If Me._ContextMenu Is Nothing Then Exit Sub
            Try
                Dim oItem As MenuItem
                Dim oMenuItem As ActContextMenuItem

                For Each oItem In Me._ContextMenu.MenuItems

                    If Not oItem.Tag Is Nothing Then

                        oMenuItem = TryCast(oItem.Tag, ActContextMenuItem)
                        If Not oMenuItem Is Nothing Then
                            If String.Equals(Me.Text, oMenuItem.Text) And String.Equals(Me.Tag, oMenuItem.Tag) Then
                                ' Leaving immediately after Remove means the loop never advances
                                ' over the changed collection, and only one matching entry is
                                ' removed per call.
                                Me._ContextMenu.MenuItems.Remove(oItem)
                                Exit Sub
                            End If
                        End If

                    End If
                Next


            Catch ex As Exception
                MsgBox("Fehler bei der Methode createContextMenuItem!" & vbNewLine & vbNewLine & ex.Message)
            End Try
        Catch ex As Exception
            MsgBox("Fehler in ActContextMenuItem.removeContextMenuItem()" & vbNewLine & vbNewLine & ex.ToString)
        End Try

    End Sub

#End Region

End Class
End Namespace
