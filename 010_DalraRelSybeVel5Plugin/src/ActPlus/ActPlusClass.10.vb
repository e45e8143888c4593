' Hooks the plugin into the host application and exposes its error manager. The constructor stores
' the application and manager objects and builds a role manager from the application. It then
' makes sure an error manager exists, creates context-menu items for the group and company list
' views around one shared menu image, creates a database-backed preference manager and finally
' loads default preferences. Failures along the way are either recorded in the error manager or
' shown in a message box, so the constructor returns rather than throwing.
Option Strict Off
Option Explicit On
Imports System
Imports System.Web.UI
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports Act.Shared.Diagnostics
Imports Act.Shared.Utilities
Imports Act.Framework
Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Widgets
Imports Act.Shared.Config
Imports Act.Shared.Collections
Imports Act.Shared.Windows.Forms

Namespace ActPlus
Partial Public Class ActPlusClass
    Inherits Object
    Implements IPlugin
    Implements IHasErrorManager


#Region "Declarations"

#End Region
    ''' <summary>
    ''' The constructor creates this error manager only when none exists yet and swallows any
    ''' failure doing so, so this can return Nothing.
    ''' </summary>
    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property
#Region "Vars"
    ''' <summary>
    ''' The PrefOption attribute tags this property for the preference machinery that loadPref
    ''' drives at the end of the constructor.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> _
    Public Property Enabled() As Boolean
#End Region

#Region "Members"
    ''' <summary>
    ''' Set first in the constructor, because the role manager, every context-menu item and the
    ''' preference manager are built against it.
    ''' </summary>
    Private Property oActApp As Act.UI.ActApplication
    ''' <summary>
    ''' Holds an image list with a single icon at index 0; the same instance is handed to all six
    ''' context-menu items.
    ''' </summary>
    Private oMenuImage As Act.Shared.Windows.Forms.MenuImage

#End Region

#Region "ContextMenus"
    ''' <summary>
    ''' The three group-list items and three company-list items use the same indices 7, 8 and 9
    ''' within their own views.
    ''' </summary>
    Private Property ctxMenuSelectedGroups As MenuItems.ActContextMenuItem
    Private Property ctxMenuNotSelectedGroups As MenuItems.ActContextMenuItem
    Private Property ctxMenuContactsGroup As MenuItems.ActContextMenuItem
    Private Property ctxMenuSelectedCompanies As MenuItems.ActContextMenuItem
    Private Property ctxMenuNotSelectedCompanies As MenuItems.ActContextMenuItem
    Private Property ctxMenuContactsCompany As MenuItems.ActContextMenuItem
#End Region

#Region "QuickLinks"
    ''' <summary>
    ''' Declared WithEvents so Handles clauses can bind to their events; each name pairs a source
    ''' (group, company or contact) with a link target.
    ''' </summary>
    Private WithEvents ctxGroupHistory_LinkToSelectedOpportunity As MenuItems.ActContextMenuItem
    Private WithEvents ctxGroupNotes_LinkToSelectedOpportunity As MenuItems.ActContextMenuItem
    Private WithEvents ctxGroupActivities_LinkToSelectedOpportunity As MenuItems.ActContextMenuItem
    Private WithEvents ctxCompanyHistory_LinkToSelectedOpportunity As MenuItems.ActContextMenuItem
    Private WithEvents ctxCompanyNotes_LinkToSelectedOpportunity As MenuItems.ActContextMenuItem
    Private WithEvents ctxCompanyActivities_LinkToSelectedOpportunity As MenuItems.ActContextMenuItem
    Private WithEvents ctxContactHistory_LinkToCompanyOfContact As MenuItems.ActContextMenuItem
    Private WithEvents ctxContactNotes_LinkToCompanyOfContact As MenuItems.ActContextMenuItem
    Private WithEvents ctxContactActivities_LinkToCompanyOfContact As MenuItems.ActContextMenuItem
    Private WithEvents ctxContactOpportunity_LinkToCompanyOfContact As MenuItems.ActContextMenuItem
#End Region

#Region "Functions"
    ''' <summary>
    ''' Read-only view of the activation flag; nothing in this class part sets it.
    ''' </summary>
    Public ReadOnly Property Activated() As Boolean
        Get
            Return bActivated
        End Get
    End Property
#End Region

#Region "Public Method"

    ''' <summary>
    ''' Order matters: the application is stored before anything that needs it, and the error
    ''' manager exists before the menu block whose Catch writes to it.
    ''' </summary>
    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVel5Manager)
        MyBase.New()

        Try

            oActApp = actApp
            oActOpt = actOpt

            Me.oRoleManager = New RoleManager(oActApp)


            'Error Manager
            Try

                ' Creates the error manager only if none is present; an exception here is caught
                ' and ignored, leaving the field as it was.
                If Me.oErrorManager Is Nothing Then
                    oErrorManager = New ErrorManager("Class: " + Me.GetType().FullName)
                End If

            Catch ex As Exception

            End Try

            ' Failures while building the menus are recorded in the error manager; an error in one Init call
            ' leaves the menus after it unset while construction goes on.
            Try


                'Menübilder erzeugen
                oMenuImage = New Act.Shared.Windows.Forms.MenuImage()
                oMenuImage.ImageList = New System.Windows.Forms.ImageList()
                oMenuImage.ImageList.Images.Add(ResACTPlus.IconACTPlus)

                InitContextMenuGroupList(oMenuImage)
                InitContextMenuCompanyList(oMenuImage)
                InitContextMenuLinkTo(oMenuImage, 0)
                InitContextMenuGoto(oMenuImage, 10)

            Catch ex As Exception

                ' If the error manager is still Nothing, this call throws, and the outer Catch
                ' shows its message box instead.
                oErrorManager.SetError("Menüs konnten nicht initialisiert werden: " & ex.Message)

            End Try

            Try
                ' A failure here is only recorded; loadPref below still runs.
                Me.oPrefManager = New PrefManagerDB(oActApp)
            Catch ex As Exception

                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")

            End Try

            ' Prefs hier oder in Activate() laden -> hier gibt es noch kein PrefMenu: *SmokeBomb*
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)

        Catch ex As Exception

            ' Any exception reaching this point is shown to the user and swallowed, so the object
            ' is returned with whatever members were set before the failure.
            MsgBox("Fehler in ActPlusClass.New()" & vbNewLine & vbNewLine & ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the group-list items at indices 7, 8 and 9, each assigned its own text and handler.
    ''' </summary>
    Private Sub InitContextMenuGroupList(ByVal oMenuImage As Act.Shared.Windows.Forms.MenuImage)
        Me.ctxMenuSelectedGroups = New ActContextMenuItem(oActApp)
        ctxMenuSelectedGroups.View = ActGlobal.ActView.GroupListView
        ctxMenuSelectedGroups.Text = ResACTPlus.MenuSelectedGroups
        ' The company-list item at index 7 is given this same handler, so one method serves both
        ' views.
        ctxMenuSelectedGroups.MenuHandler = AddressOf mnuSearchSelected_Clicked
        ctxMenuSelectedGroups.Index = 7
        ctxMenuSelectedGroups.MenuImage = oMenuImage

        Me.ctxMenuNotSelectedGroups = New ActContextMenuItem(oActApp)
        ctxMenuNotSelectedGroups.View = ActGlobal.ActView.GroupListView
        ctxMenuNotSelectedGroups.Text = ResACTPlus.MenuNotSelectedGroups
        ctxMenuNotSelectedGroups.MenuHandler = AddressOf mnuSearchNotSelected_Clicked
        ctxMenuNotSelectedGroups.Index = 8
        ctxMenuNotSelectedGroups.MenuImage = oMenuImage

        Me.ctxMenuContactsGroup = New ActContextMenuItem(oActApp)
        ctxMenuContactsGroup.View = ActGlobal.ActView.GroupListView
        ctxMenuContactsGroup.Text = ResACTPlus.MenuContactsGroups
        ctxMenuContactsGroup.MenuHandler = AddressOf mnuSearchContacts_Clicked
        ctxMenuContactsGroup.Index = 9
        ctxMenuContactsGroup.MenuImage = oMenuImage
    End Sub

    ''' <summary>
    ''' Mirrors the group-list setup for the company list view with the same indices and handlers,
    ''' differing only in View and Text.
    ''' </summary>
    Private Sub InitContextMenuCompanyList(ByVal oMenuImage As Act.Shared.Windows.Forms.MenuImage)
        Me.ctxMenuSelectedCompanies = New ActContextMenuItem(oActApp)
        ctxMenuSelectedCompanies.View = ActGlobal.ActView.CompanyListView
        ctxMenuSelectedCompanies.Text = ResACTPlus.MenuSelectedCompanies
        ctxMenuSelectedCompanies.MenuHandler = AddressOf mnuSearchSelected_Clicked
        ctxMenuSelectedCompanies.Index = 7
        ctxMenuSelectedCompanies.MenuImage = oMenuImage

        Me.ctxMenuNotSelectedCompanies = New ActContextMenuItem(oActApp)
        ctxMenuNotSelectedCompanies.View = ActGlobal.ActView.CompanyListView
        ctxMenuNotSelectedCompanies.Text = ResACTPlus.MenuNotSelectedCompanies
        ctxMenuNotSelectedCompanies.MenuHandler = AddressOf mnuSearchNotSelected_Clicked
        ctxMenuNotSelectedCompanies.Index = 8
        ctxMenuNotSelectedCompanies.MenuImage = oMenuImage

        Me.ctxMenuContactsCompany = New ActContextMenuItem(oActApp)
        ctxMenuContactsCompany.View = ActGlobal.ActView.CompanyListView
        ctxMenuContactsCompany.Text = ResACTPlus.MenuContactsCompanies
        ctxMenuContactsCompany.MenuHandler = AddressOf mnuSearchContacts_Clicked
        ctxMenuContactsCompany.Index = 9
        ctxMenuContactsCompany.MenuImage = oMenuImage
    End Sub

#End Region
End Class
End Namespace
