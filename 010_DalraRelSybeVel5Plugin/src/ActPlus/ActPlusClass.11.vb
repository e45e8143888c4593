Option Strict On
Option Explicit On

Imports Act.UI
Imports Act.UI.Widgets
Imports Act.Framework
Imports Act.Framework.IO
Imports Act.Framework.Data
Imports Act.Shared
Imports Act.Shared.Utilities
Imports Act.Shared.Objects
Imports Act.Shared.Objects.Validation
Imports Act.Shared.Windows.Forms
Imports Act.Shared.Diagnostics

Imports DalraRel.SybeVel5.Plugin.MenuItems

Imports System.Linq
Imports Microsoft.Win32
Imports MSReg4Lib
Imports System.Web

Namespace ActPlus
    Partial Public Class ActPlusClass
        Implements IPlugin, IHasErrorManager

#Region "Called by IPlugin.Activate"

#Region "Context Menus Footer Initialisation"

        ''' <summary>
        ''' Builds the Go to block for every supported view and detail tab. Each block is a
        ''' separator followed by Contact, Group, Company and, in most blocks, Opportunity, placed
        ''' by offsets from index. With index = 10, the separator is at 10, Contact at 11, Group at
        ''' 12, Company at 13 and Opportunity at 14. Every item is built with oActApp, so assign it
        ''' before calling. Calling this again replaces every field with a new instance, and the
        ''' previous items are no longer held here.
        ''' </summary>
        Private Sub InitContextMenuGoto(ByVal oMenuImage As Act.Shared.Windows.Forms.MenuImage, ByVal index As Integer)
            ' The opportunity list block has no Go to Opportunity entry. It stops at index + 3,
            ' while the task, calendar, history, notes and activities blocks run to index + 4.
            ctxOpportunityList_GotoSplitter1 = New ActContextMenuItem(oActApp)
            ' The field is assigned before the With block fills it in. If a property setter below
            ' throws, this field is left holding a partly configured item, and every field further
            ' down keeps whatever it held before the call.
            With ctxOpportunityList_GotoSplitter1
                ' The opportunity list block sets no TabPageName on any of its four entries, so
                ' View alone decides where they belong. The task view and calendar blocks follow
                ' the same rule, and only the detail view blocks add a tab name.
                .View = ActGlobal.ActView.OpportunityListView
                ' A text of "-" is the Windows Forms marker for a separator line. It opens the
                ' block at offset 0, ahead of the Go to entries.
                .Text = "-"
                ' Only the separators carry a Tag, and it repeats the field name as a literal
                ' string. Renaming the field leaves the Tag unchanged, so keep the two in step by
                ' hand.
                .Tag = "ctxOpportunityList_GotoSplitter1"
                ' Every entry in this method sets Index to -1. Placement is left to
                ' Relative_Index, so the order inside a block rests only on the offsets 0 to 4.
                .Index = -1
                ' Every block starts at the same index. Entries from different blocks share the
                ' same Relative_Index values and are kept apart only by View and, on detail views,
                ' TabPageName.
                .Relative_Index = index
                ' All entries in all blocks share the one MenuImage passed in, rather than each
                ' getting its own.
                .MenuImage = oMenuImage
            End With

            ' Go to Contact is a separate instance from the separator above it. The only things
            ' tying them together are the shared View and a Relative_Index exactly one higher.
            ctxOpportunityList_GotoContact = New ActContextMenuItem(oActApp)
            With ctxOpportunityList_GotoContact
                .View = ActGlobal.ActView.OpportunityListView
                ' The label string is read from ResACTPlus when this line runs and stored on the
                ' item. All 18 blocks read the same GotoContact key, so editing that one resource
                ' entry changes the Contact label in every block at once.
                .Text = ResACTPlus.GotoContact
                .Index = -1
                ' Contact is always index + 1, Group index + 2 and Company index + 3 in every
                ' block. Keep these offsets aligned if a block is reordered, so the entries appear
                ' in the same order in each view.
                .Relative_Index = index + 1
                ' Nothing checks oMenuImage. If it is Nothing, that value is stored on all 86
                ' items this method builds, and the method still completes.
                .MenuImage = oMenuImage
            End With

            ' Group is the second action entry of the block. With index = 10 it lands at 12, and
            ' the Go to Group entry of each of the 18 blocks is given the same 12.
            ctxOpportunityList_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxOpportunityList_GotoGroup
                .View = ActGlobal.ActView.OpportunityListView
                ' Every action label comes from ResACTPlus. The separators' "-" is the only text
                ' written as a literal.
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                ' There is no gap between offsets. Inserting an entry between Contact and Group
                ' means moving Group and every later entry of the block up by one to keep the
                ' order.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            ' Company is the last entry of this block. Anything added after it would take index +
            ' 4.
            ctxOpportunityList_GotoCompany = New ActContextMenuItem(oActApp)
            ' Every block has a Company entry, so 18 items in all carry index + 3, one per block.
            With ctxOpportunityList_GotoCompany
                .View = ActGlobal.ActView.OpportunityListView
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                ' This block covers offsets 0 to 3. With index = 10 it fills 10 through 13, and in
                ' this view nothing from this method uses 14.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' The task view block has all five entries, separator through Go to Opportunity, at
            ' offsets 0 to 4.
            ctxTaskView_GotoSplitter1 = New ActContextMenuItem(oActApp)
            ' The task view block is the first of the 14 blocks that end with Go to Opportunity.
            ' It covers the whole task view, with no tab name set.
            With ctxTaskView_GotoSplitter1
                .View = ActGlobal.ActView.TaskView
                .Text = "-"
                ' Every separator's Tag follows the pattern ctx, then the block name, then
                ' _GotoSplitter1, always equal to the field it is stored in. Searching for the
                ' string finds both the field and its Tag.
                .Tag = "ctxTaskView_GotoSplitter1"
                .Index = -1
                ' This separator gets the same Relative_Index as the opportunity list separator.
                ' The two are told apart only by their View values.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Contact follows the separator directly at offset 1, as in the opportunity list
            ' block. Both blocks produce the same order for their first four entries.
            ctxTaskView_GotoContact = New ActContextMenuItem(oActApp)
            With ctxTaskView_GotoContact
                .View = ActGlobal.ActView.TaskView
                .Text = ResACTPlus.GotoContact
                .Index = -1
                ' With index = 0 this entry sits at 1. The method adds offsets to whatever index
                ' it is given and never checks its range, so a negative index gives negative
                ' Relative_Index values throughout.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With


            ' Task view Group entry, offset 2. As with Contact, its label key is shared with the
            ' matching entry in every other block.
            ctxTaskView_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxTaskView_GotoGroup
                .View = ActGlobal.ActView.TaskView
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Task view Company entry, at offset 3, one below the Opportunity entry that closes
            ' this block.
            ctxTaskView_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxTaskView_GotoCompany
                .View = ActGlobal.ActView.TaskView
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' Opportunity is offset 4, the highest offset any entry here uses. An entry added
            ' after it needs index + 5.
            ctxTaskView_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxTaskView_GotoOpportunity
                .View = ActGlobal.ActView.TaskView
                ' GotoOpportunity is read by 14 entries: task view, calendar, and three tabs in
                ' each of the four detail views. The four blocks without this entry never read the
                ' key.
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                ' VB checks Integer overflow by default. With index = 2147483644, index + 3 still
                ' fits, but this first index + 4 of the method throws OverflowException. By then
                ' the opportunity list fields and the first four task view fields are already
                ' replaced, and this field holds a partly set item.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' The calendar block mirrors the task view block, with the same five entries at the
            ' same offsets under CalendarView.
            ctxCalendar_GotoSplitter1 = New ActContextMenuItem(oActApp)
            ' The calendar block starts like the others: a separator at offset 0 whose Tag repeats
            ' its own field name.
            With ctxCalendar_GotoSplitter1
                .View = ActGlobal.ActView.CalendarView
                .Text = "-"
                ' This Tag also matches its field name, ctxCalendar_GotoSplitter1. That keeps all
                ' 18 separator Tags distinct from one another.
                .Tag = "ctxCalendar_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Calendar Contact entry at offset 1. As in the task view, there is no TabPageName,
            ' because the calendar view is not split into tabs by this code.
            ctxCalendar_GotoContact = New ActContextMenuItem(oActApp)
            With ctxCalendar_GotoContact
                .View = ActGlobal.ActView.CalendarView
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Calendar Group entry. Its setup matches the task view Group entry line for line,
            ' apart from the View value.
            ctxCalendar_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxCalendar_GotoGroup
                .View = ActGlobal.ActView.CalendarView
                .Text = ResACTPlus.GotoGroup
                .Index = -1

                ' index + 2 here is the same value as every other Group entry. Only CalendarView
                ' keeps this entry apart from the task view's.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Calendar Company entry at index + 3.
            ctxCalendar_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxCalendar_GotoCompany
                .View = ActGlobal.ActView.CalendarView
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Closing entry of the calendar block. With index = 10 the calendar block fills 10
            ' through 14, the same range as the task view block.
            ctxCalendar_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxCalendar_GotoOpportunity
                .View = ActGlobal.ActView.CalendarView
                ' This is the second of the 14 entries that read GotoOpportunity.
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' From here on, entries target detail views, and TabPageName picks the tab within the
            ' view. Each detail view gets one full block per tab, each with its own separator and
            ' offsets restarting at index.
            ctxContactHistory_GotoSplitter1 = New ActContextMenuItem(oActApp)
            ' First of the 72 detail view items. Each of them sets TabPageName in addition to the
            ' properties used in the list, task and calendar blocks.
            With ctxContactHistory_GotoSplitter1
                ' Each of the four contact tab blocks uses ContactDetailView, so 19 items share
                ' this View, told apart by tab name and offset.
                .View = ActGlobal.ActView.ContactDetailView
                ' Tab names are plain string literals and are not checked at compile time. They
                ' must match the tab page names of the detail view exactly.
                .TabPageName = "historyTab"
                .Text = "-"
                .Tag = "ctxContactHistory_GotoSplitter1"
                .Index = -1
                ' Within the contact detail view, four separators carry this same Relative_Index,
                ' one on each of the history, notes, opportunity and activities tabs.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' The Contact entry repeats the tab name rather than taking it from the separator.
            ' Every entry in a detail block sets TabPageName on its own instance.
            ctxContactHistory_GotoContact = New ActContextMenuItem(oActApp)
            With ctxContactHistory_GotoContact
                .View = ActGlobal.ActView.ContactDetailView
                ' "historyTab" is typed out on every entry of the four history blocks, 20 times in
                ' all. A change to the tab's name means editing each copy.
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' History tab Group entry on the contact detail view, offset 2.
            ctxContactHistory_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxContactHistory_GotoGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' History tab Company entry, offset 3.
            ctxContactHistory_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxContactHistory_GotoCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' History tab Opportunity entry, offset 4. It closes the first of the four contact
            ' detail blocks.
            ctxContactHistory_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxContactHistory_GotoOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' The notes tab block repeats the history layout, with offsets 0 to 4 under
            ' "notesTab".
            ctxContactNotes_GotoSplitter1 = New ActContextMenuItem(oActApp)
            ' The notes block starts again at offset 0 with its own separator, rather than
            ' continuing the history block's offsets.
            With ctxContactNotes_GotoSplitter1
                .View = ActGlobal.ActView.ContactDetailView
                ' "notesTab" appears on 20 entries, five in each of the contact, group, company
                ' and opportunity detail views.
                .TabPageName = "notesTab"
                .Text = "-"
                .Tag = "ctxContactNotes_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Notes tab Contact entry. Only the TabPageName sets it apart from the history tab
            ' Contact entry at the same Relative_Index.
            ctxContactNotes_GotoContact = New ActContextMenuItem(oActApp)
            With ctxContactNotes_GotoContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Notes tab Group entry, offset 2.
            ctxContactNotes_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxContactNotes_GotoGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Notes tab Company entry, offset 3.
            ctxContactNotes_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxContactNotes_GotoCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Notes tab Opportunity entry, offset 4, the last of the contact notes block.
            ctxContactNotes_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxContactNotes_GotoOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' On opportunity tabs, the block again has no Go to Opportunity entry and ends at
            ' index + 3, as in the opportunity list.
            ctxContactOpportunity_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxContactOpportunity_GotoSplitter1
                .View = ActGlobal.ActView.ContactDetailView
                ' "opportunityTab" appears on 12 entries, four in each of the contact, group and
                ' company detail views. It is never paired with GotoOpportunity.
                .TabPageName = "opportunityTab"
                .Text = "-"
                .Tag = "ctxContactOpportunity_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Opportunity tab Contact entry on the contact detail view, offset 1.
            ctxContactOpportunity_GotoContact = New ActContextMenuItem(oActApp)
            With ctxContactOpportunity_GotoContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Opportunity tab Group entry, offset 2.
            ctxContactOpportunity_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxContactOpportunity_GotoGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' This is the last entry of the contact opportunity tab block.
            ctxContactOpportunity_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxContactOpportunity_GotoCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' The activities tab block has the full five entries, Opportunity included.
            ctxContactActivities_GotoSplitter1 = New ActContextMenuItem(oActApp)
            ' Activities tab separator, the fourth and last block of the contact detail view.
            With ctxContactActivities_GotoSplitter1
                .View = ActGlobal.ActView.ContactDetailView
                ' "activitiesTab" is used by 20 entries across the four detail views, spelled the
                ' same in each.
                .TabPageName = "activitiesTab"
                .Text = "-"
                .Tag = "ctxContactActivities_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Activities tab Contact entry, offset 1.
            ctxContactActivities_GotoContact = New ActContextMenuItem(oActApp)
            With ctxContactActivities_GotoContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Activities tab Group entry, offset 2.
            ctxContactActivities_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxContactActivities_GotoGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Activities tab Company entry, offset 3.
            ctxContactActivities_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxContactActivities_GotoCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Activities tab Opportunity entry, offset 4. After this, all 19 contact detail fields
            ' hold new items.
            ctxContactActivities_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxContactActivities_GotoOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' The group detail view repeats the contact detail layout tab for tab. It has history,
            ' notes and activities blocks with five entries, and an opportunity tab block with
            ' four.
            ctxGroupHistory_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxGroupHistory_GotoSplitter1
                ' GroupDetailView is shared by the 19 group detail items built in this part. That
                ' is the same count as the contact detail view.
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = "-"
                .Tag = "ctxGroupHistory_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Group history Contact entry. Its offsets match the contact history block, so both
            ' views show the entries in the same order.
            ctxGroupHistory_GotoContact = New ActContextMenuItem(oActApp)
            With ctxGroupHistory_GotoContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Group history Group entry, offset 2.
            ctxGroupHistory_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxGroupHistory_GotoGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Group history Company entry, offset 3.
            ctxGroupHistory_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxGroupHistory_GotoCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Group history Opportunity entry, offset 4.
            ctxGroupHistory_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxGroupHistory_GotoOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' The group notes block has all five entries, separator through Go to Opportunity, at
            ' offsets 0 to 4.
            ctxGroupNotes_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxGroupNotes_GotoSplitter1
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = "-"
                .Tag = "ctxGroupNotes_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Group notes Contact entry, offset 1.
            ctxGroupNotes_GotoContact = New ActContextMenuItem(oActApp)
            With ctxGroupNotes_GotoContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Group notes Group entry, offset 2.
            ctxGroupNotes_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxGroupNotes_GotoGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Group notes Company entry, offset 3.
            ctxGroupNotes_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxGroupNotes_GotoCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Group notes Opportunity entry, offset 4.
            ctxGroupNotes_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxGroupNotes_GotoOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' As on the contact detail view, this opportunity tab block stops at Go to Company.
            ctxGroupOpportunity_GotoSplitter1 = New ActContextMenuItem(oActApp)
            ' The group opportunity tab block holds four items, so with index = 10 it covers 10
            ' through 13 only.
            With ctxGroupOpportunity_GotoSplitter1
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"
                .Text = "-"
                .Tag = "ctxGroupOpportunity_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Group opportunity tab Contact entry, offset 1.
            ctxGroupOpportunity_GotoContact = New ActContextMenuItem(oActApp)
            With ctxGroupOpportunity_GotoContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Group opportunity tab Group entry, offset 2.
            ctxGroupOpportunity_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxGroupOpportunity_GotoGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Group opportunity tab Company entry, offset 3, the end of this block.
            ctxGroupOpportunity_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxGroupOpportunity_GotoCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' The group activities block is the last of the four group tabs and again holds all
            ' five entries.
            ctxGroupActivities_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxGroupActivities_GotoSplitter1
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = "-"
                .Tag = "ctxGroupActivities_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Group activities Contact entry, offset 1.
            ctxGroupActivities_GotoContact = New ActContextMenuItem(oActApp)
            With ctxGroupActivities_GotoContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Group activities Group entry, offset 2.
            ctxGroupActivities_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxGroupActivities_GotoGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Group activities Company entry, offset 3.
            ctxGroupActivities_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxGroupActivities_GotoCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Group activities Opportunity entry, offset 4. After this, all 19 group detail fields
            ' are replaced.
            ctxGroupActivities_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxGroupActivities_GotoOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' The company detail view follows the same four-tab layout as the contact and group
            ' detail views.
            ctxCompanyHistory_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxCompanyHistory_GotoSplitter1
                ' CompanyDetailView is shared by 19 items, in the same four tab blocks as the
                ' contact and group detail views.
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = "-"
                .Tag = "ctxCompanyHistory_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Company history Contact entry, offset 1.
            ctxCompanyHistory_GotoContact = New ActContextMenuItem(oActApp)
            With ctxCompanyHistory_GotoContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Company history Group entry, offset 2.
            ctxCompanyHistory_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxCompanyHistory_GotoGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Company history Company entry, offset 3.
            ctxCompanyHistory_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxCompanyHistory_GotoCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Company history Opportunity entry, offset 4.
            ctxCompanyHistory_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxCompanyHistory_GotoOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' The company notes block holds all five entries, with the separator at offset 0.
            ctxCompanyNotes_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxCompanyNotes_GotoSplitter1
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = "-"
                .Tag = "ctxCompanyNotes_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Company notes Contact entry, offset 1.
            ctxCompanyNotes_GotoContact = New ActContextMenuItem(oActApp)
            With ctxCompanyNotes_GotoContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Company notes Group entry, offset 2.
            ctxCompanyNotes_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxCompanyNotes_GotoGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Company notes Company entry, offset 3.
            ctxCompanyNotes_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxCompanyNotes_GotoCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Company notes Opportunity entry, offset 4.
            ctxCompanyNotes_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxCompanyNotes_GotoOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' The company opportunity tab block also ends at index + 3, with no Go to Opportunity
            ' entry.
            ctxCompanyOpportunity_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxCompanyOpportunity_GotoSplitter1
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"
                .Text = "-"
                .Tag = "ctxCompanyOpportunity_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Company opportunity tab Contact entry, offset 1.
            ctxCompanyOpportunity_GotoContact = New ActContextMenuItem(oActApp)
            With ctxCompanyOpportunity_GotoContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Company opportunity tab Group entry, offset 2.
            ctxCompanyOpportunity_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxCompanyOpportunity_GotoGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Company opportunity tab Company entry, offset 3. It is the last of the 12
            ' opportunityTab items.
            ctxCompanyOpportunity_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxCompanyOpportunity_GotoCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' The company activities block holds all five entries and completes the 19 company
            ' detail items.
            ctxCompanyActivities_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxCompanyActivities_GotoSplitter1
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = "-"
                .Tag = "ctxCompanyActivities_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Company activities Contact entry, offset 1.
            ctxCompanyActivities_GotoContact = New ActContextMenuItem(oActApp)
            With ctxCompanyActivities_GotoContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Company activities Group entry, offset 2.
            ctxCompanyActivities_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxCompanyActivities_GotoGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Company activities Company entry, offset 3.
            ctxCompanyActivities_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxCompanyActivities_GotoCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Company activities Opportunity entry, offset 4.
            ctxCompanyActivities_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxCompanyActivities_GotoOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' The opportunity detail view gets blocks for history, notes and activities only, with
            ' no opportunity tab block. Each of these three blocks still includes Go to
            ' Opportunity at index + 4.
            ctxOpportunityHistory_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxOpportunityHistory_GotoSplitter1
                ' OpportunityDetailView is shared by 15 items, five on each of the history, notes
                ' and activities tabs.
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                .Text = "-"
                .Tag = "ctxOpportunityHistory_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Opportunity history Contact entry, offset 1.
            ctxOpportunityHistory_GotoContact = New ActContextMenuItem(oActApp)
            With ctxOpportunityHistory_GotoContact
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Opportunity history Group entry, offset 2.
            ctxOpportunityHistory_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxOpportunityHistory_GotoGroup
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Opportunity history Company entry, offset 3.
            ctxOpportunityHistory_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxOpportunityHistory_GotoCompany
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Opportunity history Opportunity entry, offset 4.
            ctxOpportunityHistory_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxOpportunityHistory_GotoOpportunity
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' The opportunity notes block has all five entries, at offsets 0 to 4.
            ctxOpportunityNotes_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxOpportunityNotes_GotoSplitter1
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = "-"
                .Tag = "ctxOpportunityNotes_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Opportunity notes Contact entry, offset 1.
            ctxOpportunityNotes_GotoContact = New ActContextMenuItem(oActApp)
            With ctxOpportunityNotes_GotoContact
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Opportunity notes Group entry, offset 2.
            ctxOpportunityNotes_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxOpportunityNotes_GotoGroup
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Opportunity notes Company entry, offset 3.
            ctxOpportunityNotes_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxOpportunityNotes_GotoCompany
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Opportunity notes Opportunity entry, offset 4.
            ctxOpportunityNotes_GotoOpportunity = New ActContextMenuItem(oActApp)
            With ctxOpportunityNotes_GotoOpportunity
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.GotoOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' This is the last block built. Every block in this method uses the same index, so no
            ' block depends on the order in which the blocks are created here.
            ctxOpportunityActivities_GotoSplitter1 = New ActContextMenuItem(oActApp)
            With ctxOpportunityActivities_GotoSplitter1
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"
                .Text = "-"
                .Tag = "ctxOpportunityActivities_GotoSplitter1"
                .Index = -1
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Opportunity activities Contact entry, offset 1.
            ctxOpportunityActivities_GotoContact = New ActContextMenuItem(oActApp)
            With ctxOpportunityActivities_GotoContact
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Opportunity activities Group entry, offset 2.
            ctxOpportunityActivities_GotoGroup = New ActContextMenuItem(oActApp)
            With ctxOpportunityActivities_GotoGroup
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Opportunity activities Company entry, offset 3.
            ctxOpportunityActivities_GotoCompany = New ActContextMenuItem(oActApp)
            With ctxOpportunityActivities_GotoCompany
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.GotoCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' The final item of the method. Once it is set, all 86 fields hold new items: 18
            ' separators and 68 action entries. Within this method the items are only created,
            ' configured and stored in fields.
            ctxOpportunityActivities_GotoOpportunity = New ActContextMenuItem(oActApp)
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
