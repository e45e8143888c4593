' Keeps AutoData controls in four registries, one each for the contact, group, company and
' opportunity regions, and lets callers trigger a control by name by clicking its button.
' addAutoDataControl files each control under its region and name. InvokeAutoData picks the
' registry that matches the current detail view and clicks the named control's button, reporting
' failures through the error manager rather than throwing. Loading a detail-view layout empties
' that view's registry, and logoff empties all four and resets the active menu state, so controls
' must be registered again after each layout load or login.
Imports System
Imports System.Collections.Generic

Imports Act.UI
Imports Act.UI.Events
Imports Act.UI.Core
Imports Act.UI.Widgets
Imports Act.UI.TaskManagement
Imports Act.UI.DetailViews
Imports Act.UI.SearchViews
Imports Act.UI.LayoutDesigner

Imports Act.UI.Types


Public Class AutoDataManager
    Implements IPlugin, IHasErrorManager

    ''' <summary>
    ''' Each registry is keyed by AutoDataName, so a name is unique only within its region, and the
    ''' same name may exist in several registries at once.
    ''' </summary>
    Private AutoDataContact As Dictionary(Of String, IAutoData)
    Private AutoDataGroup As Dictionary(Of String, IAutoData)
    Private AutoDataCompany As Dictionary(Of String, IAutoData)
    Private AutoDataOpportunity As Dictionary(Of String, IAutoData)

    ''' <summary>
    ''' The active menu item, control and event args are read and written only by outside code
    ''' through the properties below; this class itself just resets them in New and on logoff.
    ''' </summary>
    Private m_oActiveAutoDataMenuItem As MenuItemAutoData
    Private m_oActiveAutoDataMenuControl As System.Windows.Forms.Control
    Private m_oActiveAutoDataMenuEventArgs As System.EventArgs

    ' AddIn
    Private oErrorManager As IErrorManager
    Private oActOpt As DalraRel.SybeVel6.Plugin.SybeVelManager


    ''' <summary>
    ''' WithEvents makes the Handles clauses below attach to whatever object is assigned here, so
    ''' the assignments in New are what connect the logoff and layout events.
    ''' </summary>
    Dim WithEvents oActApp As Global.Act.UI.ActApplication
    Dim WithEvents oActApplicationState As Global.Act.UI.ActApplicationState

    ''' <summary>
    ''' Only a flag: activate and deactivate set it and Activated reports it, and no other shown
    ''' code reads it.
    ''' </summary>
    Private bActivated As Boolean

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ' AddIn
    Public ReadOnly Property Activated() As Boolean
        Get
            Activated = bActivated
        End Get
    End Property

    Public Sub New(ByRef actApp As Global.Act.UI.ActApplication, ByVal actOpt As SybeVelManager)

        ' The application fields are set before the registries are created, so an exception while
        ' reading ApplicationState leaves the four dictionaries unassigned.
        Try

            oActApp = actApp
            oActApplicationState = oActApp.ApplicationState
            oActOpt = actOpt

            Try

                ' In a new instance the field is still Nothing here. The inner Try lets a failing
                ' ErrorManager construction be ignored, so the registries are still created.
                If oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
                End If

            Catch ex As Exception
            End Try

            AutoDataContact = New Dictionary(Of String, IAutoData)
            AutoDataGroup = New Dictionary(Of String, IAutoData)
            AutoDataCompany = New Dictionary(Of String, IAutoData)
            AutoDataOpportunity = New Dictionary(Of String, IAutoData)

            m_oActiveAutoDataMenuItem = Nothing
            m_oActiveAutoDataMenuControl = Nothing
            m_oActiveAutoDataMenuEventArgs = Nothing

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try

    End Sub

    ' AddIn
    Public Sub activate() Implements IPlugin.activate
        Try

            bActivated = True

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub deactivate() Implements IPlugin.deactivate
        Try

            bActivated = False

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Just turns the flag off and back on. Registered controls are not touched.
    ''' </summary>
    Public Sub reactivate() Implements IPlugin.reactivate
        Try

            deactivate()
            activate()

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region "MenuItems for AutoData-Button based on Popup/ContextMenu"

    Public Property ActiveAutoDataMenuItem() As MenuItemAutoData
        Get
            Return m_oActiveAutoDataMenuItem
        End Get
        Set(ByVal value As MenuItemAutoData)
            m_oActiveAutoDataMenuItem = value
        End Set
    End Property
    Public Property ActiveAutoDataControl() As System.Windows.Forms.Control
        Get
            Return m_oActiveAutoDataMenuControl
        End Get
        Set(ByVal value As System.Windows.Forms.Control)
            m_oActiveAutoDataMenuControl = value
        End Set
    End Property
    Public Property ActiveAutoDataEventArgs() As System.EventArgs
        Get
            Return m_oActiveAutoDataMenuEventArgs
        End Get
        Set(ByVal value As System.EventArgs)
            m_oActiveAutoDataMenuEventArgs = value
        End Set
    End Property


    Public Sub addAutoDataControl(ByVal oAutoData As IAutoData)
        Try

            ' A region other than the four listed matches no Case, so the control is dropped
            ' without any message.
            Select Case oAutoData.ActRegion
                Case ActGlobal.ActRegion.Contact
                    ' Removing an existing entry before Add means the last registration wins. For
                    ' example, registering "Mail" twice for Contact leaves one entry, the second.
                    ' A plain Add would throw on the duplicate key.
                    If AutoDataContact.ContainsKey(oAutoData.AutoDataName) Then
                        AutoDataContact.Remove(oAutoData.AutoDataName)
                    End If
                    AutoDataContact.Add(oAutoData.AutoDataName, oAutoData)
                Case ActGlobal.ActRegion.Group
                    If AutoDataGroup.ContainsKey(oAutoData.AutoDataName) Then
                        AutoDataGroup.Remove(oAutoData.AutoDataName)
                    End If
                    AutoDataGroup.Add(oAutoData.AutoDataName, oAutoData)
                Case ActGlobal.ActRegion.Company
                    If AutoDataCompany.ContainsKey(oAutoData.AutoDataName) Then
                        AutoDataCompany.Remove(oAutoData.AutoDataName)
                    End If
                    AutoDataCompany.Add(oAutoData.AutoDataName, oAutoData)
                Case ActGlobal.ActRegion.Opportunity
                    If AutoDataOpportunity.ContainsKey(oAutoData.AutoDataName) Then
                        AutoDataOpportunity.Remove(oAutoData.AutoDataName)
                    End If
                    AutoDataOpportunity.Add(oAutoData.AutoDataName, oAutoData)
            End Select

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Public Sub InvokeAutoData(ByVal name As String)
        Try

            ' Clearing first means that after the call, the error manager holds only the outcome
            ' of this invocation, so callers can check it to learn whether a click happened.
            Me.ErrorManager.ClearError()

            Dim AutoDatas As Dictionary(Of String, IAutoData)
            ' Only the four detail views have a registry. Any other view sets an error and returns
            ' without clicking anything.
            Select Case ActGlobal.getCurrentActView(Me.oActApp)
                Case ActGlobal.ActView.ContactDetailView
                    AutoDatas = AutoDataContact
                Case ActGlobal.ActView.GroupDetailView
                    AutoDatas = AutoDataGroup
                Case ActGlobal.ActView.CompanyDetailView
                    AutoDatas = AutoDataCompany
                Case ActGlobal.ActView.OpportunityDetailView
                    AutoDatas = AutoDataOpportunity
                Case Else
                    Me.ErrorManager.SetError("Fehler in AutoDataManager.InvokeAutoData() - Kann nicht in der """ & ActGlobal.getCurrentActView(Me.oActApp).ToString() & """ ausgeführt werden.")
                    Exit Sub
            End Select

            ' The dictionaries are created in New, so this branch is reached only if construction
            ' failed before they were assigned.
            If AutoDatas Is Nothing Then
                Me.ErrorManager.SetError("Fehler in AutoDataManager.InvokeAutoData() - Keine AutoData-Controls gefunden.")
                Exit Sub
            End If
            ' The dictionaries use the default string comparer, so lookup is case-sensitive:
            ' "mail" does not find a control registered as "Mail".
            If AutoDatas.ContainsKey(name) Then

                Dim oAutoData As IAutoData
                oAutoData = AutoDatas(name)
                If Not oAutoData.Button Is Nothing Then
                    ' PerformClick raises the button's Click handlers synchronously, so the
                    ' AutoData action has run by the time InvokeAutoData returns.
                    oAutoData.Button.PerformClick()
                Else
                    Me.ErrorManager.SetError("Fehler in AutoDataManager.InvokeAutoData() - Button des AutoData-Controls """ & name & """ nicht gefunden.")
                End If
            Else
                Me.ErrorManager.SetError("Fehler in AutoDataManager.InvokeAutoData() - AutoData-Control """ & name & """ nicht gefunden.")
            End If

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    ' --------------------------------------------------------------------------
    ' LayoutChanged
    '  - LayoutLoading
    '  - LayoutLoaded
    'Event cannot be cancelled
    Private Sub oActApplicationState_LayoutChanged(ByVal layoutFileInfo As Global.Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutChanged
        Try

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
    ' LayoutChanging (If the layout is really changed!)
    '  - LayoutChanging
    '  - LayoutUnloading
    Private Sub oActApplicationState_LayoutChanging(ByVal layoutFileInfo As Global.Act.UI.LayoutDesigner.LayoutFileInfo, ByVal cea As System.ComponentModel.CancelEventArgs) Handles oActApplicationState.LayoutChanging
        ' cea.Cancel is never set here, so this handler never blocks a layout change.
        Try

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
    ' LayoutLoaded
    'Event cannot be cancelled
    Private Sub oActApplicationState_LayoutLoaded(ByVal layoutFileInfo As Global.Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutLoaded
        Try

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub
    ' LayoutLoading
    'Event cannot be cancelled
    Private Sub oActApplicationState_LayoutLoading(ByVal layoutFileInfo As Global.Act.UI.LayoutDesigner.LayoutFileInfo) Handles oActApplicationState.LayoutLoading
        Try

            ' Only the registry for the layout type being loaded is emptied, before its controls
            ' can register again for the new layout. Other layout types leave all four registries
            ' untouched.
            Select Case layoutFileInfo.layoutType
                Case LayoutType.ContactDetailView
                    AutoDataContact.Clear()
                Case LayoutType.GroupDetailView
                    AutoDataGroup.Clear()
                Case LayoutType.CompanyDetailView
                    AutoDataCompany.Clear()
                Case LayoutType.OpportunityDetailView
                    AutoDataOpportunity.Clear()
            End Select

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

    Private Sub oActApp_AfterLogoff(ByVal sender As Object, ByVal e As System.EventArgs) Handles oActApp.AfterLogoff
        Try

            ' After logoff no registry entries or menu references survive, so nothing from the
            ' previous session can be invoked.
            AutoDataContact.Clear()
            AutoDataGroup.Clear()
            AutoDataCompany.Clear()
            AutoDataOpportunity.Clear()

            m_oActiveAutoDataMenuItem = Nothing
            m_oActiveAutoDataMenuControl = Nothing
            m_oActiveAutoDataMenuEventArgs = Nothing

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#End Region

End Class
