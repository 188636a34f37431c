Imports Agora.Needle.Ui.Tree

''' <summary>
''' Image indexes for tree icons. Each one stays -1 until it is assigned.
''' </summary>
Public Class VbmTreeIconIndex
    ''' <summary>
    ''' Every field is public and writable with no checks, so any holder of an instance can set any
    ''' value, including another negative number.
    ''' </summary>
    Public ConnectionClosed As Integer = -1
    Public ConnectionOpen As Integer = -1
    Public Budget As Integer = -1
    Public BudgetGroup As Integer = -1
    Public BudgetGroupAdjustment As Integer = -1
    Public Workbook As Integer = -1
    Public WorkbookComplete As Integer = -1
    ''' <summary>
    ''' These five status indexes are separate fields, and nothing here keeps them distinct, so two
    ''' of them may hold the same value.
    ''' </summary>
    Public ProcessingStatusNotReady As Integer = -1
    Public ProcessingStatusReady As Integer = -1
    Public ProcessingStatusValidated As Integer = -1
    Public ProcessingStatusTransferred As Integer = -1
    Public ProcessingStatusFailed As Integer = -1
    Public OtherFileDoc As Integer = -1
    Public OtherFileIce As Integer = -1
End Class
