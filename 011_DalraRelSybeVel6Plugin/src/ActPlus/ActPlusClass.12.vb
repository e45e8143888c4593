Option Explicit On

Imports Act.Shared.Windows.Forms
Imports DalraRel.SybeVel6.Plugin.Controls
Imports System.Windows.Forms
Imports Act.Shared
Imports Act.Framework
Imports Act.Shared.Utilities

Namespace ActPlus

    Partial Public Class ActPlusClass
        Implements IPlugin, IHasErrorManager

#Region "Add Context Menu"

        ''' <summary>
        ''' Builds every "link to" context-menu item this add-in uses. Each list view, the calendar
        ''' and each tab of the contact, group, company and opportunity detail views gets its own
        ''' separator and a run of entries, all stored in class fields. The same index starts every
        ''' block, so each block begins at the same offset in its own menu.
        ''' </summary>
        Private Sub InitContextMenuLinkTo(ByVal oMenuImage As MenuImage, ByVal index As Integer)


            ' Each item is created and stored in its field first, and only then configured inside
            ' the With block, so the block below works on the instance the field already holds.
            ' The constructor reads the class field oActApp at that moment, and every item built
            ' in this method receives that same reference.
            ctxOpportunityList_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The With expression is evaluated once, so each assignment inside the block goes to
            ' the object just stored in ctxOpportunityList_LinkToSplitter1 without reading the
            ' field again.
            With ctxOpportunityList_LinkToSplitter1
                ' List and calendar items are tied to a view only; unlike the detail-view items
                ' further down, they set no TabPageName.
                .View = ActGlobal.ActView.OpportunityListView

                ' The "-" text is what makes this item the separator rather than a link entry.
                .Text = "-"
                ' Only the separators in this method set a Tag; the link entries leave it unset.
                .Tag = "ctxOpportunityList_LinkToSplitter1"
                ' Every item in this method sets Index to -1 and gives its place only through
                ' Relative_Index.
                .Index = -1
                ' Each block uses its own offsets from index. The separator takes index + 0 and
                ' the entries follow with no gaps. For example, with index = 20 this menu gets the
                ' separator at 20 and contact, group and company at 21, 22 and 23. Adding an entry
                ' in the middle of a block means renumbering every later entry in that block only.
                .Relative_Index = index
                ' Every item, separator or entry, shares the single oMenuImage passed in.
                .MenuImage = oMenuImage
            End With
            ' The opportunity list has no "current opportunity" entry, so its run stops at index +
            ' 3.
            ctxOpportunityList_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            ' The opportunity-list, task-view and calendar blocks all carry this same contact
            ' entry with the same caption and the same offset. View is the only property that
            ' differs between the three.
            With ctxOpportunityList_LinkToCurrentContact
                ' OpportunityListView is used by this block and nowhere else in the method, so the
                ' opportunity list gets four items in all: a separator and three link entries.
                .View = ActGlobal.ActView.OpportunityListView

                ' Captions come from ResACTPlus, so every menu showing this kind of entry uses the
                ' same resource string.
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' The contact entry takes index + 1 in every block of this method, whatever the
                ' view or tab, so with index = 0 it is 1 and with index = 8 it is 9.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' The group entry follows the contact entry in every block, always exactly one offset
            ' after it, so the two are never separated by another entry.
            ctxOpportunityList_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityList_LinkToCurrentGroup
                .View = ActGlobal.ActView.OpportunityListView

                ' LinkToCurrentGroup is the one caption used by every group entry in this method;
                ' changing that resource renames the group entry in every view and tab at once.
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 5 this resolves to 7. The group entry sits at index + 2 in every
                ' block, list or tab alike, so only index decides its absolute value.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' A second call to this method replaces this field, like every other field assigned
            ' here, with a fresh instance; code that kept the earlier instance still holds the old
            ' one.
            ctxOpportunityList_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityList_LinkToCurrentCompany
                .View = ActGlobal.ActView.OpportunityListView

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' This is the highest offset in the opportunity-list block. In the task-view and
                ' calendar blocks the next slot, index + 4, holds the current-opportunity entry
                ' instead.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' The task view carries the same contact, group and company entries as the opportunity
            ' list. It adds "current opportunity" at index + 4, so its run ends one later.
            ctxTaskView_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The task-view block is built from five items in a row, each one assigned to its
            ' field before the next is created, so if a constructor throws, the later fields keep
            ' their previous values.
            With ctxTaskView_LinkToSplitter1
                ' As with the opportunity list, no TabPageName is set here, so View alone
                ' identifies which menu these five items belong to.
                .View = ActGlobal.ActView.TaskView

                .Text = "-"
                .Tag = "ctxTaskView_LinkToSplitter1"
                .Index = -1
                ' The task-view separator takes the same value as the opportunity-list separator;
                ' the two items differ only in View, Tag and the field they are stored in.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' The contact, group and company entries of the task view are built exactly like those
            ' of the opportunity list, with only View changed to TaskView.
            ctxTaskView_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxTaskView_LinkToCurrentContact
                .View = ActGlobal.ActView.TaskView

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 12 this is 13, the first link entry after the task-view separator
                ' at 12.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            ' Same caption and same offset as the group entry of the opportunity list above; only
            ' the View value tells them apart.
            ctxTaskView_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxTaskView_LinkToCurrentGroup
                .View = ActGlobal.ActView.TaskView

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 12 this is 14, directly after the contact entry at 13.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Company entry of the task view; its caption and its offset, index + 3, match the
            ' company entry of every other block in this method.
            ctxTaskView_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxTaskView_LinkToCurrentCompany
                .View = ActGlobal.ActView.TaskView

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 12 the task-view block runs from 12 to 16, and this company entry
                ' takes 15.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' This is the last task-view entry; a new task-view entry goes at index + 5.
            ctxTaskView_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            ' This entry is what makes the task-view block one item longer than the
            ' opportunity-list block, five items against four.
            With ctxTaskView_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.TaskView

                ' LinkToCurrentOpportunity appears in the task view, the calendar and the history,
                ' notes and activities tabs of every detail view, and in no opportunity tab or
                ' opportunity-list block.
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' The slot index + 4 does not mean the same thing in every block: here it is
                ' current opportunity, while on the contact opportunity tab it holds the
                ' company-of-contact entry.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' The calendar block mirrors the task-view block entry for entry and offset for
            ' offset; a change to one usually needs the same change to the other.
            ctxCalendar_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCalendar_LinkToSplitter1
                ' CalendarView is the third and last view here that gets a block without a
                ' TabPageName; every block after this one sets a tab name on each of its items.
                .View = ActGlobal.ActView.CalendarView

                .Text = "-"
                .Tag = "ctxCalendar_LinkToSplitter1"
                .Index = -1
                ' Nothing in this method checks index. With index = 30 the calendar block covers
                ' 30 to 34, and with index = -3 this separator gets -3 and its entries -2 through
                ' 1.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Field names join the ctx prefix, the view or tab and the entry name. Because
            ' captions and offsets repeat across blocks, the field name is the clearest way to
            ' tell two items apart in this code.
            ctxCalendar_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCalendar_LinkToCurrentContact
                .View = ActGlobal.ActView.CalendarView

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 30 this is 31, the same offset the task-view contact entry gets
                ' from the same index.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            ' Group entry of the calendar block, built exactly like the task-view group entry with
            ' only View changed.
            ctxCalendar_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCalendar_LinkToCurrentGroup
                .View = ActGlobal.ActView.CalendarView

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 30 this is 32; the calendar block keeps the contact, group, company
                ' order of the two list blocks above.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Company entry of the calendar block; this item and the task-view company entry
            ' differ only in View and in the field that holds them.
            ctxCalendar_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCalendar_LinkToCurrentCompany
                .View = ActGlobal.ActView.CalendarView

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 30 this is 33.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Last calendar item. Both the task-view and the calendar runs stop at index + 4, one
            ' past the last offset of the opportunity list.
            ctxCalendar_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCalendar_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.CalendarView

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 30 this resolves to 34, which closes the calendar block.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' From here on each detail-view tab is a separate menu: its own separator, its own
            ' entries and offsets that restart at index. The tab is chosen only by the TabPageName
            ' string. The same four names ("historyTab", "notesTab", "opportunityTab",
            ' "activitiesTab") are repeated for every detail view, so a renamed tab has to be
            ' changed in every block that uses it.
            ctxContactHistory_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The detail-view blocks that start here each set two properties to choose their menu,
            ' View and TabPageName, where the three blocks above set View only.
            With ctxContactHistory_LinkToSplitter1
                ' ContactDetailView is shared by four blocks in a row: the history, notes,
                ' opportunity and activities tabs. The TabPageName set next is what separates
                ' them.
                .View = ActGlobal.ActView.ContactDetailView
                ' The tab name is a plain string literal; nothing in this method checks it against
                ' an actual tab, so a misspelled name still compiles.
                .TabPageName = "historyTab"

                .Text = "-"
                .Tag = "ctxTaskView_LinkToSplitter1"
                .Index = -1
                ' With index = 40 the contact history block spans 40 to 46. Only the three contact
                ' tabs that carry both opportunity entries and company of contact reach index + 6.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ' Inside detail-view blocks TabPageName is set on every item, not only on the
            ' separator, so moving an entry to another tab means changing the string on that item
            ' itself.
            ctxContactHistory_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactHistory_LinkToCurrentContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 40 this is 41, the first entry after the history separator.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ' Group entry of the contact history tab; the contact tabs keep the same contact,
            ' group, company order as the list views.
            ctxContactHistory_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactHistory_LinkToCurrentGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 40 this is 42.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ' Company entry of the contact history tab, at the same offset it has in every block.
            ctxContactHistory_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactHistory_LinkToCurrentCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 40 this is 43.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Current opportunity here uses the same caption and the same offset as in the task
            ' view and the calendar.
            ctxContactHistory_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactHistory_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 40 this is 44, the slot the contact opportunity tab gives to
                ' company of contact instead.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' "Selected opportunity" follows "current opportunity" at index + 5 on the history,
            ' notes and activities tabs of the contact, group and company views.
            ctxContactHistory_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            ' Unlike current opportunity, this entry has its own caption,
            ' LinkToSelectedOpportunity, which none of the list or calendar blocks use.
            With ctxContactHistory_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 40 this is 45, one before company of contact closes the block at
                ' 46.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With
            ' "Company of contact" appears only in contact detail tabs. Here it sits after both
            ' opportunity entries at index + 6.
            ctxContactHistory_LinkToCompanyOfContact = New MenuItems.ActContextMenuItem(oActApp)
            ' LinkToCompanyOfContact is used on the four contact tabs and in no other view, which
            ' is why the group and company blocks are one item shorter.
            With ctxContactHistory_LinkToCompanyOfContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCompanyOfContact
                .Index = -1
                ' index + 6 is the largest offset computed in this method. Under VB's default
                ' integer overflow checking, an index of Integer.MaxValue - 5 passes every earlier
                ' sum and first throws here, after this item's View, TabPageName, Text and Index
                ' and every earlier field have already been set.
                .Relative_Index = index + 6
                .MenuImage = oMenuImage
            End With

            ' The notes tab carries the same seven items at the same offsets as the history tab
            ' above.
            ctxContactNotes_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' Only TabPageName sets this block apart from the contact history block; View,
            ' captions and offsets are identical.
            With ctxContactNotes_LinkToSplitter1
                .View = ActGlobal.ActView.ContactDetailView
                ' "notesTab" is the second of the four tab names, and like the others it is
                ' repeated on every item of its block.
                .TabPageName = "notesTab"

                .Text = "-"
                .Tag = "ctxContactNotes_LinkToSplitter1"
                .Index = -1
                ' With index = 40 the notes separator is also 40, the same value as the history
                ' separator but for a different tab.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            ' Contact notes entries follow the history layout one for one, so a change to one of
            ' these two blocks usually needs the same change in the other.
            ctxContactNotes_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactNotes_LinkToCurrentContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 40 this is 41.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxContactNotes_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactNotes_LinkToCurrentGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 40 this is 42, the group entry of the contact notes tab.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxContactNotes_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactNotes_LinkToCurrentCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 40 this is 43, the company entry of the contact notes tab.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ctxContactNotes_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactNotes_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 40 this is 44, current opportunity on the contact notes tab.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' Selected opportunity on the notes tab follows current opportunity, exactly as on the
            ' history tab.
            ctxContactNotes_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactNotes_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 40 this is 45.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With
            ' Company of contact closes the notes block, as it closes the history block.
            ctxContactNotes_LinkToCompanyOfContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactNotes_LinkToCompanyOfContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCompanyOfContact
                .Index = -1
                ' With index = 40 this is 46, the same last offset as on the history tab; a new
                ' notes entry placed after it would take index + 7.
                .Relative_Index = index + 6
                .MenuImage = oMenuImage
            End With

            ' The contact opportunity tab has neither a current nor a selected opportunity entry.
            ' Because of that, "company of contact" moves up to index + 4 instead of index + 6 as
            ' on the other contact tabs.
            ctxContactOpportunity_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The contact opportunity tab block has five items: the separator, contact, group,
            ' company and company of contact.
            With ctxContactOpportunity_LinkToSplitter1
                .View = ActGlobal.ActView.ContactDetailView
                ' "opportunityTab" is set here and on the group and company opportunity tab
                ' blocks, but on no item of the opportunity detail view.
                .TabPageName = "opportunityTab"

                .Text = "-"
                .Tag = "ctxContactOpportunity_LinkToSplitter1"
                .Index = -1
                ' With index = 40 this block spans only 40 to 44.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            ' From the separator through company, this tab matches the other contact tabs slot for
            ' slot, so offsets 1 to 3 mean the same thing here.
            ctxContactOpportunity_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactOpportunity_LinkToCurrentContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 40 this is 41.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxContactOpportunity_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactOpportunity_LinkToCurrentGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 40 this is 42.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxContactOpportunity_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactOpportunity_LinkToCurrentCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 40 this is 43, the last entry this tab shares with the other
                ' contact tabs.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' This offset depends on the three entries before it; adding an opportunity entry to
            ' this tab means moving this one down.
            ctxContactOpportunity_LinkToCompanyOfContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactOpportunity_LinkToCompanyOfContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCompanyOfContact
                .Index = -1
                ' With index = 40 this is 44, whereas the same caption sits at 46 on the history,
                ' notes and activities tabs.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' The activities tab matches the history and notes tabs: separator at index, then six
            ' entries up to index + 6.
            ctxContactActivities_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The contact activities block is the last of the four contact blocks and carries the
            ' full set of seven items.
            With ctxContactActivities_LinkToSplitter1
                .View = ActGlobal.ActView.ContactDetailView
                ' "activitiesTab" is the fourth tab name in use; it appears again for the group,
                ' company and opportunity detail views.
                .TabPageName = "activitiesTab"

                .Text = "-"
                .Tag = "ctxContactActivities_LinkToSplitter1"
                .Index = -1
                ' With index = 40 the activities separator is 40 as well.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxContactActivities_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactActivities_LinkToCurrentContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 40 this contact entry is 41.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxContactActivities_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactActivities_LinkToCurrentGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 40 this group entry is 42.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxContactActivities_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactActivities_LinkToCurrentCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 40 this company entry is 43.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ctxContactActivities_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactActivities_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 40 this current-opportunity entry is 44.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ctxContactActivities_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactActivities_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 40 this selected-opportunity entry is 45.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With
            ' This is the last company-of-contact item; no block after this one uses that caption.
            ctxContactActivities_LinkToCompanyOfContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxContactActivities_LinkToCompanyOfContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCompanyOfContact
                .Index = -1
                ' With index = 40 this is 46, the end of the contact activities block and of the
                ' contact detail view.
                .Relative_Index = index + 6
                .MenuImage = oMenuImage
            End With


            ' Group tabs carry the same entries as contact tabs except "company of contact".
            ' History, notes and activities therefore end at "selected opportunity", index + 5.
            ctxGroupHistory_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The four group blocks that follow have the same shape as the contact blocks minus
            ' company of contact, and each is again selected by view and tab name together.
            With ctxGroupHistory_LinkToSplitter1
                ' GroupDetailView is shared by the next four blocks, told apart again only by
                ' TabPageName.
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"

                .Text = "-"
                .Tag = "ctxGroupHistory_LinkToSplitter1"
                .Index = -1
                ' With index = 50 the group history block spans 50 to 55.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxGroupHistory_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupHistory_LinkToCurrentContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 50 this contact entry is 51.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxGroupHistory_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupHistory_LinkToCurrentGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 50 this group entry is 52.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxGroupHistory_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupHistory_LinkToCurrentCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 50 this company entry is 53.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ctxGroupHistory_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupHistory_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 50 this current-opportunity entry is 54.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' Selected opportunity closes the group history block, since group tabs have no
            ' company-of-contact entry to follow it.
            ctxGroupHistory_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupHistory_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 50 this is 55.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' The group notes tab uses the same entries and offsets as the group history tab.
            ctxGroupNotes_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' Group notes uses GroupDetailView with "notesTab"; only that pair separates it from
            ' the group history block.
            With ctxGroupNotes_LinkToSplitter1
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"

                .Text = "-"
                .Tag = "ctxGroupHistory_LinkToSplitter1"
                .Index = -1
                ' With index = 50 this separator is 50, the same value as the group history
                ' separator.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxGroupNotes_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupNotes_LinkToCurrentContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 50 this contact entry is 51.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxGroupNotes_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupNotes_LinkToCurrentGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 50 this group entry is 52.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxGroupNotes_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupNotes_LinkToCurrentCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 50 this company entry is 53.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ctxGroupNotes_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupNotes_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 50 this current-opportunity entry is 54.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ' Selected opportunity closes the group notes block, mirroring the group history
            ' block.
            ctxGroupNotes_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupNotes_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 50 this is 55.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' The group opportunity tab again drops both opportunity entries and, with no "company
            ' of contact", ends at index + 3.
            ctxGroupOpportunity_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' Four items: separator, contact, group and company, the same short run as the
            ' opportunity list but tied to a tab.
            With ctxGroupOpportunity_LinkToSplitter1
                .View = ActGlobal.ActView.GroupDetailView
                ' The group opportunity tab uses the same "opportunityTab" string as the contact
                ' and company opportunity tabs.
                .TabPageName = "opportunityTab"

                .Text = "-"
                .Tag = "ctxGroupOpportunity_LinkToSplitter1"
                .Index = -1
                ' With index = 50 this block spans only 50 to 53.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxGroupOpportunity_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupOpportunity_LinkToCurrentContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 50 this contact entry is 51.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxGroupOpportunity_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupOpportunity_LinkToCurrentGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 50 this group entry is 52.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxGroupOpportunity_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupOpportunity_LinkToCurrentCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 50 this is 53, the last group opportunity entry; offsets 4 and 5,
                ' used on the other group tabs, are left unused here.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' The group activities tab matches group history and notes, ending at index + 5.
            ctxGroupActivities_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The group activities block repeats the six-item group layout a third time.
            With ctxGroupActivities_LinkToSplitter1
                .View = ActGlobal.ActView.GroupDetailView
                ' "activitiesTab" together with GroupDetailView selects this block.
                .TabPageName = "activitiesTab"

                .Text = "-"
                .Tag = "ctxGroupActivities_LinkToSplitter1"
                .Index = -1
                ' With index = 50 the group activities block spans 50 to 55.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxGroupActivities_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupActivities_LinkToCurrentContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 50 this contact entry is 51.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxGroupActivities_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupActivities_LinkToCurrentGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 50 this group entry is 52.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxGroupActivities_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupActivities_LinkToCurrentCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 50 this company entry is 53.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ctxGroupActivities_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupActivities_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 50 this current-opportunity entry is 54.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ctxGroupActivities_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxGroupActivities_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 50 this is 55, the end of the group detail blocks.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' Company tabs use the same layout as group tabs. History, notes and activities end at
            ' index + 5 and the opportunity tab ends at index + 3.
            ctxCompanyHistory_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The company blocks repeat the group blocks item for item, differing only in View, so
            ' a change to a group tab usually needs the same change here.
            With ctxCompanyHistory_LinkToSplitter1
                ' CompanyDetailView is shared by the next four blocks, which are again told apart
                ' by TabPageName alone.
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"

                .Text = "-"
                .Tag = "ctxCompanyHistory_LinkToSplitter1"
                .Index = -1
                ' With index = 60 the company history block spans 60 to 65.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxCompanyHistory_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyHistory_LinkToCurrentContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 60 this contact entry is 61.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxCompanyHistory_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyHistory_LinkToCurrentGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 60 this group entry is 62.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxCompanyHistory_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyHistory_LinkToCurrentCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 60 this company entry is 63.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ctxCompanyHistory_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyHistory_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 60 this current-opportunity entry is 64.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ctxCompanyHistory_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyHistory_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 60 this is 65, the selected-opportunity entry that ends the company
                ' history block.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' The company notes tab uses the same entries and offsets as the company history tab.
            ctxCompanyNotes_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' Company notes differs from company history only in its TabPageName.
            With ctxCompanyNotes_LinkToSplitter1
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"

                .Text = "-"
                .Tag = "ctxCompanyNotes_LinkToSplitter1"
                .Index = -1
                ' With index = 60 this separator is 60.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxCompanyNotes_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyNotes_LinkToCurrentContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 60 this contact entry is 61.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxCompanyNotes_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyNotes_LinkToCurrentGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 60 this group entry is 62.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxCompanyNotes_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyNotes_LinkToCurrentCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 60 this company entry is 63.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ctxCompanyNotes_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyNotes_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 60 this current-opportunity entry is 64.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ctxCompanyNotes_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyNotes_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 60 this is 65, the end of the company notes block.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' The company opportunity tab has only the contact, group and company entries, up to
            ' index + 3.
            ctxCompanyOpportunity_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The company opportunity tab, like the group one, has only the separator and the
            ' contact, group and company entries.
            With ctxCompanyOpportunity_LinkToSplitter1
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"

                .Text = "-"
                .Tag = "ctxCompanyOpportunity_LinkToSplitter1"
                .Index = -1
                ' With index = 60 this block spans only 60 to 63.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxCompanyOpportunity_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyOpportunity_LinkToCurrentContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 60 this contact entry is 61.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxCompanyOpportunity_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyOpportunity_LinkToCurrentGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 60 this group entry is 62.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxCompanyOpportunity_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyOpportunity_LinkToCurrentCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 60 this is 63, closing the company opportunity tab block.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' The company activities tab matches company history and notes, ending at index + 5.
            ctxCompanyActivities_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The company activities block repeats the six-item layout of company history and
            ' notes.
            With ctxCompanyActivities_LinkToSplitter1
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"

                .Text = "-"
                .Tag = "ctxCompanyActivities_LinkToSplitter1"
                .Index = -1
                ' With index = 60 the company activities block spans 60 to 65.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxCompanyActivities_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyActivities_LinkToCurrentContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 60 this contact entry is 61.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxCompanyActivities_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyActivities_LinkToCurrentGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 60 this group entry is 62.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxCompanyActivities_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyActivities_LinkToCurrentCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 60 this company entry is 63.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ctxCompanyActivities_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyActivities_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 60 this current-opportunity entry is 64.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With
            ctxCompanyActivities_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxCompanyActivities_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 60 this is 65, the end of the company detail blocks.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' The opportunity detail view gets history, notes and activities tabs only, with no
            ' opportunity tab block. None of its tabs has a "selected opportunity" entry, so each
            ' run ends at "current opportunity", index + 4.
            ctxOpportunityHistory_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The opportunity detail blocks keep the contact, group, company and
            ' current-opportunity order used by the task view and calendar, but tie each item to a
            ' tab.
            With ctxOpportunityHistory_LinkToSplitter1
                ' OpportunityDetailView is used only by the last three blocks, fifteen items in
                ' all.
                .View = ActGlobal.ActView.OpportunityDetailView
                ' This "historyTab" belongs to the opportunity detail view, so it selects a
                ' different menu from the history tabs of the contact, group and company views.
                .TabPageName = "historyTab"

                .Text = "-"
                .Tag = "ctxOpportunityHistory_LinkToSplitter1"
                .Index = -1
                ' With index = 70 each opportunity detail block spans 70 to 74.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxOpportunityHistory_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityHistory_LinkToCurrentContact
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 70 this contact entry is 71.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxOpportunityHistory_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityHistory_LinkToCurrentGroup
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 70 this group entry is 72.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxOpportunityHistory_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityHistory_LinkToCurrentCompany
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 70 this company entry is 73.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' Current opportunity is the only opportunity entry on this view's tabs.
            ctxOpportunityHistory_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityHistory_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 70 this is 74, the end of the opportunity history block.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' The opportunity notes tab uses the same entries and offsets as the opportunity
            ' history tab.
            ctxOpportunityNotes_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' Opportunity notes differs from opportunity history only in its TabPageName.
            With ctxOpportunityNotes_LinkToSplitter1
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"

                .Text = "-"
                .Tag = "ctxOpportunityNotes_LinkToSplitter1"
                .Index = -1
                ' With index = 70 this separator is 70.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxOpportunityNotes_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityNotes_LinkToCurrentContact
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 70 this contact entry is 71.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxOpportunityNotes_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityNotes_LinkToCurrentGroup
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 70 this group entry is 72.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxOpportunityNotes_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityNotes_LinkToCurrentCompany
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 70 this company entry is 73.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ctxOpportunityNotes_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityNotes_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 70 this is 74, the end of the opportunity notes block.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' The opportunity activities tab uses the same five items as the other opportunity
            ' detail tabs.
            ctxOpportunityActivities_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)
            ' The opportunity activities block is the last block of the method and follows the
            ' same five-item layout as the two before it.
            With ctxOpportunityActivities_LinkToSplitter1
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"

                .Text = "-"
                .Tag = "ctxOpportunityActivities_LinkToSplitter1"
                .Index = -1
                ' With index = 70 this separator is 70.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With
            ctxOpportunityActivities_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityActivities_LinkToCurrentContact
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 70 this contact entry is 71.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With
            ctxOpportunityActivities_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityActivities_LinkToCurrentGroup
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 70 this group entry is 72.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With
            ctxOpportunityActivities_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityActivities_LinkToCurrentCompany
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 70 this company entry is 73.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With
            ' This is the last item built here. Any field not assigned in this method keeps
            ' whatever value it had before the call.
            ctxOpportunityActivities_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)
            With ctxOpportunityActivities_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"

                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 70 this is 74, the last offset assigned by the method.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With


        End Sub

#End Region


    End Class

End Namespace
