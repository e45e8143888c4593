' The constructor connects the plugin to the host application and builds one shared menu image
' holding the plugin icon. It then registers context-menu entries for the group and company list
' views and other menu groups, creates the database preference manager and loads default
' preferences. The group and company entries reuse the same three click handlers and differ only
' in view and text. Failures in menu or preference setup are recorded through the error manager
' and do not stop construction, while other exceptions go to a message box.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Widgets
Imports Act.UI.Opportunities.Views
Imports Act.UI.Activities.Views
Imports Act.UI.Contacts.Views
Imports Act.UI.Companies.Views
Imports Act.UI.Groups.Views
Imports Act.Framework
Imports Act.Framework.Utilities
Imports Act.Framework.Widgets
Imports Act.Shared
Imports Act.Shared.Diagnostics
Imports Act.Shared.UI
Imports Act.Shared.UI.Widgets

Imports MSReg4Lib
Imports Act.Shared.Utilities
Imports DalraRel.NetScript.VBNetEditor
Imports DalraRel.NetScript.VBNetEngine
Imports DalraRel.SybeVel6.Plugin.MenuItems

Namespace ActPlus
Partial Public Class ActPlusClass
    Implements IPlugin, IHasErrorManager


    ''' <summary>
    ''' The PrefOption attribute tags this property for preference handling as a private preference
    ''' synced with quick-change data; the value itself is kept in _Enabled.
    ''' </summary>
    <PrefOption(True, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.PrefType.PrivatePref, PrefOptionAttribute.SyncType.QuickChangeData)> Public Property Enabled() As Boolean
        Get
            Enabled = _Enabled
        End Get
        Set(ByVal Value As Boolean)
            _Enabled = Value
        End Set
    End Property

    Public ReadOnly Property ErrorManager() As IErrorManager Implements IHasErrorManager.ErrorManager
        Get
            Return oErrorManager
        End Get
    End Property

    ReadOnly Property Activated() As Boolean
        Get
            Activated = bActivated
        End Get
    End Property
    Public Sub New(ByRef actApp As ActApplication, ByVal actOpt As SybeVelManager)
        Try
            ' oActApp must be assigned before the RoleManager and PrefManagerDB are built, because
            ' both take its ActFramework.
            oActApp = actApp
            oActOpt = actOpt

            oRoleManager = New RoleManager(oActApp.ActFramework)

            ' A failure here is swallowed and leaves oErrorManager as Nothing, so a later SetError
            ' call would throw and end up in the outer handler's message box.
            Try
                If (oErrorManager Is Nothing) Then oErrorManager = New ErrorManager("Class: " & Me.GetType().FullName)
            Catch ex As Exception

            End Try

            Try
                ' This single MenuImage instance, with the icon at image index 0, is passed to
                ' every context-menu initializer below.
                oMenuImage = New Act.Shared.Windows.Forms.MenuImage
                oMenuImage.ImageList = New ImageList
                oMenuImage.ImageList.Images.Add(ResACTPlus.IconACTPlus)

                InitContextMenuGroupList(oMenuImage)

                InitContextMenuCompanyList(oMenuImage)
                InitContextMenuLinkTo(oMenuImage, 0)
                InitContextMenuGoto(oMenuImage, 10)
                InitContextMenuCopyLink(oMenuImage, 0)
            Catch ex As Exception
                oErrorManager.SetError("Menüs konnten nicht initialisiert werden: " & ex.Message)
            End Try

            Try
                oPrefManager = New PrefManagerDB(oActApp.ActFramework)
            Catch ex As Exception
                oErrorManager.SetError("PrefManagerDB konnte nicht initialisiert werden.")
            End Try

            ' This runs even when PrefManagerDB construction failed above; any exception it raises
            ' is caught by the outer handler.
            loadPref(PrefManagerDB.LoadMode.LoadDefaults, PrefOptionAttribute.SyncType.ALL_DATA)

        Catch ex As Exception
            MSGlobal.ErrorMsgBox(ex)
        End Try
    End Sub

#Region "Context Menu"
    ''' <summary>
    ''' Adds three entries to the group list view at menu indexes 7, 8 and 9, which places them in
    ''' that order. They use the same handlers as the company list entries.
    ''' </summary>
    Private Sub InitContextMenuGroupList(ByVal oMenuImage As Act.Shared.Windows.Forms.MenuImage)
        ctxMenuSelectedGroups = New ActContextMenuItem(oActApp)
        ctxMenuSelectedGroups.View = ActGlobal.ActView.GroupListView
        ctxMenuSelectedGroups.Text = ResACTPlus.MenuSelectedGroups
        ctxMenuSelectedGroups.MenuHandler = AddressOf mnuSearchSelected_Clicked
        ctxMenuSelectedGroups.Index = 7
        ctxMenuSelectedGroups.MenuImage = oMenuImage

        ctxMenuNotSelectedGroups = New ActContextMenuItem(oActApp)
        ctxMenuNotSelectedGroups.View = ActGlobal.ActView.GroupListView
        ctxMenuNotSelectedGroups.Text = ResACTPlus.MenuNotSelectedGroups
        ctxMenuNotSelectedGroups.MenuHandler = AddressOf mnuSearchNotSelected_Clicked
        ctxMenuNotSelectedGroups.Index = 8
        ctxMenuNotSelectedGroups.MenuImage = oMenuImage

        ctxMenuContactsGroup = New ActContextMenuItem(oActApp)
        ctxMenuContactsGroup.View = ActGlobal.ActView.GroupListView
        ctxMenuContactsGroup.Text = ResACTPlus.MenuContactsGroups
        ctxMenuContactsGroup.MenuHandler = AddressOf mnuSearchContacts_Clicked
        ctxMenuContactsGroup.Index = 9
        ctxMenuContactsGroup.MenuImage = oMenuImage
    End Sub

    ''' <summary>
    ''' Mirrors InitContextMenuGroupList for the company list view, with the same indexes 7 to 9 and
    ''' the same three handlers, so the two views show matching menus.
    ''' </summary>
    Private Sub InitContextMenuCompanyList(
        ByVal oMenuImage As Act.Shared.Windows.Forms.MenuImage)
        ctxMenuSelectedCompanies = New ActContextMenuItem(oActApp)
        ctxMenuSelectedCompanies.View = ActGlobal.ActView.CompanyListView
        ctxMenuSelectedCompanies.Text = ResACTPlus.MenuSelectedCompanies
        ctxMenuSelectedCompanies.MenuHandler = AddressOf mnuSearchSelected_Clicked
        ctxMenuSelectedCompanies.Index = 7
        ctxMenuSelectedCompanies.MenuImage = oMenuImage

        ctxMenuNotSelectedCompanies = New ActContextMenuItem(oActApp)
        ctxMenuNotSelectedCompanies.View = ActGlobal.ActView.CompanyListView
        ctxMenuNotSelectedCompanies.Text = ResACTPlus.MenuNotSelectedCompanies
        ctxMenuNotSelectedCompanies.MenuHandler = AddressOf mnuSearchNotSelected_Clicked
        ctxMenuNotSelectedCompanies.Index = 8
        ctxMenuNotSelectedCompanies.MenuImage = oMenuImage

        ctxMenuContactsCompany = New ActContextMenuItem(oActApp)
        ctxMenuContactsCompany.View = ActGlobal.ActView.CompanyListView
        ctxMenuContactsCompany.Text = ResACTPlus.MenuContactsCompanies
        ctxMenuContactsCompany.MenuHandler = AddressOf mnuSearchContacts_Clicked
        ctxMenuContactsCompany.Index = 9
        ctxMenuContactsCompany.MenuImage = oMenuImage
    End Sub

#End Region
End Class
End Namespace
