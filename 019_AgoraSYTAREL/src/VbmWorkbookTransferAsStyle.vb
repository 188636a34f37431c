''' <summary>
''' Picks one of two transfer styles, and a variable left unset defaults to ComputeMovement (0).
''' </summary>
Public Enum VbmWorkbookTransferAsStyle
    ComputeMovement = 0
    WriteAsTransactions = 1
End Enum
