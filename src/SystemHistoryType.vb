''' <summary>SystemHistoryType</summary>
Public Enum SystemHistoryType
	''' <summary>
	''' Each member has an explicit value and the list is not in numeric order, so a new member
	''' needs a value no other member uses; for example 69 is free above ContactUnlinked = 68.
	''' </summary>
	CallAttempted = 0
	CallCompleted = 1
	FieldChanged = 3
	CallReceived = 2
	ReceivedSync = 52
	LetterSent = 5
	SentSync = 51
	MeetingHeld = 6
	MeetingNotHeld = 7
	ToDoDone = 8
	ToDoNotDone = 9
	Timer = 10
	CallErased = 11
	ContactDeleted = 12
	ContactUpdated = 13
	ReplaceFieldsLog = 53
	ActivityUpdated = 14
	ActivityDeleted = 15
	ToDoErased = 54
	MeetingErased = 55
	[Error] = 56
        ContactLinked = 67
        ContactUnlinked = 68
        EmailSent = 16
	FaxSent = 50
    FaxNotSent = 64
    DataMoved = 65
    CallLeftMessage = 17
	EmailNotSent = 63
    Attachment = 101
    EmailAttachment = 102
	''' <summary>
	''' Library is the only negative value.
	''' </summary>
	Library = -1
	Access = 4

    OpportunityWon = 57
    OpportunityLost = 58
    OpportunityNew = 59
    OpportunityInactive = 60
    OpportunityStage = 61
    OpportunityOpened = 66
    Quote = 62
End Enum
