''' <summary>
''' Holds one key and its value, both strings that start as Nothing.
''' </summary>
Public Structure VbmWorkbookValuePair
    Public Key As String
    Public Value As String
End Structure
