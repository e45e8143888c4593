#Region " Imports "

Imports Microsoft.Win32

Imports Act.Util
Imports Act.Shared.Mapi

Imports Act.Win32
Imports Act.Win32.Mapi
Imports Act.Data
Imports Act.Shared.IO
Imports Act.Shared.Layout.Pars.Controls
Imports Microsoft.VisualBasic.FileIO
Imports Act.UI
Imports Act.UI.Widgets
Imports Act.UI.Framework.Specfications
Imports Act.Util.ONOF
Imports Frm = Act.UI.Widgets.frmWidgetContainer
Imports DalraRel.SybeVel5.Plugin.SmtpMail
Imports Executer = DalraRel.SybeVel5.Plugin.ExecuterClass
Imports DalraRel.SybeVel5.Plugin.DialogClass
Imports DalraRel.SybeVel5.Plugin.PrefClass
Imports DalraRel.ACTRemote.Remote
Imports DalraRel.SybeVel5.Plugin.MenuItems
Imports DalraRel.SybeVel5.Plugin.Form
Imports Act.Shared.Collections
Imports Act.Shared.Enums
Imports Act.Shared.Config
Imports Act.Shared.Windows.Forms
Imports Act.UI.Core
Imports Act.Shared.Diagnostics
Imports Act.Utilities

#End Region

Namespace ActPlus


    Partial Public Class ActPlusClass
        Implements IPlugin
        Implements IHasErrorManager

#Region " Init Methods "

        ''' <summary>
        ''' Builds the "link to" context menu entries for every list view and detail tab the add-in
        ''' covers. Each view or tab gets one splitter followed by its link entries. Every entry is
        ''' built with oActApp as it stands when this runs and shares the same oMenuImage. The
        ''' method only assigns fields. A second call replaces each field with a new item and leaves
        ''' the earlier objects as they were.
        ''' </summary>
        Private Sub InitContextMenuLinkTo(ByVal oMenuImage As MenuImage, ByVal index As Integer)


            ' The opportunity list group has four positions: the splitter at index, then current
            ' contact, group and company at index+1 to index+3. Unlike the task and calendar
            ' groups, it has no current opportunity entry.
            Me.ctxOpportunityList_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The With target is read once from the field assigned on the line above, so every
            ' setting in the block lands on the new splitter. If the two statements were swapped,
            ' the block would configure the object left by an earlier call. On a first call, while
            ' the field is still Nothing, it would instead raise a NullReferenceException.
            With ctxOpportunityList_LinkToSplitter1
                ' The list-view groups (opportunity list, task view, calendar) set only View and
                ' no TabPageName. The detail-view groups below set both.
                .View = ActGlobal.ActView.OpportunityListView
                ' Only the splitter entries get the text "-" and a Tag. The link entries carry
                ' resource text and leave Tag unset.
                .Text = "-" ' Splitter
                ' This Tag literal repeats the field name as plain text. Renaming the field does
                ' not change the string, so the two have to be kept in step by hand.
                .Tag = "ctxOpportunityList_LinkToSplitter1"
                ' Index stays -1 on every entry in this method. Placement is given only through
                ' Relative_Index.
                .Index = -1
                ' Positions are counted from the caller's index. With index = 10 the splitter sits
                ' at 10 and the three link entries at 11, 12 and 13. Changing an offset reorders
                ' the entries within its group.
                .Relative_Index = index
                ' oMenuImage is passed straight through without a Nothing check, and no image is
                ' created per entry. All 99 items built in this method are handed the same object.
                .MenuImage = oMenuImage
            End With

            ' Each link entry is a separate ActContextMenuItem, even where its label and offset
            ' match an entry in another group. Across the eighteen groups that makes 81 link
            ' entries plus 18 splitters, each held in its own field.
            Me.ctxOpportunityList_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityList_LinkToCurrentContact
                ' OpportunityListView is the only setting that separates these four entries from
                ' the first four task view and calendar entries. Those reuse the same labels and
                ' the same offsets, index to index+3.
                .View = ActGlobal.ActView.OpportunityListView
                ' Labels come from ResACTPlus and are shared by every group. Editing one resource
                ' string changes that entry in all views and tabs, and Text alone cannot tell two
                ' groups' entries apart.
                .Text = ResACTPlus.LinkToCurrentContact
                ' Only Relative_Index depends on the index argument. A caller that shifts the
                ' whole group therefore changes only index, while Index, Text and MenuImage stay
                ' the same on every call.
                .Index = -1
                ' The current contact entry takes index+1 in all eighteen groups, so it always
                ' sits directly after its splitter. With index = 10 it lands at 11.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            ' Each entry is built in the same two steps as the ones above: assign the field, then
            ' configure it in a With block. A new entry needs both steps, in that order.
            Me.ctxOpportunityList_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityList_LinkToCurrentGroup
                .View = ActGlobal.ActView.OpportunityListView
                ' LinkToCurrentGroup is used in all eighteen groups, as are LinkToCurrentContact
                ' and LinkToCurrentCompany. Together those three labels account for 54 of the 81
                ' link entries.
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' The current group entry is at index+2 in every group, for example 12 when index
                ' is 10, so it always follows the current contact entry.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityList_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            ' Like the two entries above, this one sets only View, Text, Index, Relative_Index and
            ' MenuImage. Tag is left alone, as the existing rule for link entries requires.
            With ctxOpportunityList_LinkToCurrentCompany
                .View = ActGlobal.ActView.OpportunityListView
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' The current company entry is at index+3 in every group. Here it is also the last
                ' entry, so the opportunity list block ends at index+3, which is 13 when index is
                ' 10.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' TaskView
            Me.ctxTaskView_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The task view group has five positions: the splitter at index, then current contact,
            ' group, company and opportunity at index+1 to index+4. With index = 10 that is 10
            ' through 14.
            With ctxTaskView_LinkToSplitter1
                ' TaskView is set without a TabPageName, so this group is selected by View alone.
                ' Its TabPageName keeps whatever value the item type starts with.
                .View = ActGlobal.ActView.TaskView
                .Text = "-" ' Splitter
                ' This Tag literal also matches its field name and has to be kept in step by hand,
                ' like the opportunity list splitter's Tag.
                .Tag = "ctxTaskView_LinkToSplitter1"
                .Index = -1
                ' All eighteen splitters get the same Relative_Index value, index, so the offset
                ' alone never tells them apart. Their View and TabPageName settings do.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            ' The task view group repeats the opportunity list's four entries with the same labels
            ' and offsets, then adds one opportunity entry at the end.
            Me.ctxTaskView_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxTaskView_LinkToCurrentContact
                .View = ActGlobal.ActView.TaskView
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 10 this entry lands at 11. That is the same number the current
                ' contact entries of the calendar and opportunity list groups receive.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxTaskView_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxTaskView_LinkToCurrentGroup
                .View = ActGlobal.ActView.TaskView
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12. Only View separates it from the calendar's current
                ' group entry, which gets the same number.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxTaskView_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxTaskView_LinkToCurrentCompany
                .View = ActGlobal.ActView.TaskView
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 10 this is 13. In the task view the company entry is not last,
                ' because the opportunity entry follows at 14.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' The current opportunity entry is the one item this group has beyond the opportunity
            ' list layout. It appears in 14 groups: the task view, the calendar, and the history,
            ' notes and activities tabs of each detail view. It appears in no opportunity tab and
            ' not in the opportunity list.
            Me.ctxTaskView_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxTaskView_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.TaskView
                ' LinkToCurrentOpportunity is the label for all 14 of those entries, so one
                ' resource change alters each of them.
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' The current opportunity entry takes the last position in this group, after the
                ' company entry.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' CalendarView
            Me.ctxCalendar_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The calendar group repeats the task view layout exactly. Numbering restarts at index
            ' for each View and TabPageName pair rather than continuing from the previous group.
            With ctxCalendar_LinkToSplitter1
                ' CalendarView replaces TaskView on each of the five calendar entries. Labels,
                ' offsets, Index and MenuImage are identical to the task view block, and the
                ' splitter Tag names the calendar field.
                .View = ActGlobal.ActView.CalendarView
                .Text = "-" ' Splitter
                .Tag = "ctxCalendar_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the calendar splitter sits at 10 and its entries at 11 to 14,
                ' exactly the numbers the task view uses.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxCalendar_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCalendar_LinkToCurrentContact
                ' Every calendar entry sets View to CalendarView and no TabPageName, matching how
                ' the task view and opportunity list groups are keyed.
                .View = ActGlobal.ActView.CalendarView
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxCalendar_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCalendar_LinkToCurrentGroup
                .View = ActGlobal.ActView.CalendarView
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 the calendar current group entry is 12, one before the current
                ' company entry at 13.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxCalendar_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCalendar_LinkToCurrentCompany
                .View = ActGlobal.ActView.CalendarView
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' The calendar's opportunity entry is created last in its group, so when this block
            ' finishes all five calendar fields hold new items.
            Me.ctxCalendar_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCalendar_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.CalendarView
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' Offsets inside each group run from index without gaps. Any value other than
                ' index+4 here would either collide with the company entry at index+3 or leave an
                ' unused position.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' ContactHistoryTab
            Me.ctxContactHistory_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The contact history tab has the widest layout, seven positions from index to
            ' index+6. index+6 is the highest offset used in this method, so the caller's index
            ' must leave room for six more positions.
            With ctxContactHistory_LinkToSplitter1
                ' ContactDetailView is shared by the four contact tab groups below. Within that
                ' view, TabPageName alone separates the history, notes, opportunity and activities
                ' entries, which otherwise reuse identical labels and offsets.
                .View = ActGlobal.ActView.ContactDetailView
                ' TabPageName ties the entry to one tab of the detail view. The four tab names
                ' "historyTab", "notesTab", "opportunityTab" and "activitiesTab" are repeated as
                ' literals across the contact, group, company and opportunity groups, so renaming
                ' a tab means changing each literal.
                .TabPageName = "historyTab"
                .Text = "-" ' Splitter
                .Tag = "ctxTaskView_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the contact history entries occupy 10 to 16. If index were
                ' Integer.MaxValue - 5, the later index + 6 would overflow under Visual Basic's
                ' default integer overflow checks. It would throw OverflowException after the
                ' earlier fields had already been replaced.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxContactHistory_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactHistory_LinkToCurrentContact
                .View = ActGlobal.ActView.ContactDetailView
                ' Each of the seven contact history entries repeats the literal "historyTab". An
                ' entry given a different tab name would join that tab's group and share its
                ' offsets.
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 10 this is 11, the same as the current contact entry on every other
                ' tab and view.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxContactHistory_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactHistory_LinkToCurrentGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12. The contact, group and company entries keep the same
                ' three offsets on all four contact tabs.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxContactHistory_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactHistory_LinkToCurrentCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 10 this is 13, followed on this tab by three more entries rather
                ' than ending the group as in the opportunity list.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxContactHistory_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactHistory_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' On the contact history tab, current opportunity sits at index+4 as in the task
                ' view and calendar, but two more entries follow it.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            Me.ctxContactHistory_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            ' The selected opportunity entry sits at index+5, directly after the current
            ' opportunity entry. It appears only on the history, notes and activities tabs of the
            ' contact, group and company views.
            With ctxContactHistory_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"
                ' LinkToSelectedOpportunity labels nine entries: the history, notes and activities
                ' tabs of the contact, group and company views.
                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 10 the selected opportunity entry is at 15, one past the current
                ' opportunity entry at 14.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            Me.ctxContactHistory_LinkToCompanyOfContact = New MenuItems.ActContextMenuItem(oActApp)

            ' The company-of-contact entry appears only in the contact detail tabs. Here it takes
            ' the last position, index+6.
            With ctxContactHistory_LinkToCompanyOfContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "historyTab"
                ' LinkToCompanyOfContact is used only in the four contact tab groups. It sits at
                ' index+6 on history, notes and activities, and at index+4 on the opportunity tab.
                .Text = ResACTPlus.LinkToCompanyOfContact
                .Index = -1
                ' With index = 10 this is 16, the highest position assigned anywhere in the method
                ' for that index.
                .Relative_Index = index + 6
                .MenuImage = oMenuImage
            End With

            ' ContactNotesTab
            Me.ctxContactNotes_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The contact notes tab uses the same seven positions as the history tab: splitter,
            ' contact, group, company, current opportunity, selected opportunity, then company of
            ' contact.
            With ctxContactNotes_LinkToSplitter1
                ' This block uses the same ContactDetailView as the history block above. Only the
                ' TabPageName "notesTab" keeps these seven entries apart from the history entries
                ' that share their offsets.
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = "-" ' Splitter
                .Tag = "ctxContactNotes_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the notes splitter also sits at 10, and the notes entries follow
                ' at 11 to 16 in the same order as history.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxContactNotes_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactNotes_LinkToCurrentContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                ' Text is the shared resource label. On the notes tab the only per-tab setting is
                ' TabPageName, which every entry in this block repeats as the same literal.
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxContactNotes_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactNotes_LinkToCurrentGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12, matching the current group entry on the contact
                ' history tab.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxContactNotes_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactNotes_LinkToCurrentCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 10 this is 13, the last of the three entries that every group in
                ' the method carries.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxContactNotes_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactNotes_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' Current opportunity is at index+4, which is 14 when index is 10. Selected
                ' opportunity and company of contact still follow at 15 and 16.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            Me.ctxContactNotes_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactNotes_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 10 this is 15. Selected opportunity comes directly after current
                ' opportunity on each tab that has both.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            Me.ctxContactNotes_LinkToCompanyOfContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactNotes_LinkToCompanyOfContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCompanyOfContact
                .Index = -1
                ' The notes group also ends at index+6, so the history, notes and activities
                ' blocks on the contact detail view each take seven positions counted from the
                ' same index.
                .Relative_Index = index + 6
                .MenuImage = oMenuImage
            End With

            ' ContactOpportunityTab
            Me.ctxContactOpportunity_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The contact opportunity tab has five positions. It has no current or selected
            ' opportunity entries, so company of contact moves up to index+4 instead of index+6.
            With ctxContactOpportunity_LinkToSplitter1
                .View = ActGlobal.ActView.ContactDetailView
                ' "opportunityTab" ties this five-entry block to the contact view's opportunity
                ' tab. The same literal marks the opportunity tab blocks of the group and company
                ' views.
                .TabPageName = "opportunityTab"
                .Text = "-" ' Splitter
                .Tag = "ctxContactOpportunity_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the opportunity tab entries fill 10 to 14, two fewer than the
                ' other contact tabs, which run to 16.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxContactOpportunity_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactOpportunity_LinkToCurrentContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' The first three link entries here are current contact, group and company at
                ' index+1 to index+3. They match the other contact tabs in both offset and label.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxContactOpportunity_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactOpportunity_LinkToCurrentGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12, the same number as the current group entry on the
                ' other three contact tabs.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxContactOpportunity_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactOpportunity_LinkToCurrentCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' Current company at index+3 is followed directly by company of contact. No
                ' opportunity entry sits between them on this tab.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxContactOpportunity_LinkToCompanyOfContact = New MenuItems.ActContextMenuItem(oActApp)

            ' At index+4 here versus index+6 on the other contact tabs. Keep the offsets
            ' contiguous if an entry is added or removed in this group.
            With ctxContactOpportunity_LinkToCompanyOfContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCompanyOfContact
                .Index = -1
                ' With index = 10 this is 14, the last position on the contact opportunity tab and
                ' the only place company of contact is not at index+6.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' ContactActivitiesTab
            Me.ctxContactActivities_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The contact activities tab uses the same seven-position layout as the contact
            ' history and notes tabs.
            With ctxContactActivities_LinkToSplitter1
                ' "activitiesTab" binds this block to the contact view's activities tab. Its seven
                ' entries copy the history block apart from that name and the splitter Tag.
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = "-" ' Splitter
                .Tag = "ctxContactActivities_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the activities block again spans 10 to 16.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxContactActivities_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactActivities_LinkToCurrentContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 10 this is 11, directly below the activities splitter at 10.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxContactActivities_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactActivities_LinkToCurrentGroup
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxContactActivities_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactActivities_LinkToCurrentCompany
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 10 this is 13, the current company position shared by every group
                ' in the method.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxContactActivities_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactActivities_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' As on the history and notes tabs, current opportunity is at index+4 and selected
                ' opportunity at index+5. The two opportunity entries therefore stay adjacent on
                ' every contact tab that has them.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            Me.ctxContactActivities_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactActivities_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            Me.ctxContactActivities_LinkToCompanyOfContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxContactActivities_LinkToCompanyOfContact
                .View = ActGlobal.ActView.ContactDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCompanyOfContact
                .Index = -1
                ' This block closes the contact detail groups with company of contact at index+6.
                ' The group detail blocks that follow have no such entry and reach no further than
                ' index+5.
                .Relative_Index = index + 6
                .MenuImage = oMenuImage
            End With

            ' GroupHistoryTab
            Me.ctxGroupHistory_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The group history tab has six positions, index to index+5: splitter, contact, group,
            ' company, current opportunity and selected opportunity. There is no
            ' company-of-contact entry in any group tab.
            With ctxGroupHistory_LinkToSplitter1
                ' GroupDetailView is shared by the next four blocks, which are split by the same
                ' four tab names used on the contact view.
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = "-" ' Splitter
                .Tag = "ctxGroupHistory_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the group history entries occupy 10 to 15.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupHistory_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupHistory_LinkToCurrentContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                ' With index = 10 this is 11. Every group view tab places current contact first
                ' after its splitter.
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupHistory_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupHistory_LinkToCurrentGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupHistory_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupHistory_LinkToCurrentCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 10 this is 13, one before the current opportunity entry at 14.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupHistory_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupHistory_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' Current opportunity at index+4 precedes selected opportunity at index+5, the
                ' same order as on the contact tabs.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupHistory_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            ' The selected opportunity entry takes index+5, the last position in the group history
            ' layout.
            With ctxGroupHistory_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' GroupNotesTab
            Me.ctxGroupNotes_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The group notes tab repeats the six-position group history layout.
            With ctxGroupNotes_LinkToSplitter1
                ' The group notes splitter shares View and offsets with group history. Among its
                ' placement settings, only the TabPageName "notesTab" differs.
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = "-" ' Splitter
                .Tag = "ctxGroupHistory_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the group notes entries also occupy 10 to 15.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupNotes_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupNotes_LinkToCurrentContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupNotes_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupNotes_LinkToCurrentGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12, identical to the group history and group activities
                ' current group entries.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupNotes_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupNotes_LinkToCurrentCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupNotes_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupNotes_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' Current opportunity keeps index+4 here. Every group that has this entry, across
                ' all four detail views plus the task view and calendar, places it at the same
                ' offset.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupNotes_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupNotes_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 10 this is 15, the last group notes position.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' GroupOpportunityTab
            Me.ctxGroupOpportunity_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The group opportunity tab has four positions, index to index+3. It has no
            ' opportunity entries, matching the company opportunity tab and the opportunity list
            ' layout.
            With ctxGroupOpportunity_LinkToSplitter1
                ' This block uses GroupDetailView with "opportunityTab". It has four entries, the
                ' same set the opportunity list view shows, but tied to one tab of the group view.
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"
                .Text = "-" ' Splitter
                .Tag = "ctxGroupOpportunity_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the group opportunity entries fill 10 to 13.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupOpportunity_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupOpportunity_LinkToCurrentContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupOpportunity_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupOpportunity_LinkToCurrentGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12, between current contact at 11 and current company at
                ' 13.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupOpportunity_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupOpportunity_LinkToCurrentCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' Current company at index+3 ends this block, so nothing on the group opportunity
                ' tab goes beyond it.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' GroupActivitiesTab
            Me.ctxGroupActivities_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The group activities tab repeats the six-position group history layout, ending with
            ' the selected opportunity at index+5.
            With ctxGroupActivities_LinkToSplitter1
                ' "activitiesTab" ties this six-entry block to the group view's activities tab.
                ' Its settings match group history except for that name and the splitter Tag.
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = "-" ' Splitter
                .Tag = "ctxGroupActivities_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the group activities block runs from 10 to 15.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupActivities_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupActivities_LinkToCurrentContact
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupActivities_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupActivities_LinkToCurrentGroup
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupActivities_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupActivities_LinkToCurrentCompany
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupActivities_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupActivities_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 10 this is 14. Selected opportunity follows at 15 as on the other
                ' group tabs.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            Me.ctxGroupActivities_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxGroupActivities_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.GroupDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' The selected opportunity entry at index+5 closes the group detail blocks. The
                ' company view blocks that follow restart at index.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' CompanyHistoryTab
            Me.ctxCompanyHistory_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The company history tab uses the same six positions as the group tabs: splitter,
            ' contact, group, company, current opportunity and selected opportunity.
            With ctxCompanyHistory_LinkToSplitter1
                ' CompanyDetailView is shared by the next four blocks, which are separated by the
                ' same tab names. Their entries mirror the group view one for one, with only View
                ' changed.
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = "-" ' Splitter
                .Tag = "ctxCompanyHistory_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the company history entries occupy 10 to 15.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyHistory_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyHistory_LinkToCurrentContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                ' The link entries keep the shared resource labels. On the company view, the
                ' current contact, group and company entries read the same as on a contact or
                ' group view.
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyHistory_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyHistory_LinkToCurrentGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyHistory_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyHistory_LinkToCurrentCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' Current company is at index+3, which is 13 when index is 10. It sits here
                ' alongside the contact and group entries, as on every other view.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyHistory_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyHistory_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyHistory_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyHistory_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' With index = 10 this is 15, the last company history position.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' CompanyNotesTab
            Me.ctxCompanyNotes_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The company notes tab repeats the six-position company history layout.
            With ctxCompanyNotes_LinkToSplitter1
                ' Company notes repeats the company history settings except for "notesTab" and its
                ' splitter Tag.
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = "-" ' Splitter
                .Tag = "ctxCompanyNotes_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the company notes block spans 10 to 15.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyNotes_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyNotes_LinkToCurrentContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyNotes_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyNotes_LinkToCurrentGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12, the same as on company history and company
                ' activities.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyNotes_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyNotes_LinkToCurrentCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyNotes_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyNotes_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyNotes_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyNotes_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' Selected opportunity at index+5 is the final company notes entry, at 15 when
                ' index is 10.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' CompanyOpportunityTab
            Me.ctxCompanyOpportunity_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The company opportunity tab has four positions, index to index+3, with no current or
            ' selected opportunity entries.
            With ctxCompanyOpportunity_LinkToSplitter1
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"
                .Text = "-" ' Splitter
                .Tag = "ctxCompanyOpportunity_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the company opportunity entries fill 10 to 13.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyOpportunity_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyOpportunity_LinkToCurrentContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyOpportunity_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyOpportunity_LinkToCurrentGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12. The three opportunity tab blocks on the contact,
                ' group and company views all give current group this number.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyOpportunity_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyOpportunity_LinkToCurrentCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "opportunityTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' Current company at index+3 is the last entry here, at 13 when index is 10.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' CompanyActivitiesTab
            Me.ctxCompanyActivities_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The company activities tab repeats the six-position company history layout.
            With ctxCompanyActivities_LinkToSplitter1
                ' This block uses CompanyDetailView with "activitiesTab". Its six entries match
                ' company history apart from the tab name and the splitter Tag.
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = "-" ' Splitter
                .Tag = "ctxCompanyActivities_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the company activities block runs from 10 to 15.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyActivities_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyActivities_LinkToCurrentContact
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyActivities_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyActivities_LinkToCurrentGroup
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyActivities_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyActivities_LinkToCurrentCompany
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyActivities_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyActivities_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 10 this is 14, with selected opportunity still to come at 15.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            Me.ctxCompanyActivities_LinkToSelectedOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxCompanyActivities_LinkToSelectedOpportunity
                .View = ActGlobal.ActView.CompanyDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToSelectedOpportunity
                .Index = -1
                ' Selected opportunity at index+5 is the last company activities entry and the
                ' last entry built for the company view.
                .Relative_Index = index + 5
                .MenuImage = oMenuImage
            End With

            ' OpportunityHistoryTab
            Me.ctxOpportunityHistory_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The opportunity detail view has three groups, history, notes and activities, with no
            ' opportunity tab group. Each has five positions, index to index+4. Each includes the
            ' current opportunity entry but has no selected opportunity or company-of-contact
            ' entry.
            With ctxOpportunityHistory_LinkToSplitter1
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                .Text = "-" ' Splitter
                .Tag = "ctxOpportunityHistory_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the opportunity history entries occupy 10 to 14.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityHistory_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityHistory_LinkToCurrentContact
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                ' On the opportunity detail view, the current contact, group and company entries
                ' keep index+1 to index+3, so their positions match the other detail views.
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityHistory_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityHistory_LinkToCurrentGroup
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityHistory_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityHistory_LinkToCurrentCompany
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                ' With index = 10 this is 13, directly before current opportunity at 14.
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityHistory_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityHistory_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "historyTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' The current opportunity entry at index+4 is the last position in every
                ' opportunity detail group.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' OpportunityNotesTab
            Me.ctxOpportunityNotes_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The opportunity notes tab repeats the five-position opportunity history layout.
            With ctxOpportunityNotes_LinkToSplitter1
                ' Opportunity notes differs from opportunity history only in "notesTab" and its
                ' splitter Tag.
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = "-" ' Splitter
                .Tag = "ctxOpportunityNotes_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the opportunity notes entries also span 10 to 14.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityNotes_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityNotes_LinkToCurrentContact
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityNotes_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityNotes_LinkToCurrentGroup
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12, matching the opportunity history and opportunity
                ' activities current group entries.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityNotes_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityNotes_LinkToCurrentCompany
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityNotes_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityNotes_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "notesTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' Current opportunity at index+4 closes the opportunity notes block, at 14 when
                ' index is 10.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

            ' OpportunityActivitiesTab
            Me.ctxOpportunityActivities_LinkToSplitter1 = New MenuItems.ActContextMenuItem(oActApp)

            ' The opportunity activities tab repeats the five-position opportunity history layout.
            ' It is the last group built, so any new group added below follows the same pattern of
            ' splitter first, then contiguous offsets from index.
            With ctxOpportunityActivities_LinkToSplitter1
                ' This block uses OpportunityDetailView with "activitiesTab". Its five entries are
                ' identical in layout to opportunity history.
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"
                .Text = "-" ' Splitter
                .Tag = "ctxOpportunityActivities_LinkToSplitter1"
                .Index = -1
                ' With index = 10 the opportunity activities entries fill 10 to 14.
                .Relative_Index = index
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityActivities_LinkToCurrentContact = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityActivities_LinkToCurrentContact
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentContact
                .Index = -1
                .Relative_Index = index + 1
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityActivities_LinkToCurrentGroup = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityActivities_LinkToCurrentGroup
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentGroup
                .Index = -1
                ' With index = 10 this is 12, the same current group position used by all eighteen
                ' groups.
                .Relative_Index = index + 2
                .MenuImage = oMenuImage
            End With

            Me.ctxOpportunityActivities_LinkToCurrentCompany = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityActivities_LinkToCurrentCompany
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentCompany
                .Index = -1
                .Relative_Index = index + 3
                .MenuImage = oMenuImage
            End With

            ' This is the last item created. When the method returns normally, all 99 fields have
            ' been replaced with newly configured items.
            Me.ctxOpportunityActivities_LinkToCurrentOpportunity = New MenuItems.ActContextMenuItem(oActApp)

            With ctxOpportunityActivities_LinkToCurrentOpportunity
                .View = ActGlobal.ActView.OpportunityDetailView
                .TabPageName = "activitiesTab"
                .Text = ResACTPlus.LinkToCurrentOpportunity
                .Index = -1
                ' With index = 10 this final entry sits at 14. The highest offset in the whole
                ' method is still index+6, on the contact history, notes and activities tabs.
                .Relative_Index = index + 4
                .MenuImage = oMenuImage
            End With

        End Sub

#End Region

    End Class

End Namespace
