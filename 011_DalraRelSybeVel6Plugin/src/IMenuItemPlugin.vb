''' <summary>
''' Interface for menu item actions
''' </summary>
Public Interface IMenuItemPlugin

#Region "Events"

    ''' <summary>
    ''' Both events pass the item itself as sender, so one handler can serve many items and know
    ''' which one wants to move.
    ''' </summary>
    Event WantToMoveUp(ByVal sender As IMenuItemPlugin)
    Event WantToMoveDown(ByVal sender As IMenuItemPlugin)

#End Region

#Region "Base properties"

    Property GlobalPref As Boolean
    Property NeededRole As Integer
    Property Name As String
    Property Tooltip As String
    Property Description As String
    Property CommandBar As String
    Property Menu As String
    Property Index As Integer
    Property Separator As Boolean
    ''' <summary>
    ''' MenuFunction is the only base property without a setter, so callers can read it but never
    ''' assign it.
    ''' </summary>
    ReadOnly Property MenuFunction As MenuItemManager.enmMenuFunction
    ''' <summary>
    ''' Keys is a flags enum, so a modifier and a key combine with Or into one shortcut value.
    ''' </summary>
    Property Shortcut As System.Windows.Forms.Keys
    Property ID As Integer
    Property Enabled As Boolean

#End Region

#Region "Functions"

    Sub deactivate()
    Sub activate()

    Sub refreshActMenuItem()
    Sub updateShortcut()
#End Region

#Region "Sync/Async functions"

    ''' <summary>
    ''' Load and save each take a mode from PrefManagerDB and a SyncType priority; removePref takes
    ''' neither.
    ''' </summary>
    Sub loadPref(ByVal oLoadMode As PrefManagerDB.LoadMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
    Sub savePref(ByVal oSaveMode As PrefManagerDB.SaveMode, ByVal oSyncPriority As PrefOptionAttribute.SyncType)
    Sub removePref()

    Sub moveUp()
    Sub moveDown()

#End Region

End Interface
