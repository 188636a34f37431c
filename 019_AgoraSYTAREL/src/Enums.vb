' Enumerations shared across the program. Four of the six start with an Invalid member, so that
' member has the value zero, which is the value an unassigned field of these types holds.
Option Strict On
Option Explicit On 

Public Enum VbmAccountApprovalStyle
    Invalid
    ReadWrite
    Deleted
    Disabled
    ApprovedReviewer
    ApprovedAdministrator
End Enum

Public Enum VbmDateCalendarStyle
    Isoweek
    USWeek
End Enum

Public Enum VbmStoredFileStyle
    Invalid
    Doc
    Ice
    Xls
    Pdf
    Zip
End Enum

Public Enum VbmAccountTypeStyle
    Invalid
    Specific
    [Global]
End Enum

Public Enum VbmBudgetRightStyle
    Invalid
    Templates
    WorkBooks
    Reporting
End Enum

Public Enum VbmAuditHandlerItemStyle
    Audit
    Person
    Budget
End Enum
