Imports Agora.Engine.csEngineConstants

''' <summary>
''' The web service's state as csManager.AdminSessionReportGet reports it to Admin.asmx: versions,
''' sessions, workers and products.
''' </summary>
Public Class csDtoAdminReportList
    ''' <summary>
    ''' Both version strings start as empty text, so a report that never sets them still carries a
    ''' value instead of Nothing.
    ''' </summary>
    Public VersionBuild As String = ""
    Public VersionFentenoBase As String = ""
    Public StartedAt As Date
    ''' <summary>
    ''' The nested records are created with each report, so callers can fill Sessions, Worker and
    ''' Products without checking for Nothing first.
    ''' </summary>
    Public Sessions As New csDtoAdminReportSessions
    Public Worker As New csDtoAdminReportWorkerList
    Public Products As New csDtoAdminReportProductList
End Class

Public Class csDtoAdminReportSessions
    Public Terminated As New csDtoAdminReportTerminatedSession
    Public Active As New csDtoAdminReportActiveSessionList
    Public MostSoFar As Integer
    Public DefaultTimeOutMinutes As Integer
End Class

Public Class csDtoAdminReportTerminatedSession
    Public SessionsCount As Integer
    Public SessionsAccessSeconds As Double
End Class

''' <summary>
''' Count is kept by the caller; Add appends an item.
''' </summary>
Public Class csDtoAdminReportActiveSessionList
    Public Count As Integer
    ''' <summary>
    ''' Starting from an empty array lets Add read Item.Length without a Nothing check. Count is a
    ''' separate field and may differ from Item.Length.
    ''' </summary>
    Public Item() As csDtoAdminReportActiveSessionItem = {}

    Public Function Add() As csDtoAdminReportActiveSessionItem
        ' Each call copies the array into one a slot longer. From length 2, ReDim Preserve Item(2)
        ' gives length 3, and the new record lands at index 2 and is returned for the caller to
        ' fill.
        ReDim Preserve Me.Item(Me.Item.Length)
        Me.Item(Me.Item.Length - 1) = New csDtoAdminReportActiveSessionItem
        Return Me.Item(Me.Item.Length - 1)
    End Function
End Class

Public Class csDtoAdminReportActiveSessionItem
    Public SessionID As String
    Public ClientReference As String
    Public UserCode As String
    Public ProfileCode As String
    Public WorkerInUseIndex As Integer
    Public LogonDone As Boolean
    Public LogonKilled As Boolean
    Public LogonKilledAt As Date
    Public Language As LS_LANGUAGE
    Public Access As New csDtoAdminReportActiveSession
End Class

Public Class csDtoAdminReportActiveSession
    Public StartTime As Date
    Public LastTime As Date
    Public LastTimer As Double
    Public LastProcName As String
    Public Count As Long
    Public TotalSeconds As Double
    Public DataFieldCount As Long
    Public TransactionCount As Long
    Public TimeoutMinutes As Integer
    ''' <summary>
    ''' Queries(6) declares seven slots, indices 0 through 6, all Nothing until the caller assigns a
    ''' record to each.
    ''' </summary>
    Public Queries(6) As csDtoAdminReportSessionQueriesStats       'As csSessionAccess.Queries
    Public ElapsedSecSinceStart As Long
    Public ElapsedSecLastAccess As Long
End Class

Public Class csDtoAdminReportSessionQueriesStats
    Public Count As Long
    Public Seconds As Double
    Public DataFieldCount As Long
    Public TransactionCount As Long
    Public LastTime As Date
End Class

''' <summary>
''' Count, LimitMax and LimitBalance are set by the caller; Add appends an item.
''' </summary>
Public Class csDtoAdminReportWorkerList
    Public Count As Integer
    Public LimitMax As Integer
    Public LimitBalance As Integer
    Public Item() As csDtoAdminReportWorkerItem = {}

    Public Function Add() As csDtoAdminReportWorkerItem
        ' Grows Item the same way as the session list and leaves LimitMax, LimitBalance and Count
        ' untouched.
        ReDim Preserve Me.Item(Me.Item.Length)
        Me.Item(Me.Item.Length - 1) = New csDtoAdminReportWorkerItem
        Return Me.Item(Me.Item.Length - 1)
    End Function
End Class

Public Class csDtoAdminReportWorkerItem
    Public ID As Integer
    Public BlobDir As String
    Public Status As csWorkerItem.LS_WORKDER_STATUS
    Public StartStatus As LS_START
    Public ConnectionFailure As Boolean
    Public QueryPagingActive As Boolean
End Class

''' <summary>
''' Unlike the session and worker lists there is no Count field here, so Item.Length is the only
''' count of products.
''' </summary>
Public Class csDtoAdminReportProductList
    Public Item() As csDtoAdminReportProductItem = {}

    Public Function Add() As csDtoAdminReportProductItem
        ReDim Preserve Me.Item(Me.Item.Length)
        Me.Item(Me.Item.Length - 1) = New csDtoAdminReportProductItem
        Return Me.Item(Me.Item.Length - 1)
    End Function
End Class

Public Class csDtoAdminReportProductItem
    Public Code As String
    Public Description As String
    Public Version As String
    ''' <summary>
    ''' BuildDate, like the other Date fields in these records, stays at Date.MinValue when never
    ''' set.
    ''' </summary>
    Public BuildDate As Date
    Public Engine As LS_CONNECTION
    Public IsTerminated As Boolean
End Class
