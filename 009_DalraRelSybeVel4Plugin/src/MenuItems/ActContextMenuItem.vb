' Keeps one entry in the context menu of one chosen Act view present or absent. activate and
' deactivate set a flag and call checkMenuItem. The same check also runs on every
' CurrentViewChanged event from the application. checkMenuItem does nothing unless the current
' view equals View; otherwise it finds that view's control and context menu, then adds or removes
' the entry. Entries are matched only by their text. Text, MenuHandler, Icon and Index are read
' when the item is built, so set them before activate. Failures show in message boxes and are not
' rethrown.
Imports System
Imports System.Web.Mail
Imports System.Windows.Forms
Imports Act.UI
Imports System.Data.OleDb
imports System.Drawing

Imports Act.Shared.Config
Imports Act.Shared.Windows.Forms

Namespace MenuItems


    Public Class ActContextMenuItem
        Implements IHasErrorManager

        ''' <summary>
        ''' Declared WithEvents so the application's CurrentViewChanged event reaches
        ''' oActApp_CurrentViewChanged; assigned once in the constructor.
        ''' </summary>
        Private WithEvents oActApp As ActApplication
        Private oErrorManager As IErrorManager
        Private _oView As ActGlobal.ActView
        Private _sText As String
        Private _oMenuHandler As System.EventHandler
        ''' <summary>
        ''' Passed to the new item's Index only after the item is appended, so it repositions the
        ''' entry within the menu's existing items.
        ''' </summary>
        Private _lIndex As Integer = -1
        Private _oIcon As Icon = Nothing
        Private _bActivated As Boolean = False
        ''' <summary>
        ''' Starts True, so a deactivate on the matching view always tries a removal. If no item has
        ''' the text, the removal loop finds no match and changes nothing.
        ''' </summary>
        Private bIsCreated As Boolean = True

#Region "Properties"
        Public Property View() As ActGlobal.ActView
            Get
                Return _oView
            End Get
            Set(ByVal Value As ActGlobal.ActView)
                _oView = Value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return _sText
            End Get
            Set(ByVal Value As String)
                _sText = Value
            End Set
        End Property

        Public Property MenuHandler() As System.EventHandler
            Get
                Return _oMenuHandler
            End Get
            Set(ByVal Value As System.EventHandler)
                _oMenuHandler = Value
            End Set
        End Property

        Public Property Index() As Integer
            Get
                Return _lIndex
            End Get
            Set(ByVal Value As Integer)
                _lIndex = Value
            End Set
        End Property

        Public Property Icon() As Icon
            Get
                Return _oIcon
            End Get
            Set(ByVal Value As Icon)
                _oIcon = Value
            End Set
        End Property

        ''' <summary>
        ''' Reflects only the last activate or deactivate call, not whether the entry is in a menu
        ''' right now, since nothing happens while another view is current.
        ''' </summary>
        Public ReadOnly Property IsActivated() As Boolean
            Get
                Return _bActivated
            End Get
        End Property

        Public ReadOnly Property ErrorManager() As Act.Shared.Config.IErrorManager Implements Act.Shared.Config.IHasErrorManager.ErrorManager
            Get
                Return oErrorManager
            End Get
        End Property
#End Region

        Public Sub New(ByRef actApp As ActApplication)
            MyBase.New()

            Try
                oActApp = actApp

                Try
                    If (oErrorManager Is Nothing) Then
                        ' Uses the runtime type's full name, so a subclass gets an error manager
                        ' labelled with its own class.
                        oErrorManager = New DalraRel.SybeVel4.Plugin.ErrorManager("Class: " & Me.GetType.FullName)
                    End If

                Catch ex As Exception
                    ' do nothing
                End Try

            Catch ex As Exception
                MsgBox("Fehler in ActContextMenuItem.New()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

        Public Sub activate()
            Try
                _bActivated = True
                ' Sets the flag first because checkMenuItem reads _bActivated to choose between
                ' create and remove.
                checkMenuItem()

                ' checkMenuItem reports a missing control or menu through SetError rather than an
                ' exception. It is shown here and cleared so the next call starts without a stale
                ' error.
                If ErrorManager.HasAnError Then
                    MsgBox(ErrorManager.ErrorMessage)
                    ErrorManager.ClearError()
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActContextMenuItem.activate()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

        Public Sub deactivate()
            Try
                _bActivated = False
                checkMenuItem()

                ' Same reporting as in activate: show the recorded error once, then clear it.
                If ErrorManager.HasAnError Then
                    MsgBox(ErrorManager.ErrorMessage)
                    ErrorManager.ClearError()
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActContextMenuItem.deactivate()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Fires on every view switch. Leaving the target view does not remove the entry; returning
        ''' to it reapplies the current activated state.
        ''' </summary>
        Private Sub oActApp_CurrentViewChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oActApp.CurrentViewChanged
            Try
                checkMenuItem()

            Catch ex As Exception
                MsgBox("Fehler in ActContextMenuItem.oActApp_CurrentViewChanged()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

        Private Sub checkMenuItem()
            Try
                Dim oContextMenu As System.Windows.Forms.ContextMenu
                Dim oViewControl As System.Windows.Forms.Control

                ' Any other current view makes the whole check a no-op, including no error.
                If (ActGlobal.getCurrentActView(oActApp) = _oView) Then
                    oViewControl = ActGlobal.getCurrentViewControl(oActApp)

                    If (oViewControl Is Nothing) Then
                        ErrorManager.SetError("Current View Control wurde nicht gefunden!")
                        Exit Sub
                    End If

                    oContextMenu = ActGlobal.getContextMenu(oViewControl)
                    If (oContextMenu Is Nothing) Then
                        ' A missing context menu is reported with the same text as a missing view
                        ' control.
                        ErrorManager.SetError("Current View Control wurde nicht gefunden!")
                        Exit Sub
                    End If

                    If (_bActivated = True) Then
                        create(oContextMenu)
                    Else
                        If bIsCreated = True Then
                            remove(oContextMenu)
                        End If
                    End If
                End If
            Catch ex As Exception
                MsgBox("Fehler in ActContextMenuItem.checkMenuItem()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

        Private Sub create(ByVal oContextMenu As System.Windows.Forms.ContextMenu)
            Try
                ' Passes the values held in the fields at this moment, so later property changes
                ' do not affect an item already added.
                createContextMenuItem(oContextMenu, _sText, _oMenuHandler, _oIcon, _lIndex)
                bIsCreated = True
            Catch ex As Exception
                MsgBox("Fehler in ActContextMenuItem.create()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

        Protected Sub createContextMenuItem( _
            ByVal oContextMenu As System.Windows.Forms.ContextMenu, _
            ByVal sText As String, _
            ByVal oMenuHandler As System.EventHandler, _
            ByVal oIcon As Icon, _
            ByVal lIndex As Integer)

            Try
                Try
                    Dim bFound As Boolean
                    Dim oNewMenuItem As System.Windows.Forms.MenuItem

                    ' The icon becomes the only image of a new ImageList, and the "0" passed to
                    ' SetMenuImage later refers to that image. A new MenuImage and list are built
                    ' on every call, even when no item is added.
                    Dim oMenuImage As MenuImage = New MenuImage
                    oMenuImage.ImageList = New ImageList
                    oMenuImage.ImageList.Images.Add(oIcon)

                    bFound = False
                    oNewMenuItem = New System.Windows.Forms.MenuItem(sText, oMenuHandler)

                    ' Compares by text, so repeated activations or view changes never add a second
                    ' copy. Any existing item with the same caption also prevents adding, and then
                    ' no icon is set.
                    For Each oMenuItem As System.Windows.Forms.MenuItem In oContextMenu.MenuItems
                        If oMenuItem.Text = oNewMenuItem.Text Then
                            bFound = True
                            Exit For
                        End If
                    Next

                    If bFound = False Then
                        oContextMenu.MenuItems.Add(oNewMenuItem)
                        ' Set after Add, because Index positions the item within the parent
                        ' collection it now belongs to.
                        oNewMenuItem.Index = lIndex

                        oMenuImage.SetMenuImage(oNewMenuItem, "0")
                    End If

                Catch e As Exception
                    MsgBox("Fehler bei der Methode createContextMenuItem!" & vbCrLf & vbCrLf & e.Message)
                End Try
            Catch ex As Exception
                MsgBox("Fehler in ActContextMenuItem.createContextMenuItem()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

        Private Sub remove(ByVal oContextMenu As System.Windows.Forms.ContextMenu)
            Try
                removeContextMenuItem(oContextMenu, _sText)
                ' Cleared even when no item matched, since removeContextMenuItem reports nothing
                ' about whether it removed anything.
                bIsCreated = False
            Catch ex As Exception
                MsgBox("Fehler in ActContextMenuItem.remove()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub

        Protected Sub removeContextMenuItem( _
            ByVal oContextMenu As System.Windows.Forms.ContextMenu, _
            ByVal sText As String)

            Try
                Try
                    ' Removes only the first item with that caption. Exit For right after Remove
                    ' avoids continuing to enumerate a collection that has just changed.
                    For Each oMenuItem As System.Windows.Forms.MenuItem In oContextMenu.MenuItems
                        If oMenuItem.Text = sText Then
                            oContextMenu.MenuItems.Remove(oMenuItem)
                            Exit For
                        End If
                    Next
                Catch e As Exception
                    MsgBox("Fehler bei der Methode createContextMenuItem!" & vbCrLf & vbCrLf & e.Message)
                End Try
            Catch ex As Exception
                MsgBox("Fehler in ActContextMenuItem.removeContextMenuItem()" & vbCrLf & vbCrLf & ex.ToString)
            End Try
        End Sub
    End Class


End Namespace
