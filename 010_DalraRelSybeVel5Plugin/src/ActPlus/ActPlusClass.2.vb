' Holds the event-bound state of the plugin class, which implements Act.Framework.IPlugin and
' IHasErrorManager: a reference to the host application and a set of context menu items, one field
' per item. Because the class is partial, these private fields are shared with every other part of
' it. All of them are declared WithEvents, so handlers can attach to them through Handles clauses.
Imports Act.Shared
Imports Act.Shared.Windows.Forms
Imports Act.Shared.Collections
Imports Act.Framework
Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Entities.Views
Imports Act.UI.Companies.Views
Imports Act.UI.Opportunities.Views
Imports Act.UI.Lookups.Views
Imports Act.UI.Groups.Views
Imports Act.UI.Activities.Views
Imports Act.UI.Calendar.Views
Imports Act.UI.Tickets.Views
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Act.Shared.Utilities

Namespace ActPlus
    Partial Public Class ActPlusClass
        Implements Act.Framework.IPlugin, IHasErrorManager

        ''' <summary>
        ''' Being WithEvents, handlers bound to this field follow whatever instance it holds:
        ''' assigning a new application object moves the subscriptions to it, and assigning Nothing
        ''' drops them.
        ''' </summary>
        Private WithEvents oActApp As Act.UI.ActApplication
        ''' <summary>
        ''' Group lists and company lists get three items each, so six fields cover both lists.
        ''' </summary>
        Private WithEvents ctxMenuSelectedGroups As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxMenuNotSelectedGroups As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxMenuContactsGroup As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxMenuSelectedCompanies As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxMenuNotSelectedCompanies As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxMenuContactsCompany As Plugin.MenuItems.ActContextMenuItem

        ''' <summary>
        ''' The remaining items are grouped per view. The opportunity list has three, and the task
        ''' view, calendar and contact history have four each, adding an opportunity entry. Contact
        ''' notes has two.
        ''' </summary>
        Private WithEvents ctxOpportunityList_GotoContact As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxOpportunityList_GotoGroup As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxOpportunityList_GotoCompany As Plugin.MenuItems.ActContextMenuItem

        Private WithEvents ctxTaskView_GotoContact As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxTaskView_GotoGroup As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxTaskView_GotoCompany As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxTaskView_GotoOpportunity As Plugin.MenuItems.ActContextMenuItem

        Private WithEvents ctxCalendar_GotoContact As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCalendar_GotoGroup As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCalendar_GotoCompany As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxCalendar_GotoOpportunity As Plugin.MenuItems.ActContextMenuItem

        Private WithEvents ctxContactHistory_GotoContact As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxContactHistory_GotoGroup As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxContactHistory_GotoCompany As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxContactHistory_GotoOpportunity As Plugin.MenuItems.ActContextMenuItem

        Private WithEvents ctxContactNotes_GotoContact As Plugin.MenuItems.ActContextMenuItem
        Private WithEvents ctxContactNotes_GotoGroup As Plugin.MenuItems.ActContextMenuItem
    End Class

End Namespace
