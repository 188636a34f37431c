' Implementers append report print commands to a queue, and three flags select descendants,
' history and notes.
Option Explicit On
Option Strict On
Public Interface IBudgetReportDocumentPrintable

    Sub UpdateQueue(ByRef LineQueue As Queue(Of BudgetReportPrintCommand), ByVal IncludeDescendants As Boolean, ByVal IncludeHistory As Boolean, ByVal IncludeNotes As Boolean)

End Interface
