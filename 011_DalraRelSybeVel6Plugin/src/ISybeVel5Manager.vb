''' <summary>
''' Interface to access some properties of the SybeVel Manager
''' </summary>
Public Interface ISybeVel5Manager
    ''' <summary>
    ''' Exposes the manager's registration read-only, so callers cannot replace it.
    ''' </summary>
    ReadOnly Property oRegistration() As Registration
    Sub activate()
    Sub deactivate()
    ReadOnly Property ACTApp() As Act.UI.ActApplication
    ReadOnly Property ErrorManager() As IErrorManager
    ''' <summary>
    ''' The caller supplies the WinForms ListView to fill, and the Sub returns nothing, so any
    ''' result shows up only in that control.
    ''' </summary>
    Sub fillConfigListView(ByVal oListView As System.Windows.Forms.ListView)
    ''' <summary>
    ''' Each add method takes one specifically typed item and returns an Integer; the interface
    ''' leaves the meaning of that number to the implementing manager.
    ''' </summary>
    Function addSchnellSuche(ByVal oMenuItemSchnellSuche As MenuItemSchnellSuche) As Integer
    Function addActReplace(ByVal oMenuItemActReplace As MenuItemActReplace) As Integer
    Function addAutoNum(ByVal oMenuItemAutoNum As MenuItemAutoNum) As Integer
    Function addAutoData(ByVal oMenuItemAutoData As MenuItemAutoData) As Integer
    Function addUmkreisSuche(ByVal oMenuItemUmkreisSuche As MenuItemUmkreisSuche) As Integer
    Function addBrowserTab(ByVal oBrowserTabItem As BrowserTab.BrowserTabItem) As Integer
    ''' <summary>
    ''' Removal takes the shared IMenuItemPlugin type instead of the specific types the add methods
    ''' accept.
    ''' </summary>
    Sub removeMenuItem(ByVal oMenuItem As IMenuItemPlugin)
    Sub resetActRemote()
    Sub resetActPlus()
    Function getActRemote() As ActRemote.ActRemoteClass
    ''' <summary>
    ''' Unlike removeMenuItem, this takes a String instead of an item reference.
    ''' </summary>
    Sub removeMenuItems(ByVal startString As String)
    Sub addAutoDataControl(ByVal oAutoData As IAutoData)
End Interface
