' Manages one plugin entry in a context menu of the host application, tied to one host view (View)
' and, optionally, to one tab page in that view (TabPageName). activate and deactivate set a flag
' and then call checkMenuItem, and a host CurrentViewChanged event calls it again. checkMenuItem
' acts only while the host shows View. It finds the menu through getMenuControls, which reads
' named members by reflection, and then adds or removes the item. Items are identified by Text
' plus Tag, so several instances can share one menu and keep their order through Relative_Index.
' Menu and item events are passed on as this class's own events only while activated.
Option Explicit On
Option Strict On
Imports Act.UI
Imports Act.UI.Activities
Imports Act.UI.CalendarViews
Imports Act.UI.Notes
Imports Act.UI.History
Imports Act.UI.Opportunities
Imports Act.UI.Widgets

Namespace MenuItems
	Public Class ActContextMenuItem
		Implements IHasErrorManager

		''' <summary>
		''' The three context menu events are raised from the _ContextMenu handlers below, and only
		''' while IsActivated is True.
		''' </summary>
		Public Event ContextMenu_Collapse(ByVal sender As Object, ByVal e As EventArgs)
		Public Event ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs)
		Public Event ContextMenu_Disposed(ByVal sender As Object, ByVal e As EventArgs)

		''' <summary>
		''' Declared WithEvents so that the host's CurrentViewChanged event reaches
		''' oActApp_CurrentViewChanged and checks the item again.
		''' </summary>
		Private WithEvents oActApp As Act.UI.ActApplication

		''' <summary>
		''' The menu item events are passed on from the _MenuItem handlers only while activated.
		''' Click is raised in addition to MenuHandler, which is attached to the item when it is
		''' built.
		''' </summary>
		Public Event MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
		Public Event MenuItem_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
		Public Event MenuItem_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
		Public Event MenuItem_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
		Public Event MenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs)
		Public Event MenuItem_Select(ByVal sender As Object, ByVal e As System.EventArgs)

		Public Const GET_SELECTED_ACTIVITIES As String = "GetSelectedActivities"
		
		''' <summary>
		''' Created in the constructor. getMenuControls records lookup failures here, and activate
		''' and deactivate clear them again.
		''' </summary>
		Private oErrorManager As IErrorManager
		Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
			Get
				Return Me.oErrorManager
			End Get
		End Property

		''' <summary>
		''' Assigned in createContextMenuItem, either to a new item or to an existing item with the
		''' same Text and Tag. Because the field is WithEvents, assigning it moves the Handles
		''' bindings to that item.
		''' </summary>
		Private WithEvents _MenuItem As System.Windows.Forms.MenuItem
		Public ReadOnly Property MenuItem() As System.Windows.Forms.MenuItem
			Get
				Return Me._MenuItem
			End Get
		End Property

		''' <summary>
		''' Set by setContextMenu, by setMenuControls or by getMenuControls. Once it is not Nothing,
		''' checkMenuItem skips the reflection lookup.
		''' </summary>
		Private WithEvents _ContextMenu As System.Windows.Forms.ContextMenu
		Public ReadOnly Property ContextMenu() As System.Windows.Forms.ContextMenu
			Get
				Return Me._ContextMenu
			End Get
		End Property

		''' <summary>
		''' getMenuControls overwrites this field whenever it finds a menu. For calendar and detail
		''' views it is left Nothing, because no grid is looked up there.
		''' </summary>
		Private _Grid As System.Windows.Forms.Control
		Public ReadOnly Property Grid() As System.Windows.Forms.Control
			Get
				Return Me._Grid
			End Get
		End Property


		''' <summary>
		''' Holds the object read from the matching tab's "GridTabPage" member, not the tab page
		''' control itself.
		''' </summary>
		Private _TabPage As Object
		Public ReadOnly Property TabPage() As Object
			Get
				Return Me._TabPage
			End Get
		End Property

		''' <summary>
		''' getMenuControls tries one "striker" object against all three striker types, so only the
		''' field whose type matches gets a value and the other two become Nothing.
		''' </summary>
		Private _HistoryStriker As HistoryTabStriker
		Public ReadOnly Property HistoryStriker() As HistoryTabStriker
			Get
				Return Me._HistoryStriker
			End Get
		End Property

		Private _NotesStriker As NotesTabStriker
		Public ReadOnly Property NotesStriker() As NotesTabStriker
			Get
				Return Me._NotesStriker
			End Get
		End Property

		Private _OpportunityStriker As OpportunityTabStriker
		Public ReadOnly Property OpportunityStriker() As OpportunityTabStriker
			Get
				Return Me._OpportunityStriker
			End Get
		End Property

        'ACT Bug 59533
        Private _CalendarUI As CalendarViewUIElement
        ''' <summary>
        ''' Set only when a calendar context menu was actually found through this element.
        ''' </summary>
        Public ReadOnly Property CalendarUI() As CalendarViewUIElement
            Get
                Return Me._CalendarUI
            End Get
        End Property
         
        ''' <summary>
        ''' The host view this item belongs to. checkMenuItem and getMenuControls do nothing unless
        ''' getCurrentActView returns this value.
        ''' </summary>
        Private _oView	As ActGlobal.ActView
		Public Property View() As ActGlobal.ActView
			Get
				Return Me._oView
			End Get
			Set(ByVal value As ActGlobal.ActView)
				Me._oView = value
			End Set
		End Property

        ''' <summary>
        ''' An empty value means the menu sits on the view itself. Any other value is compared with
        ''' the Name of each tab page in the view's tab control.
        ''' </summary>
        Private _sTabPageName As String = String.Empty
		Public Property TabPageName() As String
			Get
				Return Me._sTabPageName
			End Get
			Set(ByVal value As String)
				Me._sTabPageName = value
			End Set
		End Property

		''' <summary>
		''' Text and Tag together are the key used to find an existing item. Two instances with
		''' equal Text and Tag therefore share one menu item.
		''' </summary>
		Private _sText As String
		Public Property Text() As String
			Get
				Return Me._sText
			End Get
			Set(ByVal value As String)
				Me._sText = value
			End Set
		End Property

		Private _sTag As String
		Public Property Tag() As String
			Get
				Return Me._sTag
			End Get
			Set(ByVal value As String)
				Me._sTag = value
			End Set
		End Property

		''' <summary>
		''' Passed to the MenuItem constructor, so it runs on each click of an item built by this
		''' instance.
		''' </summary>
		Private _oMenuHandler As EventHandler
		Public Property MenuHandler() As EventHandler
			Get
				Return Me._oMenuHandler
			End Get
			Set(ByVal value As EventHandler)
				Me._oMenuHandler = value
			End Set
		End Property

		''' <summary>
		''' An absolute position, used only when the Relative_Index scan found no slot. At -1 the
		''' new item stays where Add put it, at the end.
		''' </summary>
		Private _index As Integer = -1
		Public Property Index() As Integer
			Get
				Return Me._index
			End Get
			Set(ByVal value As Integer)
				Me._index = value
			End Set
		End Property

		''' <summary>
		''' The ordering key among entries whose Tag is an ActContextMenuItem. At -1 relative
		''' placement is skipped.
		''' </summary>
		Private _relative_index As Integer = -1
		Public Property Relative_Index() As Integer
			Get
				Return Me._relative_index
			End Get
			Set(ByVal value As Integer)
				Me._relative_index = value
			End Set
		End Property

		''' <summary>
		''' If no image is set but Icon is, createContextMenuItem builds one here holding a single
		''' image list entry.
		''' </summary>
		Private _MenuImage As Act.Shared.Windows.Forms.MenuImage = Nothing
		Public Property MenuImage() As Act.Shared.Windows.Forms.MenuImage
			Get
				Return Me._MenuImage
			End Get
			Set(ByVal value As Act.Shared.Windows.Forms.MenuImage)
				Me._MenuImage = value
			End Set
		End Property

		''' <summary>
		''' Used as the image key only while it is smaller than the image count. Otherwise "0" is
		''' used: with one image and index 2, the key is "0".
		''' </summary>
		Private _MenuImage_Index As Integer = 0
		Public Property MenuImage_Index() As Integer
			Get
				Return Me._MenuImage_Index
			End Get
			Set(ByVal value As Integer)
				Me._MenuImage_Index = value
			End Set
		End Property

		Private _oIcon As System.Drawing.Icon = Nothing
		Public Property Icon() As System.Drawing.Icon
			Get
				Return Me._oIcon
			End Get
			Set(ByVal value As System.Drawing.Icon)
				Me._oIcon = value
			End Set
		End Property

		''' <summary>
		''' Decides whether checkMenuItem adds or removes the item, and whether events are passed
		''' on.
		''' </summary>
		Private _bActivated As Boolean = False
		Public ReadOnly Property IsActivated() As Boolean
			Get
				Return Me._bActivated
			End Get
		End Property

		''' <summary>
		''' Starts as True, so a first deactivate still runs remove. Removal looks the item up by
		''' Text and Tag, so it does nothing if the item is absent.
		''' </summary>
		Private bIsCreated As Boolean = True
		''' <summary>
		''' The inner Try discards any failure while building the error manager. In that case
		''' oErrorManager stays Nothing.
		''' </summary>
		Public Sub New(ByRef actApp as Act.UI.ActApplication)
			Try
				Me.oActApp = actApp

				Try
					If Me.oErrorManager Is Nothing Then
						Me.oErrorManager = New ErrorManager("Class: " & Me.GetType.FullName)
					End If
				Catch ex As Exception
				End Try

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try

		End Sub

		Public Sub activate()
			' The flag must be set before checkMenuItem, which reads it to choose create. Any
			' lookup error is then cleared, so a missing menu is not reported here; the next view
			' change tries again.
			Try
				Me._bActivated = True

				Me.ErrorManager.ClearError()
				Me.checkMenuItem()
				If Me.ErrorManager.HasAnError Then
					Me.ErrorManager.ClearError()
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Public Sub deactivate()
			' Clearing the flag first makes checkMenuItem take the remove branch, if the host
			' currently shows View.
			Try
				Me._bActivated = False

				Me.ErrorManager.ClearError()
				Me.checkMenuItem()
				If Me.ErrorManager.HasAnError Then
					Me.ErrorManager.ClearError()
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub oActApp_CurrentViewChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentViewChanged
			Try
				' Runs on every view switch. If the new view is not View, nothing changes, so an
				' existing item is not removed when the user leaves its view.
				Me.checkMenuItem()

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub _ContextMenu_Collapse(ByVal sender As Object, ByVal e As EventArgs) Handles _ContextMenu.Collapse
			Try
				' This and each forwarding handler below share one pattern. They raise their event
				' only while activated, and a subscriber exception is shown in a message box
				' instead of reaching the menu code.
				If Me._bActivated Then
					RaiseEvent ContextMenu_Collapse(sender, e)
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub _ContextMenu_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles _ContextMenu.Disposed
			Try
				If Me._bActivated Then
					RaiseEvent ContextMenu_Disposed(sender, e)
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub _ContextMenu_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles _ContextMenu.Popup
			Try
				If Me._bActivated Then
					RaiseEvent ContextMenu_Popup(sender, e)
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub _MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MenuItem.Click
			Try
				If Me._bActivated Then
					RaiseEvent MenuItem_Click(sender, e)
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub _MenuItem_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MenuItem.Disposed
			Try
				If Me._bActivated Then
					RaiseEvent MenuItem_Disposed(sender, e)
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub _MenuItem_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles _MenuItem.DrawItem
			Try
				If Me._bActivated Then
					RaiseEvent MenuItem_DrawItem(sender, e)
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub _MenuItem_MeasureItem(ByVal sender As Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles _MenuItem.MeasureItem
			Try
				If Me._bActivated Then
					RaiseEvent MenuItem_MeasureItem(sender, e)
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub _MenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MenuItem.Popup
			Try
				If Me._bActivated Then
					RaiseEvent MenuItem_Popup(sender, e)
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub _MenuItem_Select(ByVal sender As Object, ByVal e As System.EventArgs) Handles _MenuItem.Select
			Try
				If Me._bActivated Then
					RaiseEvent MenuItem_Select(sender, e)
				End If

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Public Sub setContextMenu(ByVal oContextMenu As System.Windows.Forms.ContextMenu)
			Try
				' Presetting the menu lets checkMenuItem skip reflection. Grid and the strikers
				' stay unchanged.
				Me._ContextMenu = oContextMenu

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		''' <summary>
		''' setzt die benötigten ACT-Steuerelemente
		''' </summary>
		''' <param name="oContextMenu">ContextMenu des Tabs</param>
		''' <param name="oGrid">Grid des Tabs</param>
		''' <param name="oTabPage">TabPage des Tabs</param>
		''' <param name="oHistoryStriker">HistoryStriker des Tabs</param>
		''' <param name="oNotesStriker">NotesStriker des Tabs</param>
		''' <param name="oOpportunityStriker">OpportunityStriker des Tabs</param>
		''' <remarks></remarks>
        Public Sub setMenuControls(ByVal oContextMenu As System.Windows.Forms.ContextMenu, ByVal oGrid As System.Windows.Forms.Control, ByVal oTabPage As Object, ByVal oHistoryStriker As HistoryTabStriker, ByVal oNotesStriker As NotesTabStriker, ByVal oOpportunityStriker As OpportunityTabStriker)
			Try
				' Every field is replaced as given, Nothing included. The next checkMenuItem then
				' uses this menu directly.
				Me._ContextMenu = oContextMenu
				Me._Grid = oGrid
				Me._TabPage = oTabPage

				Me._HistoryStriker = oHistoryStriker
				Me._NotesStriker = oNotesStriker
				Me._OpportunityStriker = oOpportunityStriker
            Catch ex As System.Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		''' <summary>
		''' Prüft, ob das eigene Kontextmenüe nur erstellt werden kann oder entfernt warden muss.
		''' </summary>
		''' <remarks></remarks>
		Public Sub checkMenuItem()
			Try
                ' Acts only while the host shows View. The menu is looked up lazily. If it is
                ' still Nothing after getMenuControls, the method returns, leaving the error that
                ' getMenuControls recorded.
                If ActGlobal.getCurrentActView(Me.oActApp) = Me._oView Then
                    If Me._ContextMenu Is Nothing Then
                        'prüfen, ob das ContextMenu vielleicht schon gesetzt wurde ... (vermutlich Bug in der ACT-Version 14.2.4)
                        Me.getMenuControls()

                        If Me._ContextMenu Is Nothing Then
                            Exit Sub
                        End If
                    End If

                    ' Adds the item while activated. Otherwise it removes the item, but only if
                    ' bIsCreated says the item may exist.
                    If Me._bActivated = True Then
                        Me.create()
                    Else
                        If Me.bIsCreated = True Then
                            Me.remove()
                        End If
                    End If
                End If
			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		''' <summary>
		''' Ermittelt die benötigten ACT-Steuerelemente
		''' </summary>
		''' <remarks>
		''' Die ACT-Steuerelemente Context Menu, Grid, Tabpage und Striker 
		''' sind in der Methode getMenuControls zu ermitteln.
		''' 
		''' Wichtig! 14.09.2016
		''' Die vorhandene History ist nur im nativen ACT History - Tab vorhanden, das Anfügen an die History wird jedoch auch im neuen Opportunity Tab ermöglicht, 
        ''' sodass der History Tab Striker auch dort zur Verfügung stehen muss
        ''' 14.10.2019
        ''' Verminderung der Auslastung indem unnötige Zugriffe vermieden werden - Performance
        ''' Anpassung Code für alle Kontextmenü fähigen Tabs
        ''' </remarks>
        Private Sub getMenuControls()
			' The menu and grid are collected in locals and stored only at the end, once a menu
			' was found. A failed lookup therefore leaves _ContextMenu and _Grid unchanged.
			Dim oContextMenu As System.Windows.Forms.ContextMenu = Nothing
            
			Dim oGrid As System.Windows.Forms.Control = Nothing
			Dim oTabPage As System.Windows.Forms.Control = Nothing

			Try
                ' Repeats the view check, so the method makes no change if it is called while
                ' another view is shown.
                If ActGlobal.getCurrentActView(Me.oActApp) = Me._oView Then
                    Dim oViewControl As System.Windows.Forms.Control = ActGlobal.getCurrentViewControl(Me.oActApp)
                    If oViewControl Is Nothing Then
                        Me.ErrorManager.SetError("Current View Control wurde nicht gefunden!")
                        Exit Sub
                    End If

                    ' Chooses between a menu on the view itself and one on a named tab page.
                    If Me._sTabPageName = String.Empty Then
                        'Context-Menü direkt auf der View?

                        Select Case Me._oView

                            Case ActGlobal.ActView.CalendarView
                                'Bug 59533
                                Dim oCalUI As CalendarViewUIElement = TryCast(Reflect.GetObject(oViewControl, "calUI", False), CalendarViewUIElement)
                                If Not oCalUI Is Nothing Then
                                    oContextMenu = TryCast(Reflect.GetObject(oCalUI, "CalContextMenu", False), System.Windows.Forms.ContextMenu)
                                End If
                                If Not oContextMenu Is Nothing Then
                                    Me._CalendarUI = oCalUI
                                End If
                            Case ActGlobal.ActView.ContactDetailView, ActGlobal.ActView.GroupDetailView, ActGlobal.ActView.CompanyDetailView, ActGlobal.ActView.OpportunityDetailView
                                ' For the four detail views the menu belongs to the "PanelDetail"
                                ' control; no grid is looked up.
                                Dim oPanelDetailc As System.Windows.Forms.Control = TryCast(Reflect.GetObject(oViewControl, "PanelDetail", False), System.Windows.Forms.Control)
                                If Not oPanelDetailc Is Nothing Then
                                    oContextMenu = oPanelDetailc.ContextMenu
                                End If

                            Case Else
                                'weder bei der Contact/Company/Group/Opportunity Detail View noch bei der Calendar View ...
                                oGrid = TryCast(Reflect.GetObject(oViewControl, "grid", False), System.Windows.Forms.Control)
                                If oGrid Is Nothing Then
                                    oGrid = ActGlobal.getContextMenuControl(oViewControl)
                                End If

                                If Not oGrid Is Nothing Then
                                    oContextMenu = oGrid.ContextMenu
                                End If

                        End Select

                    Else

                        'Context-Menü auf einem TabPage!
                        Dim oTabControl As TabControl = ActGlobal.getTabControl(oViewControl)
                        ' Without a tab control no tab can match, so the error is recorded and the
                        ' fields stay unchanged.
                        If oTabControl Is Nothing Then
                            Me.ErrorManager.SetError("Current Tab Control wurde nicht gefunden!")
                            Exit Sub
                        End If

                        ' Only the first tab page whose Name equals TabPageName is used. If none
                        ' matches, oContextMenu stays Nothing and the error below is recorded.
                        For Each oTabPage In oTabControl.TabPages

                            If oTabPage.Name = Me._sTabPageName Then
                                ' Unlike the menu and grid, the tab page object and the strikers
                                ' are stored at once, even if no menu is found afterwards.
                                Me._TabPage = Reflect.GetObject(oTabPage, "GridTabPage", False)
                                Dim oStriker As Object = Reflect.GetObject(Me._TabPage, "striker", False)
                                Me._HistoryStriker = TryCast(oStriker, HistoryTabStriker)
                                Me._NotesStriker = TryCast(oStriker, NotesTabStriker)
                                Me._OpportunityStriker = TryCast(oStriker, OpportunityTabStriker)

                                ' Reads "theGrid" from the tab page object first, then falls back
                                ' to searching the tab page control.
                                oGrid = TryCast(Reflect.GetObject(Me._TabPage, "theGrid", False), System.Windows.Forms.Control)
                                If oGrid Is Nothing Then
                                    oGrid = ActGlobal.getContextMenuControl(oTabPage)
                                End If
                                If Not oGrid Is Nothing Then
                                    oContextMenu = oGrid.ContextMenu
                                End If

                                Exit For
                            End If
                        Next
                    End If

					' Records the failure and returns before any field is overwritten.
					If oContextMenu Is Nothing Then
						Me.ErrorManager.SetError("Current Context Menu wurde nicht gefunden!")
						Exit Sub
					End If

					' Stores the result. _Grid is set to Nothing for calendar and detail views.
					Me._ContextMenu = oContextMenu
					Me._Grid = oGrid

				End If

			Catch ex As System.Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub create()
			Try
				Me.createContextMenuItem()

				' Set even when createContextMenuItem returns early or its inner Catch handles an
				' error.
				Me.bIsCreated = True

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub createContextMenuItem()
			Try
				Dim iNewIndex As Integer = -1

				Try
					If Me._ContextMenu Is Nothing Then
						Exit Sub
					End If

					' The image list is built once from Icon and reused on later creates.
					If Me._MenuImage Is Nothing AndAlso Not Me._oIcon Is Nothing Then
						'MenuItem-Image hinzufügen
						Me._MenuImage = New Act.Shared.Windows.Forms.MenuImage
						Me._MenuImage.ImageList = New System.Windows.Forms.ImageList
						Me._MenuImage.ImageList.Images.Add(Me._oIcon)
					End If

					Dim bExists As Boolean = False
					' One pass over the menu finds either an existing item with the same key or an
					' insertion slot. Only entries whose Tag is an ActContextMenuItem count, but
					' every entry advances iIndex.
					For iIndex As Integer = 0 To Me._ContextMenu.MenuItems.Count - 1
						Dim oMenuItem As System.Windows.Forms.MenuItem = Me._ContextMenu.MenuItems.Item(iIndex)
						If Not oMenuItem.Tag Is Nothing Then
							Dim oActMenuItem As ActContextMenuItem = TryCast(oMenuItem.Tag, ActContextMenuItem)
							If Not oActMenuItem Is Nothing Then

								' A lower sibling moves the slot to just after it, and the first
								' higher sibling sets the slot only if none is set yet. With
								' siblings 1 and 3 at positions 0 and 1 and own value 2, the slot
								' becomes 1. With equal values nothing changes.
								If Me._relative_index >= 0 Then
									If oActMenuItem.Relative_Index < Me._relative_index Then
										iNewIndex = iIndex + 1
									Else
										If iNewIndex < 0 Then
											If oActMenuItem.Relative_Index > Me._relative_index Then
												iNewIndex = iIndex
											End If
										End If
									End If
								End If

								' String.Equals treats two Nothing values as equal, so instances
								' with no Text or Tag match each other. A match ends the scan and
								' the computed slot is not used.
								If String.Equals(Me.Text, oActMenuItem.Text) And String.Equals(Me.Tag, oActMenuItem.Tag) Then
									bExists = True
									Me._MenuItem = oMenuItem
									Exit For
								End If
							End If
						End If
					Next

					If bExists = False Then
						Me._MenuItem = New System.Windows.Forms.MenuItem(Me._sText, Me._oMenuHandler)
						' Storing Me as Tag lets other instances find and order this item in their
						' own scans.
						Me._MenuItem.Tag = Me
						' Add appends the item, and setting Index then moves it. The slot was
						' computed from the menu before this Add.
						Me._ContextMenu.MenuItems.Add(Me._MenuItem)
						' Falls back to the absolute Index only when the relative scan set no
						' slot.
						If iNewIndex = -1 Then
							iNewIndex = Me._index
						End If
						If iNewIndex >= 0 Then
							Me._MenuItem.Index = iNewIndex
						End If

						If Not Me._MenuImage Is Nothing Then
							' Keeps the image key within the list. An index past the last image
							' falls back to key "0".
							If Me._MenuImage.ImageList.Images.Count > Me._MenuImage_Index Then
								Me._MenuImage.SetMenuImage(Me._MenuItem, Me._MenuImage_Index.ToString())
							Else
								Me._MenuImage.SetMenuImage(Me._MenuItem, "0")
							End If

						End If

					End If

				Catch ex As Exception
					' This inner handler shows its own message box, so errors from the steps above
					' do not reach MSGlobal.ErrorMsgBox.
					MsgBox("Fehler bei der Methode createContextMenuItem!" & vbNewLine & vbNewLine & ex.Message)
				End Try
			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Private Sub remove()
			Try
				Me.removeContextMenuItem()

				' Marks the item as removed, so a later deactivate skips remove.
				Me.bIsCreated = False

			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

		Protected Sub removeContextMenuItem()
			Try
				Try
					If Me._ContextMenu Is Nothing Then
						Exit Sub
					End If

					' Removes the first item whose Tag has the same Text and Tag, even if another
					' instance built it. Exit For follows Remove at once, so enumeration does not
					' continue over the changed collection.
					For Each oMenuItem As System.Windows.Forms.MenuItem In Me._ContextMenu.MenuItems
						If Not oMenuItem.Tag Is Nothing Then
							Dim oActMenuItem As ActContextMenuItem = TryCast(oMenuItem.Tag, ActContextMenuItem)
							If Not oActMenuItem Is Nothing Then
								If String.Equals(Me.Text, oActMenuItem.Text) And String.Equals(Me.Tag, oActMenuItem.Tag) Then
									Me._ContextMenu.MenuItems.Remove(oMenuItem)
									Exit For
								End If
							End If
						End If
					Next


				Catch ex As Exception
					' Errors in the lookup and removal are shown here and do not reach the outer
					' handler.
					MsgBox("Fehler bei der Methode createContextMenuItem!" & vbNewLine & vbNewLine & ex.Message)
				End Try
			Catch ex As Exception
				MSGlobal.ErrorMsgBox(ex)
			End Try
		End Sub

	End Class
End Namespace
