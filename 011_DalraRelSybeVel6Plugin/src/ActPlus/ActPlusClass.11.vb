Imports Act
Imports Act.Support
Imports Microsoft.VisualBasic
Imports System.Text.RegularExpressions

Imports DalraRel.SybeVel6.Plugin.MenuItems.ListView
Imports DalraRel.SybeVel6.Plugin.MenuItems.MainMenu
Imports DalraRel.SybeVel6.Plugin.MenuItems.Context

Namespace ActPlus
Partial Public Class ActPlusClass
    Implements IPlugin, IHasErrorManager

#Region " Plugin-Properties "


#Region " Init ContextMenu "

    ''' <summary>
    ''' Builds every "go to" entry for the right-click menus: the opportunity list, the task list,
    ''' the calendar, and four tabs of the contact, group, company and opportunity detail views.
    ''' Each menu gets a splitter followed by its entries at consecutive offsets from index. With
    ''' index = 5, the splitter sits at 5, Contact at 6, Group at 7, Company at 8 and Opportunity at
    ''' 9. The same index is used for every menu, so all of them put the block at the same offset.
    ''' Each call creates new items and overwrites these fields. Items from an earlier call are then
    ''' no longer held by them.
    ''' </summary>
    Private Sub InitContextMenuGoto(ByVal oMenuImage As Act.Shared.Windows.Forms.MenuImage, ByVal index As Integer)

        '-------------------------------------------------------------------
        ' Opportunity list
        ctxOpportunityList_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' The With statement works on the object the field refers to after the assignment just
        ' above it. Every property set inside therefore goes to the item just created and never to
        ' an item left in the field by an earlier call.
        With ctxOpportunityList_GotoSplitter1
            ' View picks the host view the item belongs to. The opportunity list, task list and
            ' calendar blocks set View but no TabPageName, so their items are tied to the whole
            ' view rather than to one tab of it.
            .View = ActGlobal.ActView.OpportunityListView
            ' The text "-" is the usual Windows Forms marker for a separator line, not a visible
            ' caption. This is the only item in each block that sets no resource string.
            .Text = "-"
            ' Only the splitters get a Tag, and it holds the field's own name. None of the entries
            ' below carry a Tag. A new splitter should follow the same naming so each Tag stays
            ' distinct across views and tabs.
            .Tag = "ctxOpportunityList_GotoSplitter1"
            ' Every item in this method sets Index to -1 and carries its place in Relative_Index.
            ' A new item should follow the same pair so it is positioned like the rest.
            .Index = -1
            ' The splitter always takes index itself, and the entries follow at index + 1 upward.
            ' When adding, removing or reordering an entry, shift the offsets of the entries after
            ' it. Otherwise two items in the same menu share an offset, or a gap opens in the
            ' block.
            .Relative_Index = index
            ' All items share the one oMenuImage passed in. They are also all built with the
            ' oActApp field as it stands when this method runs, so that field must already be
            ' assigned.
            .MenuImage = oMenuImage
        End With

        ' The opportunity list block holds four items: the splitter above plus Contact, Group and
        ' Company. With index = 0 they take offsets 0, 1, 2 and 3, and offset 4 stays unused in
        ' this menu.
        ctxOpportunityList_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityList_GotoContact
            .View = ActGlobal.ActView.OpportunityListView
            ' Captions come from the ResACTPlus resources. The same four strings (GotoContact,
            ' GotoGroup, GotoCompany, GotoOpportunity) are reused across every view and tab.
            .Text = ResACTPlus.GotoContact
            .Index = -1
            ' The Contact entry is always the first one after the splitter.
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ' Removing this Group entry would leave offset index + 2 empty in the opportunity list,
        ' unless Company were moved down from index + 3 to take its place.
        ctxOpportunityList_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityList_GotoGroup
            .View = ActGlobal.ActView.OpportunityListView
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            ' The Group entry is always second after the splitter.
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ' The opportunity list stops at index + 3 and has no Opportunity entry. Its block
        ' therefore spans four offsets, not the five the other menus use.
        ctxOpportunityList_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityList_GotoCompany
            .View = ActGlobal.ActView.OpportunityListView
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            ' The Company entry is always third after the splitter. In the opportunity list it is
            ' also the last entry.
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With


        '-------------------------------------------------------------------
        ' Call Task/ToDo
        ctxTaskView_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' The task list block has five items at index through index + 4. With index = 10 the
        ' splitter takes 10, Contact 11, Group 12, Company 13 and Opportunity 14.
        With ctxTaskView_GotoSplitter1
            .View = ActGlobal.ActView.TaskView
            .Text = "-"
            .Tag = "ctxTaskView_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With

        ' Contact takes index + 1 here, just as in the opportunity list. In every menu this method
        ' builds, the entry right after the splitter is Contact.
        ctxTaskView_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxTaskView_GotoContact
            .View = ActGlobal.ActView.TaskView
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxTaskView_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxTaskView_GotoGroup
            .View = ActGlobal.ActView.TaskView
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ' Company sits at index + 3 in every block of the method, whether or not an Opportunity
        ' entry follows it.
        ctxTaskView_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxTaskView_GotoCompany
            .View = ActGlobal.ActView.TaskView
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ' The task list has all four entries, unlike the opportunity list above it. Opportunity
        ' takes the last offset, index + 4.
        ctxTaskView_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxTaskView_GotoOpportunity
            .View = ActGlobal.ActView.TaskView
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            ' This is the highest offset used anywhere in this method. Every block fits within
            ' index to index + 4.
            .Relative_Index = index + 4
            ' Nothing checks index before these additions. A negative index gives negative
            ' offsets: index = -2 spreads the block over -2 to 2. An index above Integer.MaxValue
            ' - 4 makes index + 4 overflow, which raises an OverflowException unless integer
            ' overflow checks are turned off for the project.
            .MenuImage = oMenuImage
        End With

        '-------------------------------------------------------------------
        ' Call Task/Calendar
        ctxCalendar_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' Like the task list, the calendar is a whole view, and none of its five items sets a
        ' TabPageName.
        With ctxCalendar_GotoSplitter1
            .View = ActGlobal.ActView.CalendarView
            .Text = "-"
            .Tag = "ctxCalendar_GotoSplitter1"
            .Index = -1
            ' The calendar block mirrors the task list block, with the same five items at the same
            ' offsets.
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxCalendar_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCalendar_GotoContact
            .View = ActGlobal.ActView.CalendarView
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxCalendar_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCalendar_GotoGroup
            .View = ActGlobal.ActView.CalendarView
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxCalendar_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCalendar_GotoCompany
            .View = ActGlobal.ActView.CalendarView
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ' Once the calendar block is done, the three whole-view menus hold 14 items between them:
        ' 4 in the opportunity list, 5 in the task list and 5 in the calendar.
        ctxCalendar_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCalendar_GotoOpportunity
            .View = ActGlobal.ActView.CalendarView
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        '-------------------------------------------------------------------
        ' Contact
        ctxContactHistory_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' The detail-view blocks repeat one layout per tab: splitter, Contact, Group, Company,
        ' then Opportunity where present. Only View and TabPageName change between them.
        With ctxContactHistory_GotoSplitter1
            ' From here on each detail view is split by tab, and every tab block has its own
            ' splitter at offset index. The contact view therefore gets four splitters in all, one
            ' for each of its tabs.
            .View = ActGlobal.ActView.ContactDetailView
            ' TabPageName narrows the item from the whole view to one tab of it. The name is a
            ' plain string, so a misspelling is not caught by the compiler. The four names used
            ' here are "historyTab", "notesTab", "opportunityTab" and "activitiesTab". The same
            ' strings repeat in the group, company and opportunity blocks.
            .TabPageName = "historyTab"
            .Text = "-"
            .Tag = "ctxContactHistory_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ' The contact history tab has five items. With index = 3 the splitter sits at 3, Contact
        ' at 4, Group at 5, Company at 6 and Opportunity at 7.
        ctxContactHistory_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactHistory_GotoContact
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxContactHistory_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactHistory_GotoGroup
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxContactHistory_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactHistory_GotoCompany
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ' Opportunity closes the history tab at index + 4. This gives the tab the same five-item
        ' length as the task list and calendar blocks.
        ctxContactHistory_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactHistory_GotoOpportunity
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        ' Notes tab of the contact view. This block has the full five items, index to index + 4.
        ctxContactNotes_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' Each item in this block pairs View ContactDetailView with TabPageName "notesTab". A
        ' copied item that kept "historyTab" would leave the history tab with two items carrying
        ' the same View, tab name and offset, and this tab with a gap.
        With ctxContactNotes_GotoSplitter1
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "notesTab"
            .Text = "-"
            .Tag = "ctxContactNotes_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxContactNotes_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactNotes_GotoContact
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxContactNotes_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactNotes_GotoGroup
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxContactNotes_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactNotes_GotoCompany
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ctxContactNotes_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactNotes_GotoOpportunity
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        ' The opportunity tab of the contact view ends at Company (index + 3) and has no
        ' Opportunity entry. The group and company opportunity tabs follow the same pattern.
        ctxContactOpportunity_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' With index = 0 the four items of this tab sit at 0, 1, 2 and 3, while the notes tab
        ' before it and the activities tab after it both reach 4.
        With ctxContactOpportunity_GotoSplitter1
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "opportunityTab"
            .Text = "-"
            .Tag = "ctxContactOpportunity_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxContactOpportunity_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactOpportunity_GotoContact
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "opportunityTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxContactOpportunity_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactOpportunity_GotoGroup
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "opportunityTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ' This is the last entry of the contact opportunity tab block.
        ctxContactOpportunity_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactOpportunity_GotoCompany
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "opportunityTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ' Activities tab of the contact view. This block has the full five items, index to index +
        ' 4.
        ctxContactActivities_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' After this block the contact detail view holds 19 items: 5 on history, 5 on notes, 4 on
        ' the opportunity tab and 5 on activities.
        With ctxContactActivities_GotoSplitter1
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "activitiesTab"
            .Text = "-"
            .Tag = "ctxContactActivities_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxContactActivities_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactActivities_GotoContact
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxContactActivities_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactActivities_GotoGroup
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxContactActivities_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactActivities_GotoCompany
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ctxContactActivities_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxContactActivities_GotoOpportunity
            .View = ActGlobal.ActView.ContactDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        '-------------------------------------------------------------------
        ' Group
        ctxGroupHistory_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' The group detail view has the same four tab blocks as the contact view. The group
        ' opportunity tab again stops at Company.
        With ctxGroupHistory_GotoSplitter1
            ' Every item in the group section sets View to GroupDetailView. Copying a contact
            ' block here without changing View would leave the contact view with two items at the
            ' same tab and offset, and the group view with a gap.
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "historyTab"
            .Text = "-"
            .Tag = "ctxGroupHistory_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ' The group history tab repeats the contact history layout exactly. With index = 7 its
        ' items run from 7 for the splitter to 11 for Opportunity.
        ctxGroupHistory_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupHistory_GotoContact
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ' The Group entry also appears inside the group view itself, at index + 2 as everywhere
        ' else. No detail view omits the entry matching its own view. The only entry ever left out
        ' is Opportunity, in the opportunity list and in the three opportunityTab blocks.
        ctxGroupHistory_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupHistory_GotoGroup
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxGroupHistory_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupHistory_GotoCompany
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ctxGroupHistory_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupHistory_GotoOpportunity
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        ' The notes tab of the group view has five items from index to index + 4, laid out like
        ' the contact notes tab.
        ctxGroupNotes_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupNotes_GotoSplitter1
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "notesTab"
            .Text = "-"
            .Tag = "ctxGroupNotes_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxGroupNotes_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupNotes_GotoContact
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxGroupNotes_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupNotes_GotoGroup
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxGroupNotes_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupNotes_GotoCompany
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ctxGroupNotes_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupNotes_GotoOpportunity
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        ' The group opportunity tab has four items. With index = 2 they sit at 2, 3, 4 and 5, one
        ' short of the group history and notes tabs, which reach 6.
        ctxGroupOpportunity_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupOpportunity_GotoSplitter1
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "opportunityTab"
            .Text = "-"
            .Tag = "ctxGroupOpportunity_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxGroupOpportunity_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupOpportunity_GotoContact
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "opportunityTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxGroupOpportunity_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupOpportunity_GotoGroup
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "opportunityTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ' This is the last entry of the group opportunity tab block, at index + 3.
        ctxGroupOpportunity_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupOpportunity_GotoCompany
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "opportunityTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ' The activities tab is the last of the group view's four tab blocks. Together with the
        ' tabs before it, the group view holds 19 items, like the contact view.
        ctxGroupActivities_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupActivities_GotoSplitter1
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "activitiesTab"
            .Text = "-"
            .Tag = "ctxGroupActivities_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxGroupActivities_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupActivities_GotoContact
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxGroupActivities_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupActivities_GotoGroup
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxGroupActivities_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupActivities_GotoCompany
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ctxGroupActivities_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxGroupActivities_GotoOpportunity
            .View = ActGlobal.ActView.GroupDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With


        '-------------------------------------------------------------------
        ' Company
        ctxCompanyHistory_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' The company detail view has the same four tab blocks. The company opportunity tab again
        ' stops at Company.
        With ctxCompanyHistory_GotoSplitter1
            ' The company section repeats the same four tab blocks. With index = 20, each full tab
            ' spans 20 to 24 and the opportunity tab spans 20 to 23.
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "historyTab"
            .Text = "-"
            .Tag = "ctxCompanyHistory_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxCompanyHistory_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyHistory_GotoContact
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxCompanyHistory_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyHistory_GotoGroup
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxCompanyHistory_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyHistory_GotoCompany
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ctxCompanyHistory_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyHistory_GotoOpportunity
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        ' The notes tab of the company view has five items at index to index + 4, matching the
        ' contact and group notes tabs offset for offset.
        ctxCompanyNotes_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyNotes_GotoSplitter1
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "notesTab"
            .Text = "-"
            .Tag = "ctxCompanyNotes_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxCompanyNotes_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyNotes_GotoContact
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxCompanyNotes_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyNotes_GotoGroup
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxCompanyNotes_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyNotes_GotoCompany
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ctxCompanyNotes_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyNotes_GotoOpportunity
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        ' The company opportunity tab has four items ending at index + 3. The three opportunityTab
        ' blocks are the only detail-view blocks with fewer than five items.
        ctxCompanyOpportunity_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyOpportunity_GotoSplitter1
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "opportunityTab"
            .Text = "-"
            .Tag = "ctxCompanyOpportunity_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxCompanyOpportunity_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyOpportunity_GotoContact
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "opportunityTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxCompanyOpportunity_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyOpportunity_GotoGroup
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "opportunityTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ' This is the last entry of the company opportunity tab block, at index + 3.
        ctxCompanyOpportunity_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyOpportunity_GotoCompany
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "opportunityTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ' The activities tab of the company view has five items. After it the company view, like
        ' the contact and group views, holds 19 items.
        ctxCompanyActivities_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyActivities_GotoSplitter1
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "activitiesTab"
            .Text = "-"
            .Tag = "ctxCompanyActivities_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxCompanyActivities_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyActivities_GotoContact
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxCompanyActivities_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyActivities_GotoGroup
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxCompanyActivities_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyActivities_GotoCompany
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ' Opportunity closes the company section. The contact, group and company sections together
        ' add 57 items, 19 per view.
        ctxCompanyActivities_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxCompanyActivities_GotoOpportunity
            .View = ActGlobal.ActView.CompanyDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        '-------------------------------------------------------------------
        ' Opportunities
        ctxOpportunityHistory_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        ' The opportunity detail view has history, notes and activities blocks but no
        ' opportunityTab block. Within this method, opportunityTab entries exist only for the
        ' contact, group and company views.
        With ctxOpportunityHistory_GotoSplitter1
            ' The opportunity detail section has three tab blocks of five items each, 15 items in
            ' all, and no four-item block.
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "historyTab"
            .Text = "-"
            .Tag = "ctxOpportunityHistory_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ' With index = 1, the history tab of the opportunity view runs from the splitter at 1 to
        ' Opportunity at 5.
        ctxOpportunityHistory_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityHistory_GotoContact
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxOpportunityHistory_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityHistory_GotoGroup
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxOpportunityHistory_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityHistory_GotoCompany
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ' Unlike the opportunity list, the opportunity detail tabs do include an Opportunity entry
        ' at index + 4.
        ctxOpportunityHistory_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityHistory_GotoOpportunity
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "historyTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        ' The notes tab is the second of the opportunity view's three tab blocks and again spans
        ' index through index + 4.
        ctxOpportunityNotes_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityNotes_GotoSplitter1
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "notesTab"
            .Text = "-"
            .Tag = "ctxOpportunityNotes_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxOpportunityNotes_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityNotes_GotoContact
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxOpportunityNotes_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityNotes_GotoGroup
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxOpportunityNotes_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityNotes_GotoCompany
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ctxOpportunityNotes_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityNotes_GotoOpportunity
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "notesTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

        ' The activities tab of the opportunity view is the last block this method builds. Its
        ' items sit at the same offsets as the history and notes tabs above.
        ctxOpportunityActivities_GotoSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityActivities_GotoSplitter1
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "activitiesTab"
            .Text = "-"
            .Tag = "ctxOpportunityActivities_GotoSplitter1"
            .Index = -1
            .Relative_Index = index
            .MenuImage = oMenuImage
        End With
        ctxOpportunityActivities_GotoContact = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityActivities_GotoContact
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoContact
            .Index = -1
            .Relative_Index = index + 1
            .MenuImage = oMenuImage
        End With

        ctxOpportunityActivities_GotoGroup = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityActivities_GotoGroup
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoGroup
            .Index = -1
            .Relative_Index = index + 2
            .MenuImage = oMenuImage
        End With

        ctxOpportunityActivities_GotoCompany = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityActivities_GotoCompany
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoCompany
            .Index = -1
            .Relative_Index = index + 3
            .MenuImage = oMenuImage
        End With

        ' This is the last item of the method. Counting all blocks, one call creates 86 items,
        ' each stored in its own field: 18 splitters and 68 entries.
        ctxOpportunityActivities_GotoOpportunity = New MenuItems.ActContextMenuItem(oActApp)
        With ctxOpportunityActivities_GotoOpportunity
            .View = ActGlobal.ActView.OpportunityDetailView
            .TabPageName = "activitiesTab"
            .Text = ResACTPlus.GotoOpportunity
            .Index = -1
            .Relative_Index = index + 4
            .MenuImage = oMenuImage
        End With

    End Sub

#End Region

#End Region

End Class
End Namespace
