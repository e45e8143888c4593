' Stand-in for the CRM host's API (Act.UI): task list and calendar views with their activity lists,
' and the dialogs that record a history or insert a note for the current records.

Imports Act.Framework.MutableEntities

Namespace Act.UI.Widgets
    ''' <summary>An activity in an ActivityListBox (Tag: the Activity).</summary>
    Public Class ActivityListItem
        Public Property Tag As Object
        Public Sub New(activity As Act.Framework.Activities.Activity)
            Tag = activity
        End Sub
        Public Overrides Function ToString() As String
            Dim a = TryCast(Tag, Act.Framework.Activities.Activity)
            Return If(a Is Nothing, "", a.StartTime.ToString("g") & "  " & a.ActivityTypeName & ": " & a.Regarding)
        End Function
    End Class

    ''' <summary>A list box of activities (the calendar's day list).</summary>
    Public Class ActivityListBox
        Inherits System.Windows.Forms.ListBox
    End Class

    ''' <summary>The split container of the opportunity detail view.</summary>
    Public Class ThemedSplitContainer
        Inherits System.Windows.Forms.SplitContainer
    End Class
End Namespace

Namespace Act.UI.ActivityViews
    ''' <summary>The task list: all activities in a grid; the selection is SelectedActivities.</summary>
    Public Class TaskView
        Inherits Act.UI.EntityViewBase
        Protected ReadOnly grid As New Act.Shared.Windows.Forms.ActFlexGrid
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Activity")
            grid.ContextMenu = Act.UI.EntityViewBase.ItemMenu(app, Function() SelectedActivities)
            For Each c In {"Date", "Type", "Regarding", "With"}
                grid.Columns.Add(c, 160)
            Next
            Controls.Add(grid)
        End Sub
        Public Overrides Sub RefreshView()
            grid.Items.Clear()
            For Each a In App.ActFramework.Activities.Items
                Dim names = String.Join(", ", a.ActivityContacts.Cast(Of Act.Framework.Activities.ActivityContact)().Select(Function(c) c.FullName))
                grid.Items.Add(New System.Windows.Forms.ListViewItem({a.StartTime.ToString("g"), a.ActivityTypeName, a.Regarding, names}) With {.Tag = a})
            Next
        End Sub
        Public ReadOnly Property SelectedActivities As Act.Framework.Activities.Activity()
            Get
                Return grid.SelectedItems.Cast(Of System.Windows.Forms.ListViewItem)().Select(Function(i) DirectCast(i.Tag, Act.Framework.Activities.Activity)).ToArray()
            End Get
        End Property
    End Class
End Namespace

Namespace Act.UI.Calendar.Views
    ''' <summary>The calendar: the activities as a list (calUI) with its context menu.</summary>
    Public Class CalendarView
        Inherits Act.UI.EntityViewBase
        Private ReadOnly calUI As Act.UI.CalendarViews.CalendarViewUIElement
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Activity")
            calUI = New Act.UI.CalendarViews.CalendarViewUIElement(app)
            calUI.Dock = System.Windows.Forms.DockStyle.Fill
            Controls.Add(calUI)
        End Sub
        Public Overrides Sub RefreshView()
            calUI.Fill(App.ActFramework.Activities.Items)
        End Sub
        Public Function GetSelectedActivities() As Act.Framework.Activities.Activity()
            Return calUI.Selected()
        End Function
    End Class
End Namespace

Namespace Act.UI.CalendarViews
    ''' <summary>The calendar's drawing element: an activity list with the calendar's context menu.</summary>
    Public Class CalendarViewUIElement
        Inherits System.Windows.Forms.Control
        Private ReadOnly CalContextMenu As System.Windows.Forms.ContextMenu
        Private ReadOnly list As New Act.UI.Widgets.ActivityListBox
        Public Sub New(app As Act.UI.ActApplication)
            CalContextMenu = Act.UI.EntityViewBase.ItemMenu(app, Function() Selected())
            list.Dock = System.Windows.Forms.DockStyle.Fill
            list.ContextMenu = CalContextMenu
            Controls.Add(list)
        End Sub
        Friend Sub Fill(items As IEnumerable(Of Act.Framework.Activities.Activity))
            list.Items.Clear()
            For Each a In items.OrderBy(Function(x) x.StartTime)
                list.Items.Add(New Act.UI.Widgets.ActivityListItem(a))
            Next
        End Sub
        Friend Function Selected() As Act.Framework.Activities.Activity()
            Dim it = TryCast(list.SelectedItem, Act.UI.Widgets.ActivityListItem)
            Return If(it Is Nothing, New Act.Framework.Activities.Activity() {}, {DirectCast(it.Tag, Act.Framework.Activities.Activity)})
        End Function
    End Class
End Namespace

Namespace Act.UI
    ''' <summary>Common part of the history and note dialogs: a table of fields and the records the item is for.</summary>
    Public MustInherit Class AttachedItemDialog
        Inherits System.Windows.Forms.Form
        Protected ReadOnly table As New System.Windows.Forms.TableLayoutPanel
        Protected ReadOnly regardingBox As New System.Windows.Forms.TextBox With {.Width = 300}
        Protected ReadOnly detailsBox As New System.Windows.Forms.TextBox With {.Multiline = True, .Width = 300, .Height = 80}
        Protected ReadOnly okButton As New System.Windows.Forms.Button With {.Text = "OK", .DialogResult = System.Windows.Forms.DialogResult.OK}
        Protected ReadOnly App As ActApplication
        Friend contacts As Act.Framework.Contacts.ContactList
        Friend companies As Act.Framework.Companies.CompanyList
        Friend groups As Act.Framework.Groups.GroupList
        Friend opportunities As Act.Framework.Opportunities.OpportunityList

        ''' <summary>The item is for the current record of the current view's region (and what is linked to it).</summary>
        Protected Sub New(app As ActApplication, title As String)
            Me.App = app
            Text = title
            Name = Me.GetType().Name
            Size = New System.Drawing.Size(560, 360)
            table.Dock = System.Windows.Forms.DockStyle.Fill
            table.ColumnCount = 7 : table.RowCount = 7
            Controls.Add(table)
            table.Controls.Add(New System.Windows.Forms.Label With {.Text = "Regarding", .AutoSize = True}, 0, 0)
            table.Controls.Add(regardingBox, 1, 0) : table.SetColumnSpan(regardingBox, 5)
            table.Controls.Add(New System.Windows.Forms.Label With {.Text = "Details", .AutoSize = True}, 0, 1)
            table.Controls.Add(detailsBox, 1, 1) : table.SetColumnSpan(detailsBox, 5)
            table.Controls.Add(okButton, 5, 6)
            AcceptButton = okButton
            Dim st = app.ApplicationState
            Dim fw = app.ActFramework
            Dim v = TryCast(app.CurrentView, EntityViewBase)
            Dim region = If(v Is Nothing, "Contact", v.Region)
            Dim cur = st.CurrentOf(region)
            Dim ids = If(cur Is Nothing, New List(Of Guid), New List(Of Guid)({cur.ID}))
            If cur IsNot Nothing Then ids.AddRange(fw.Store.LinksOf(cur.ID))
            contacts = fw.Contacts.GetContactsByID(Nothing, ids.ToArray())
            companies = fw.Companies.GetCompaniesByID(Nothing, ids.ToArray())
            groups = fw.Groups.GetGroupsByID(Nothing, ids.ToArray())
            opportunities = fw.Opportunities.GetOpportunitiesByID(Nothing, ids.ToArray())
        End Sub

        Protected Function Owners() As Guid()
            Return contacts.Keys.Concat(companies.Keys).Concat(groups.Keys).Concat(opportunities.Keys).ToArray()
        End Function
    End Class
End Namespace

Namespace Act.UI.History
    ''' <summary>The host's "record history" dialog; OK stores the history for the records.</summary>
    Public Class NuRecordHistoryDialog
        Inherits Act.UI.AttachedItemDialog
        Private ReadOnly typeBox As New System.Windows.Forms.ComboBox With {.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList, .Width = 200}
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Record History")
            For Each t In app.ActFramework.Histories.GetHistoryTypes().Where(Function(x) x.IsUserRecordable)
                typeBox.Items.Add(t.Name)
            Next
            typeBox.SelectedIndex = 0
            table.Controls.Add(New System.Windows.Forms.Label With {.Text = "Result", .AutoSize = True}, 0, 2)
            table.Controls.Add(typeBox, 1, 2)
            AddHandler okButton.Click, Sub() Save()
        End Sub
        Friend Sub Save()
            Dim type = App.ActFramework.Histories.GetHistoryTypes().First(Function(t) t.Name = CStr(typeBox.SelectedItem))
            Dim h As New Act.Framework.History.History With {.Fw = App.ActFramework, .HistoryTypeID = type.ID, .Regarding = regardingBox.Text, .Details = detailsBox.Text}
            h.Owners.AddRange(Owners())
            h.Update()
            App.RefreshCurrentView()
        End Sub
    End Class
End Namespace

Namespace Act.UI.Notes
    ''' <summary>The host's "insert note" dialog; OK stores the note for the records.</summary>
    Public Class NuInsertNoteDialog
        Inherits Act.UI.AttachedItemDialog
        Public Sub New(app As Act.UI.ActApplication)
            MyBase.New(app, "Insert Note")
            AddHandler okButton.Click, Sub() Save()
        End Sub
        Friend Sub Save()
            Dim n As New Act.Framework.Notes.Note With {.Fw = App.ActFramework, .Regarding = regardingBox.Text, .Details = detailsBox.Text}
            n.Owners.AddRange(Owners())
            n.Update()
            App.RefreshCurrentView()
        End Sub
    End Class
End Namespace
