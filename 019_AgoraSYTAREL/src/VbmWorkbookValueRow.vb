''' <summary>
''' Keeps a row's entries in an untyped ArrayList, which is Nothing until assigned.
''' </summary>
Public Structure VbmWorkbookValueRow
    Public Pairs As ArrayList
End Structure
