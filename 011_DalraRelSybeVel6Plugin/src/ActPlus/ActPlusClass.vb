Imports Act.Shared.Config.ConfigClass
Imports Act.Shared.Utilities.WinAPIs.APIs

Imports System.Data.SqlClient

Imports Act.Shared
Imports Act.Shared.Windows.Forms
Imports Act.Shared.Diagnostics
Imports Act.Shared.Config
Imports Act.Shared.Utilities
Imports Act.Shared.Utilities.StrUtils

Imports DalraRel.SybeVel6.Plugin.MenuItems

Namespace ActPlus

<PrefClass("1.0")>
Partial Public Class ActPlusClass
    Implements IPlugin
    Implements IHasErrorManager

#Region "Declarations"

    ''' <summary>
    ''' Declared WithEvents, so Handles clauses are bound to whatever instance this field holds.
    ''' Assigning a new application object moves those handlers to it, and assigning Nothing
    ''' detaches them. Events from an instance that is no longer held here are not handled.
    ''' </summary>
    Private WithEvents oActApp As Act.UI.ActApplication
    ''' <summary>
    ''' Held through the IErrorManager interface, so any implementation of it can be stored here. It
    ''' stays Nothing until assigned. Because it is declared without WithEvents, none of its events
    ''' can be bound with a Handles clause.
    ''' </summary>
    Private oErrorManager As IErrorManager
    ''' <summary>
    ''' Like oErrorManager, this field has no WithEvents and stays Nothing until assigned, so every
    ''' use of it has to come after that assignment.
    ''' </summary>
    Private oActOpt As SybeVelManager

    ''' <summary>
    ''' As a Const, this path string is fixed and identical for every instance and cannot be
    ''' reassigned at run time. Being Private, it can be named only inside this class. Its three
    ''' segments are separated by forward slashes.
    ''' </summary>
    Private Const PrefPath_ActPlus As String = "DalraRel/SybeVel/ActPlus"
    ''' <summary>
    ''' Typed as the concrete class PrefManagerDB rather than an interface, so using a different
    ''' preference store means changing this declaration. It is Nothing until assigned.
    ''' </summary>
    Private oPrefManager As PrefManagerDB
    ''' <summary>
    ''' Nothing until assigned. It is declared without WithEvents, so the role manager's events
    ''' cannot be handled through Handles clauses on this class.
    ''' </summary>
    Private oRoleManager As RoleManager

    ''' <summary>
    ''' Boolean fields start as False, so this reads False until something sets it.
    ''' </summary>
    Private bActivated As Boolean
    ''' <summary>
    ''' The type is written fully qualified even though Act.Shared.Windows.Forms is imported above.
    ''' Both spellings name the same type, so shortening it changes nothing.
    ''' </summary>
    Private oMenuImage As Act.Shared.Windows.Forms.MenuImage

#Region "Definition Loading"

#End Region

#End Region

#Region "Stuff for Plugin Signature"
#End Region

#Region "Plugin Administration (IPlugin)"


#Region "Menu: ActItems"

    ''' <summary>
    ''' All the WithEvents menu items below are Nothing until they are assigned. No Handles-clause
    ''' handler can run for an item before it is created and stored in its field. Replacing an item
    ''' rebinds its handlers to the new instance.
    ''' </summary>
    Private WithEvents ctxMenuSelectedGroups As ActContextMenuItem
    ''' <summary>
    ''' Together with ctxMenuSelectedGroups above, this item and the next form a group triple:
    ''' selected, not selected and contacts.
    ''' </summary>
    Private WithEvents ctxMenuNotSelectedGroups As ActContextMenuItem
    Private WithEvents ctxMenuContactsGroup As ActContextMenuItem
    ''' <summary>
    ''' This item starts the company triple, which mirrors the group triple one for one. Keep the
    ''' two triples in step when adding or renaming items.
    ''' </summary>
    Private WithEvents ctxMenuSelectedCompanies As ActContextMenuItem
    Private WithEvents ctxMenuNotSelectedCompanies As ActContextMenuItem
    Private WithEvents ctxMenuContactsCompany As ActContextMenuItem

#End Region

#Region "Menu: Phones"

    ''' <summary>
    ''' Each Splitter field is declared without WithEvents, so it cannot appear in a Handles clause.
    ''' To handle events from one, WithEvents has to be added here first.
    ''' </summary>
    Private ctxContactDetail_CopyContactLinkSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' Unlike the Goto and LinkTo sets, the detail-view copy items come singly: one Splitter and
    ''' one WithEvents item per record type, here for contacts.
    ''' </summary>
    Private WithEvents ctxContactDetail_CopyContactLink As ActContextMenuItem
#End Region

#Region "Menu: CompanyDetail / GroupDetail"
    ''' <summary>
    ''' This Splitter has no WithEvents, so only the CopyCompanyLink item on the next line can be
    ''' named in a Handles clause.
    ''' </summary>
    Private ctxCompanyDetail_CopyCompanyLinkSplitter1 As ActContextMenuItem
    Private WithEvents ctxCompanyDetail_CopyCompanyLink As ActContextMenuItem
    ''' <summary>
    ''' The group detail pair uses the same Splitter-then-item layout as the contact and company
    ''' pairs.
    ''' </summary>
    Private ctxGroupDetail_CopyGroupLinkSplitter1 As ActContextMenuItem
    Private WithEvents ctxGroupDetail_CopyGroupLink As ActContextMenuItem
#End Region
#Region "Menu: OpportunitiesDetail"
    ''' <summary>
    ''' The opportunity detail pair completes the four detail-view copy items: contact, company,
    ''' group and opportunity.
    ''' </summary>
    Private ctxOpportunityDetail_CopyOpportunityLinkSplitter1 As ActContextMenuItem
    Private WithEvents ctxOpportunityDetail_CopyOpportunityLink As ActContextMenuItem
#End Region

#Region "Menu: OpportunitiesViewGrid"

    ''' <summary>
    ''' This set has no GotoOpportunity item, unlike the task, calendar, history, notes and
    ''' activities sets. Keep that difference when adding items to the opportunity grids.
    ''' </summary>
    Private ctxOpportunityList_GotoSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' The targets are declared in the order contact, group, company, which every Goto set in this
    ''' class also follows.
    ''' </summary>
    Private WithEvents ctxOpportunityList_GotoContact As ActContextMenuItem
    Private WithEvents ctxOpportunityList_GotoGroup As ActContextMenuItem
    Private WithEvents ctxOpportunityList_GotoCompany As ActContextMenuItem

#End Region

#Region "Menu: TasksViewGrid"

    ''' <summary>
    ''' The task grid Goto set has one Splitter plus four WithEvents targets. The last target is
    ''' GotoOpportunity, which the opportunity grids leave out.
    ''' </summary>
    Private ctxTaskView_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxTaskView_GotoContact As ActContextMenuItem
    Private WithEvents ctxTaskView_GotoGroup As ActContextMenuItem
    Private WithEvents ctxTaskView_GotoCompany As ActContextMenuItem
    Private WithEvents ctxTaskView_GotoOpportunity As ActContextMenuItem
#End Region

#Region "Menu: CalendarViewGrid"

    ''' <summary>
    ''' The calendar Goto set is laid out exactly like the task set: Splitter, then Contact, Group,
    ''' Company and Opportunity.
    ''' </summary>
    Private ctxCalendar_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxCalendar_GotoContact As ActContextMenuItem
    Private WithEvents ctxCalendar_GotoGroup As ActContextMenuItem
    Private WithEvents ctxCalendar_GotoCompany As ActContextMenuItem
    Private WithEvents ctxCalendar_GotoOpportunity As ActContextMenuItem
#End Region

#Region "Menu: ContactHistoryGrid"

    ''' <summary>
    ''' This is the contact history Goto set. The contact notes, opportunities and activities sets
    ''' that follow use the same ctxContact prefix with a different grid name.
    ''' </summary>
    Private ctxContactHistory_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxContactHistory_GotoContact As ActContextMenuItem
    Private WithEvents ctxContactHistory_GotoGroup As ActContextMenuItem
    Private WithEvents ctxContactHistory_GotoCompany As ActContextMenuItem
    Private WithEvents ctxContactHistory_GotoOpportunity As ActContextMenuItem

#End Region

#Region "Menu: ContactNotesGrid"

    ''' <summary>
    ''' The contact notes Goto set has four targets, like the history set above.
    ''' </summary>
    Private ctxContactNotes_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxContactNotes_GotoContact As ActContextMenuItem
    Private WithEvents ctxContactNotes_GotoGroup As ActContextMenuItem
    Private WithEvents ctxContactNotes_GotoCompany As ActContextMenuItem
    Private WithEvents ctxContactNotes_GotoOpportunity As ActContextMenuItem
#End Region

#Region "Menu: ContactOpportunitiesGrid"

    ''' <summary>
    ''' Like the other opportunity grids, this set has Contact, Group and Company targets but no
    ''' Opportunity target.
    ''' </summary>
    Private ctxContactOpportunity_GotoSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' There are only three targets here. Because no GotoOpportunity field exists for this grid, no
    ''' Handles clause in this class can name one for it.
    ''' </summary>
    Private WithEvents ctxContactOpportunity_GotoContact As ActContextMenuItem
    Private WithEvents ctxContactOpportunity_GotoGroup As ActContextMenuItem
    Private WithEvents ctxContactOpportunity_GotoCompany As ActContextMenuItem
#End Region


#Region "Menu: ContactActivitiesGrid and GroupActivitiesGrid"
    ''' <summary>
    ''' Every Goto set follows the same field pattern: one Splitter, then one WithEvents item per
    ''' target record type.
    ''' </summary>
    Private ctxContactActivities_GotoSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' Despite the region title, the group activities grid has its own set further down. These
    ''' items carry the ctxContactActivities prefix.
    ''' </summary>
    Private WithEvents ctxContactActivities_GotoContact As ActContextMenuItem
    Private WithEvents ctxContactActivities_GotoGroup As ActContextMenuItem
    Private WithEvents ctxContactActivities_GotoCompany As ActContextMenuItem
    Private WithEvents ctxContactActivities_GotoOpportunity As ActContextMenuItem

#End Region

#Region "Menu: GroupHistoryGrid"

    ''' <summary>
    ''' The group sets mirror the contact sets one for one: four targets for history, notes and
    ''' activities, and three for opportunities.
    ''' </summary>
    Private ctxGroupHistory_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxGroupHistory_GotoContact As ActContextMenuItem
    Private WithEvents ctxGroupHistory_GotoGroup As ActContextMenuItem
    Private WithEvents ctxGroupHistory_GotoCompany As ActContextMenuItem
    Private WithEvents ctxGroupHistory_GotoOpportunity As ActContextMenuItem

#End Region

#Region "Menu: GroupNotesGrid"

    ''' <summary>
    ''' The group notes Goto set has four targets, the same as group history.
    ''' </summary>
    Private ctxGroupNotes_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxGroupNotes_GotoContact As ActContextMenuItem
    Private WithEvents ctxGroupNotes_GotoGroup As ActContextMenuItem
    Private WithEvents ctxGroupNotes_GotoCompany As ActContextMenuItem
    Private WithEvents ctxGroupNotes_GotoOpportunity As ActContextMenuItem
#End Region

#Region "Menu: GroupOpportunitiesGrid"

    ''' <summary>
    ''' This set has no GotoOpportunity item, matching the other opportunity grids.
    ''' </summary>
    Private ctxGroupOpportunity_GotoSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' The group opportunities set has three targets, declared in the order Contact, Group,
    ''' Company.
    ''' </summary>
    Private WithEvents ctxGroupOpportunity_GotoContact As ActContextMenuItem
    Private WithEvents ctxGroupOpportunity_GotoGroup As ActContextMenuItem
    Private WithEvents ctxGroupOpportunity_GotoCompany As ActContextMenuItem
#End Region


#Region "Menu: GroupActivitiesGrid"
    ''' <summary>
    ''' The group activities Goto set is separate from the contact activities set above and has the
    ''' same four targets.
    ''' </summary>
    Private ctxGroupActivities_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxGroupActivities_GotoContact As ActContextMenuItem
    Private WithEvents ctxGroupActivities_GotoGroup As ActContextMenuItem
    Private WithEvents ctxGroupActivities_GotoCompany As ActContextMenuItem
    Private WithEvents ctxGroupActivities_GotoOpportunity As ActContextMenuItem

#End Region

#Region "Menu: CompanyHistoryGrid"

    ''' <summary>
    ''' The company block repeats the group block: history, notes, opportunities with three targets,
    ''' and activities.
    ''' </summary>
    Private ctxCompanyHistory_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxCompanyHistory_GotoContact As ActContextMenuItem
    Private WithEvents ctxCompanyHistory_GotoGroup As ActContextMenuItem
    Private WithEvents ctxCompanyHistory_GotoCompany As ActContextMenuItem
    Private WithEvents ctxCompanyHistory_GotoOpportunity As ActContextMenuItem

#End Region

#Region "Menu: CompanyNotesGrid"

    ''' <summary>
    ''' The company notes Goto set has four targets.
    ''' </summary>
    Private ctxCompanyNotes_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxCompanyNotes_GotoContact As ActContextMenuItem
    Private WithEvents ctxCompanyNotes_GotoGroup As ActContextMenuItem
    Private WithEvents ctxCompanyNotes_GotoCompany As ActContextMenuItem
    Private WithEvents ctxCompanyNotes_GotoOpportunity As ActContextMenuItem
#End Region

#Region "Menu: CompanyOpportunitiesGrid"

    ''' <summary>
    ''' This set has no GotoOpportunity item, matching the other opportunity grids.
    ''' </summary>
    Private ctxCompanyOpportunity_GotoSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' The company opportunities set has three targets, leaving out the fourth as every opportunity
    ''' grid does.
    ''' </summary>
    Private WithEvents ctxCompanyOpportunity_GotoContact As ActContextMenuItem
    Private WithEvents ctxCompanyOpportunity_GotoGroup As ActContextMenuItem
    Private WithEvents ctxCompanyOpportunity_GotoCompany As ActContextMenuItem
#End Region

#Region "Menu: CompanyActivitiesGrid"
    ''' <summary>
    ''' The company activities Goto set has four targets, ending with GotoOpportunity.
    ''' </summary>
    Private ctxCompanyActivities_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxCompanyActivities_GotoContact As ActContextMenuItem
    Private WithEvents ctxCompanyActivities_GotoGroup As ActContextMenuItem
    Private WithEvents ctxCompanyActivities_GotoCompany As ActContextMenuItem
    Private WithEvents ctxCompanyActivities_GotoOpportunity As ActContextMenuItem

#End Region

#Region "Menu: OpportunityHistoryGrid"

    ''' <summary>
    ''' Unlike the opportunity list and the opportunity grids of contacts, groups and companies, the
    ''' opportunity history, notes and activities sets do include a GotoOpportunity item.
    ''' </summary>
    Private ctxOpportunityHistory_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxOpportunityHistory_GotoContact As ActContextMenuItem
    Private WithEvents ctxOpportunityHistory_GotoGroup As ActContextMenuItem
    Private WithEvents ctxOpportunityHistory_GotoCompany As ActContextMenuItem
    Private WithEvents ctxOpportunityHistory_GotoOpportunity As ActContextMenuItem

#End Region

#Region "Menu: OpportunityNotesGrid"

    ''' <summary>
    ''' The opportunity notes Goto set has four targets, including GotoOpportunity.
    ''' </summary>
    Private ctxOpportunityNotes_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxOpportunityNotes_GotoContact As ActContextMenuItem
    Private WithEvents ctxOpportunityNotes_GotoGroup As ActContextMenuItem
    Private WithEvents ctxOpportunityNotes_GotoCompany As ActContextMenuItem
    Private WithEvents ctxOpportunityNotes_GotoOpportunity As ActContextMenuItem
#End Region

#Region "Menu: OpportunityActivitiesGrid"
    ''' <summary>
    ''' The opportunity activities Goto set has four targets and is the last of the Goto sets.
    ''' </summary>
    Private ctxOpportunityActivities_GotoSplitter1 As ActContextMenuItem
    Private WithEvents ctxOpportunityActivities_GotoContact As ActContextMenuItem
    Private WithEvents ctxOpportunityActivities_GotoGroup As ActContextMenuItem
    Private WithEvents ctxOpportunityActivities_GotoCompany As ActContextMenuItem
    Private WithEvents ctxOpportunityActivities_GotoOpportunity As ActContextMenuItem

#End Region


#Region "Menu: OpportunitiesViewGrid - LinkTo.."

    ''' <summary>
    ''' The LinkTo sets use the same Splitter-plus-items pattern as the Goto sets. The opportunity
    ''' list has no LinkToCurrentOpportunity item.
    ''' </summary>
    Private ctxOpportunityList_LinkToSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' The opportunity list has three LinkTo targets, declared in the same contact, group, company
    ''' order as its Goto items.
    ''' </summary>
    Private WithEvents ctxOpportunityList_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxOpportunityList_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxOpportunityList_LinkToCurrentCompany As ActContextMenuItem

#End Region

#Region "Menu: TasksViewGrid - LinkTo.."

    ''' <summary>
    ''' The task, calendar, history, notes and activities LinkTo sets each have four targets:
    ''' current contact, group, company and opportunity.
    ''' </summary>
    Private ctxTaskView_LinkToSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' Each LinkToCurrent item has a Goto counterpart for the same grid and target. For example,
    ''' ctxTaskView_LinkToCurrentGroup pairs with ctxTaskView_GotoGroup.
    ''' </summary>
    Private WithEvents ctxTaskView_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxTaskView_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxTaskView_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxTaskView_LinkToCurrentOpportunity As ActContextMenuItem
#End Region

#Region "Menu: CalendarViewGrid - LinkTo.."

    ''' <summary>
    ''' The calendar LinkTo set has four targets, like the task set.
    ''' </summary>
    Private ctxCalendar_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxCalendar_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxCalendar_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxCalendar_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxCalendar_LinkToCurrentOpportunity As ActContextMenuItem
#End Region

#Region "Menu: ContactHistoryGrid - LinkTo.."

    ''' <summary>
    ''' This grid also has a LinkToSelectedOpportunity item and a LinkToCompanyOfContact item
    ''' declared further down. That gives contact history six link items in all: four here plus
    ''' those two.
    ''' </summary>
    Private ctxContactHistory_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxContactHistory_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxContactHistory_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxContactHistory_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxContactHistory_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "Menu: ContactNotesGrid - LinkTo.."

    ''' <summary>
    ''' Like contact history, the contact notes grid gains two more link items further down, making
    ''' six in all.
    ''' </summary>
    Private ctxContactNotes_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxContactNotes_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxContactNotes_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxContactNotes_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxContactNotes_LinkToCurrentOpportunity As ActContextMenuItem
#End Region

#Region "Menu: ContactOpportunityGrid - LinkTo.."

    ''' <summary>
    ''' Opportunity grids have no LinkToCurrentOpportunity item, so this set stops at company.
    ''' </summary>
    Private ctxContactOpportunity_LinkToSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' The contact opportunities grid has three LinkToCurrent items plus
    ''' ctxContactOpportunity_LinkToCompanyOfContact further down, but no LinkToSelectedOpportunity
    ''' item, so it has four link items in all.
    ''' </summary>
    Private WithEvents ctxContactOpportunity_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxContactOpportunity_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxContactOpportunity_LinkToCurrentCompany As ActContextMenuItem
#End Region
#Region "Menu: ContactActivitiesGrid - LinkTo.."
    ''' <summary>
    ''' The contact activities LinkTo set has four targets. Its selected-opportunity and
    ''' company-of-contact items are declared later.
    ''' </summary>
    Private ctxContactActivities_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxContactActivities_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxContactActivities_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxContactActivities_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxContactActivities_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "Menu: GroupHistoryGrid - LinkTo.."

    ''' <summary>
    ''' Group grids get a LinkToSelectedOpportunity item further down but no LinkToCompanyOfContact
    ''' item, so group history has five link items.
    ''' </summary>
    Private ctxGroupHistory_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxGroupHistory_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxGroupHistory_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxGroupHistory_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxGroupHistory_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "Menu: GroupNotesGrid - LinkTo.."

    ''' <summary>
    ''' The group notes LinkTo set has four targets, plus one selected-opportunity item declared
    ''' later.
    ''' </summary>
    Private ctxGroupNotes_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxGroupNotes_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxGroupNotes_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxGroupNotes_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxGroupNotes_LinkToCurrentOpportunity As ActContextMenuItem
#End Region

#Region "Menu: GroupOpportunityGrid - LinkTo.."

    ''' <summary>
    ''' This set has no LinkToCurrentOpportunity item, matching the other opportunity grids.
    ''' </summary>
    Private ctxGroupOpportunity_LinkToSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' The group opportunities grid has three targets and no extra link item of either kind.
    ''' </summary>
    Private WithEvents ctxGroupOpportunity_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxGroupOpportunity_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxGroupOpportunity_LinkToCurrentCompany As ActContextMenuItem
#End Region
#Region "Menu: GroupActivitiesGrid - LinkTo.."
    ''' <summary>
    ''' The group activities LinkTo set has four targets, plus one selected-opportunity item
    ''' declared further down.
    ''' </summary>
    Private ctxGroupActivities_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxGroupActivities_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxGroupActivities_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxGroupActivities_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxGroupActivities_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "Menu: CompanyHistoryGrid - LinkTo.."

    ''' <summary>
    ''' The company sets have the same shape as the group sets: four targets here plus one
    ''' LinkToSelectedOpportunity item further down.
    ''' </summary>
    Private ctxCompanyHistory_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxCompanyHistory_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxCompanyHistory_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxCompanyHistory_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxCompanyHistory_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "Menu: CompanyNotesGrid - LinkTo.."

    ''' <summary>
    ''' The company notes LinkTo set has four targets, plus one selected-opportunity item declared
    ''' later.
    ''' </summary>
    Private ctxCompanyNotes_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxCompanyNotes_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxCompanyNotes_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxCompanyNotes_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxCompanyNotes_LinkToCurrentOpportunity As ActContextMenuItem
#End Region

#Region "Menu: CompanyOpportunityGrid - LinkTo.."

    ''' <summary>
    ''' This set has no LinkToCurrentOpportunity item, matching the other opportunity grids.
    ''' </summary>
    Private ctxCompanyOpportunity_LinkToSplitter1 As ActContextMenuItem
    ''' <summary>
    ''' The company opportunities grid has three targets and no further link items.
    ''' </summary>
    Private WithEvents ctxCompanyOpportunity_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxCompanyOpportunity_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxCompanyOpportunity_LinkToCurrentCompany As ActContextMenuItem
#End Region
#Region "Menu: CompanyActivitiesGrid - LinkTo.."
    ''' <summary>
    ''' The company activities LinkTo set has four targets, plus one selected-opportunity item
    ''' declared later.
    ''' </summary>
    Private ctxCompanyActivities_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxCompanyActivities_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxCompanyActivities_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxCompanyActivities_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxCompanyActivities_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "Menu: OpportunityHistoryGrid - LinkTo.."

    ''' <summary>
    ''' The opportunity grids get neither LinkToSelectedOpportunity nor LinkToCompanyOfContact
    ''' items, so these four are all the link items for opportunity history.
    ''' </summary>
    Private ctxOpportunityHistory_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxOpportunityHistory_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxOpportunityHistory_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxOpportunityHistory_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxOpportunityHistory_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "Menu: OpportunityNotesGrid - LinkTo.."

    ''' <summary>
    ''' The opportunity notes LinkTo set has four targets and no extra link items.
    ''' </summary>
    Private ctxOpportunityNotes_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxOpportunityNotes_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxOpportunityNotes_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxOpportunityNotes_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxOpportunityNotes_LinkToCurrentOpportunity As ActContextMenuItem
#End Region

#Region "Menu: OpportunityActivitiesGrid - LinkTo.."
    ''' <summary>
    ''' The opportunity activities LinkTo set has four targets and is the last LinkToCurrent set.
    ''' </summary>
    Private ctxOpportunityActivities_LinkToSplitter1 As ActContextMenuItem
    Private WithEvents ctxOpportunityActivities_LinkToCurrentContact As ActContextMenuItem
    Private WithEvents ctxOpportunityActivities_LinkToCurrentGroup As ActContextMenuItem
    Private WithEvents ctxOpportunityActivities_LinkToCurrentCompany As ActContextMenuItem
    Private WithEvents ctxOpportunityActivities_LinkToCurrentOpportunity As ActContextMenuItem

#End Region

#Region "Menu: ContactHistoryGrid - LinkToSelectedOpportunity"

    ''' <summary>
    ''' LinkToSelectedOpportunity items exist only for the history, notes and activities grids of
    ''' contacts, groups and companies. No such item is declared for the opportunity grids, the
    ''' opportunity list, tasks or calendar. None of these items has a Splitter field of its own.
    ''' </summary>
    Private WithEvents ctxContactHistory_LinkToSelectedOpportunity As ActContextMenuItem
#End Region

#Region "Menu: ContactNotesGrid - LinkToSelectedOpportunity"

    ''' <summary>
    ''' This is the contact notes counterpart of the contact history item above. All nine
    ''' selected-opportunity items differ only in their grid prefix.
    ''' </summary>
    Private WithEvents ctxContactNotes_LinkToSelectedOpportunity As ActContextMenuItem
#End Region

#Region "Menu: ContactActivityGrid - LinkToSelectedOpportunity"
    ''' <summary>
    ''' Contact activities is the last of the three contact grids that carry a selected-opportunity
    ''' link.
    ''' </summary>
    Private WithEvents ctxContactActivities_LinkToSelectedOpportunity As ActContextMenuItem

#End Region
#Region "Menu: GroupHistoryGrid - LinkToSelectedOpportunity"

    ''' <summary>
    ''' This item starts the group trio. The group opportunities grid has no counterpart.
    ''' </summary>
    Private WithEvents ctxGroupHistory_LinkToSelectedOpportunity As ActContextMenuItem
#End Region

#Region "Menu: GroupNotesGrid - LinkToSelectedOpportunity"

    ''' <summary>
    ''' This is the group notes selected-opportunity item, second of the group trio.
    ''' </summary>
    Private WithEvents ctxGroupNotes_LinkToSelectedOpportunity As ActContextMenuItem
#End Region

#Region "Menu: GroupActivityGrid - LinkToSelectedOpportunity"
    ''' <summary>
    ''' This is the group activities selected-opportunity item, closing the group trio.
    ''' </summary>
    Private WithEvents ctxGroupActivities_LinkToSelectedOpportunity As ActContextMenuItem

#End Region
#Region "Menu: CompanyHistoryGrid - LinkToSelectedOpportunity"

    ''' <summary>
    ''' The company trio matches the group trio item for item.
    ''' </summary>
    Private WithEvents ctxCompanyHistory_LinkToSelectedOpportunity As ActContextMenuItem
#End Region

#Region "Menu: CompanyNotesGrid - LinkToSelectedOpportunity"

    ''' <summary>
    ''' This is the company notes selected-opportunity item, second of the company trio.
    ''' </summary>
    Private WithEvents ctxCompanyNotes_LinkToSelectedOpportunity As ActContextMenuItem
#End Region

#Region "Menu: CompanyActivityGrid - LinkToSelectedOpportunity"
    ''' <summary>
    ''' This is the company activities selected-opportunity item, the ninth and last of its kind.
    ''' </summary>
    Private WithEvents ctxCompanyActivities_LinkToSelectedOpportunity As ActContextMenuItem

#End Region


#Region "Menu: ContactHistoryGrid - LinkToCompanyOfContact"

    ''' <summary>
    ''' LinkToCompanyOfContact items are declared only for the four contact grids: history, notes,
    ''' activities and opportunities. Group, company and opportunity grids have none. These items
    ''' have no Splitter field either.
    ''' </summary>
    Private WithEvents ctxContactHistory_LinkToCompanyOfContact As ActContextMenuItem
#End Region

#Region "Menu: ContactNotesGrid - LinkToCompanyOfContact"

    ''' <summary>
    ''' This is the contact notes counterpart of the history item above. The four company-of-contact
    ''' items share the ctxContact prefix and differ only in grid name.
    ''' </summary>
    Private WithEvents ctxContactNotes_LinkToCompanyOfContact As ActContextMenuItem

#End Region

#Region "Menu: ContactActivityGrid - LinkToCompanyOfContact"
    ''' <summary>
    ''' This is the company-of-contact item for the contact activities grid, third of the four.
    ''' </summary>
    Private WithEvents ctxContactActivities_LinkToCompanyOfContact As ActContextMenuItem

#End Region
#Region "Menu: ContactOpportunityGrid - LinkToCompanyOfContact"
    ''' <summary>
    ''' This is the only company-of-contact item whose grid has no selected-opportunity sibling,
    ''' unlike the other three contact grids.
    ''' </summary>
    Private WithEvents ctxContactOpportunity_LinkToCompanyOfContact As ActContextMenuItem

#End Region

#Region "Import/Export"

#End Region
#Region "New Class ExchangeObjects"
#End Region
#End Region
#Region "Class ContextMenuEnabler"
#End Region
#Region "Menu: GroupsListFiltered"

#End Region
    ''' <summary>
    ''' Starts as False, the default for a Boolean field, until it is assigned.
    ''' </summary>
    Private _Enabled As Boolean
End Class

End Namespace
