' Holds, for one part of the plugin class that implements IPlugin and IHasErrorManager, the
' context menu item fields, grouped by tab name (group activities, company history, notes,
' opportunities and activities) and by the current contact, group, company or opportunity they
' link to.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Xml.Serialization
Imports Microsoft.Win32

Imports Act.Shared
Imports Act.Shared.Utilities
Imports Act.Framework
Imports Act.UI
Imports Act.Shared.Windows.Forms
Imports Act.Shared.Utilities.TextEncryptor.TextEncryptor

Imports DalraRel.SybeVel5.Plugin.ActPlus
Imports DalraRel.SybeVel5.Plugin.Custom.FieldHandler
Imports DalraRel.SybeVel5.Plugin.Custom.TimerHandler
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.MenuItems.ActMenuItem
Imports DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
Imports Act.Shared.Data
Imports Act.UI.Opportunities.Views
Imports Act.UI.Activities.Views
Imports System.Runtime.Remoting.Messaging
Imports DalraRel.ACTRemote.Remote

#End Region

Namespace ActPlus

    Public Partial Class ActPlusClass
        Implements IPlugin
        Implements IHasErrorManager

#Region "Menu Items"

        ''' <summary>
        ''' Each field is declared WithEvents, so any method whose Handles clause names it receives
        ''' its events, and assigning a new instance moves those handlers to it; until it is
        ''' assigned the field is Nothing and raises nothing.
        ''' </summary>
        Private WithEvents ctxGroupActivities_LinkToCurrentContact As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxGroupActivities_LinkToCurrentGroup As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxGroupActivities_LinkToCurrentCompany As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxGroupActivities_LinkToCurrentOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

        ''' <summary>
        ''' The history set has the same four targets as the group activities set: contact, group,
        ''' company and opportunity.
        ''' </summary>
        Private WithEvents ctxCompanyHistory_LinkToCurrentContact As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCompanyHistory_LinkToCurrentGroup As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCompanyHistory_LinkToCurrentCompany As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCompanyHistory_LinkToCurrentOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

        ''' <summary>
        ''' The notes set also covers all four targets, in the same order as the sets above.
        ''' </summary>
        Private WithEvents ctxCompanyNotes_LinkToCurrentContact As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCompanyNotes_LinkToCurrentGroup As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCompanyNotes_LinkToCurrentCompany As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCompanyNotes_LinkToCurrentOpportunity As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

        ''' <summary>
        ''' The opportunity set has only three targets and no item for the current opportunity.
        ''' </summary>
        Private WithEvents ctxCompanyOpportunity_LinkToCurrentContact As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCompanyOpportunity_LinkToCurrentGroup As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCompanyOpportunity_LinkToCurrentCompany As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

        ''' <summary>
        ''' The activities set has two targets only, contact and group.
        ''' </summary>
        Private WithEvents ctxCompanyActivities_LinkToCurrentContact As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCompanyActivities_LinkToCurrentGroup As DalraRel.SybeVel5.Plugin.MenuItems.ActContextMenuItem

#End Region

    End Class

End Namespace
