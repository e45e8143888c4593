''' <summary>
''' Enums describing a call-history entry: its state, its source (a local record or an ACT contact,
''' secondary contact, company or group) and its direction. In the first three enums, zero is the
''' unknown member (spelled Unkown in CallHistoryItemTypes), so an unset field reads as unknown.
''' SystemHistoryType lists explicit codes that have gaps and are out of order, including Library =
''' -1. Its numbers, not its member order, carry the meaning, and its zero value is CallAttempted.
''' </summary>
Public Enum CallHistoryItemStates As Integer
    Unknown = 0
    NewIncoming = 1
    NewOutgoing = 2
    Connected = 3
    Disconnected = 4
    Call_NoResult = 5
    Call_Attempted = 6
    Call_Completed = 7
    Call_Received = 8
    Call_Ignored = 9
    OnHold = 10
End Enum

Public Enum CallHistoryItemTypes As Integer
    Unkown = 0
    Local = 1
    ACTContact = 2
    ACTSecondaryContact = 3
    ACTCompany = 4
    ACTGroup = 5
End Enum

Public Enum CallHistoryItemDirection
    Unknown = 0
    Incoming = 1
    Outgoing = 2
End Enum

Public Enum SystemHistoryType
    Access = 4
    ActivityDeleted = 15
    ActivityUpdated = 14
    Attachment = 101
    CallAttempted = 0
    CallCompleted = 1
    CallErased = 11
    CallLeftMessage = 17
    CallReceived = 2
    ContactDeleted = 12
    ContactLinked = 67
    ContactUnlinked = 68
    ContactUpdated = 13
    DataMoved = 65
    EmailAttachment = 102
    EmailNotSent = 63
    EmailSent = 16
    [Error] = 56
    FaxNotSent = 64
    FaxSent = 50
    FieldChanged = 3
    LetterSent = 5
    Library = -1
    MeetingErased = 55
    MeetingHeld = 6
    MeetingNotHeld = 7
    OpportunityInactive = 60
    OpportunityLost = 58
    OpportunityNew = 59
    OpportunityOpened = 66
    OpportunityStage = 61
    OpportunityWon = 57
    Quote = 62
    ReceivedSync = 52
    ReplaceFieldsLog = 53
    SentSync = 51
    Timer = 10
    ToDoDone = 8
    ToDoErased = 54
    ToDoNotDone = 9
End Enum
