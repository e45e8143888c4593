' Declares, for the plugin class, the context menu items that link records on company, opportunity
' and contact screens. Each item sits in a WithEvents field, so any method bound with a Handles
' clause on that field follows whatever item is currently assigned. Each field stays Nothing until
' an item is assigned to it, and no event can be raised through it before then.
#Region "Imports"
Imports Act.Framework
Imports Act.UI
Imports act.Shared
Imports Act.Shared.Windows
Imports Act.UI.Core
Imports Act.UI.Widgets
Imports DalraRel.SybeVel5.Plugin.MenuItems
#End Region

Namespace ActPlus
Partial Public Class ActPlusClass
Implements IPlugin, IHasErrorManager

'   contextmenu elements in company screens
    Private WithEvents ctxCompanyActivities_LinkToCurrentCompany As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    ''' <summary>
    ''' This is the second of two company-screen items, so company screens offer linking only to a
    ''' company or an opportunity, with no contact or group link.
    ''' </summary>
    Private WithEvents ctxCompanyActivities_LinkToCurrentOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    '   contextmenu elements in opportunity screens
    '   "ACTPLUS OPPORTUNITY HISTORY SCREEN"
    Private WithEvents ctxOpportunityHistory_LinkToCurrentContact As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
    ''' <summary>
    ''' The opportunity history, notes and activities screens each repeat the same four link
    ''' targets, so adding a target means adding one field to each of the three groups.
    ''' </summary>
    Private WithEvents ctxOpportunityHistory_LinkToCurrentGroup As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    Private WithEvents ctxOpportunityHistory_LinkToCurrentCompany As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    Private WithEvents ctxOpportunityHistory_LinkToCurrentOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    '   "ACTPLUS OPPORTUNITY NOTES SCREEN"
    Private WithEvents ctxOpportunityNotes_LinkToCurrentContact As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    ''' <summary>
    ''' Each notes field is separate from its history counterpart, so an item assigned to one screen
    ''' group never receives events meant for another.
    ''' </summary>
    Private WithEvents ctxOpportunityNotes_LinkToCurrentGroup As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    Private WithEvents ctxOpportunityNotes_LinkToCurrentCompany As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    Private WithEvents ctxOpportunityNotes_LinkToCurrentOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    '   "ACTPLUS OPPORTUNITY ACTIVITIES SCREEN"
    Private WithEvents ctxOpportunityActivities_LinkToCurrentContact As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    ''' <summary>
    ''' Assigning a new item to a WithEvents field detaches Handles-bound methods from the old item
    ''' and attaches them to the new one.
    ''' </summary>
    Private WithEvents ctxOpportunityActivities_LinkToCurrentGroup As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    Private WithEvents ctxOpportunityActivities_LinkToCurrentCompany As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    Private WithEvents ctxOpportunityActivities_LinkToCurrentOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    '   contextmenu elements in contact screens
    '   "ACTPLUS CONTACT HISTORY SCREEN"
    Private WithEvents ctxContactHistory_LinkToSelectedOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    '   "ACTPLUS CONTACT NOTES SCREEN"
    Private WithEvents ctxContactNotes_LinkToSelectedOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

    '   "ACTPLUS CONTACT ACTIVITIES SCREEN"
    Private WithEvents ctxContactActivities_LinkToSelectedOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

End Class
End Namespace
