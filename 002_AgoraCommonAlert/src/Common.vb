''' <summary>
''' Database is 0 and File is 1, from declaration order.
''' </summary>
Public Enum RequestTypes
    [Database]
    [File]
End Enum

Public Structure RequestEntry
    Dim [Code] As String
    Dim [Value] As String
End Structure
