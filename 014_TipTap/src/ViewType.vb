''' <summary>
''' Integer codes for view kinds; Unknown has no explicit value, so it becomes 10, one past
''' OpportunityView.
''' </summary>
Public Enum ViewType As Integer
    NoView = 0
    ContactDetailView = 1
    ContactListView = 2
    CompanyDetailView = 3
    CompanyListView = 4
    GroupDetailView = 5
    GroupListView = 6
    CalendarView = 7
    TaskView = 8
    OpportunityView = 9
    Unknown
End Enum
