''' <summary>ViewType</summary>
Public Enum ViewType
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
    ''' <summary>
    ''' Unknown is 10, after the last concrete view and distinct from NoView at 0.
    ''' </summary>
    Unknown = 10
End Enum
