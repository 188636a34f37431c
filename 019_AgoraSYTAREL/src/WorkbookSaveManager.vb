' Watches queued workbook files until each one's last-write time moves away from the time captured
' when it was queued. It then reads and compresses the file's bytes and writes them, together with
' status and timestamps, to every database target listed for that file. WorkbookSaveManager holds
' the queue, and its Process loop polls every 100 ms, calling CheckSavedToFileSystem and then
' SaveToDatabase on each unfinished item. Each WorkbookSaveManagerItem runs one transaction per
' target, with four write steps in a fixed order. A committed target is flagged through its
' WorkbookSaveManagerItemConnectionDetail, so later retries skip it.
Imports System.IO
Imports Xceed.Compression

Public Class WorkbookSaveManager

#Region "Private Declarations"

    ''' <summary>
    ''' Queue scanned by Process; Clear replaces it with a new list, and Add appends to it.
    ''' </summary>
    Private _Item As List(Of WorkbookSaveManagerItem)

    ''' <summary>
    ''' Set by Abort and checked after each item in Process, which then returns mid-pass.
    ''' </summary>
    Private _isAbort As Boolean
    ''' <summary>
    ''' When True, Process stops after the first pass that saves no item.
    ''' </summary>
    Private _isFinish As Boolean

#End Region

#Region "Public Methods"

    Public Sub New()

        _Item = New List(Of WorkbookSaveManagerItem)

    End Sub

    Public Sub Add(ByVal FilePath As String, ByVal ConnectionDetails As List(Of WorkbookSaveManagerItemConnectionDetail), ByVal FileGuid As String, ByVal WorkbookGuid As String)

        _Item.Add(New WorkbookSaveManagerItem(FilePath, ConnectionDetails, FileGuid, WorkbookGuid))

    End Sub

    ''' <summary>
    ''' Drops finished items by building a new list of the unfinished ones and swapping it in. The
    ''' order of the remaining items is kept.
    ''' </summary>
    Public Sub Clear()

        Try

            Dim aList As New List(Of WorkbookSaveManagerItem)

            For Each aItem As WorkbookSaveManagerItem In _Item
                If aItem.IsFinished = False Then
                    aList.Add(aItem)
                End If
            Next

            _Item.Clear()
            _Item = aList

        Catch ex As Exception

            oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, "Can't clear items", ex.Message)

        End Try

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' If reading the count throws, the error is logged and the getter falls through to return the
    ''' Integer default, 0.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Try

                Return _Item.Count

            Catch ex As Exception

                oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, "Can't get count of items", ex.Message)

            End Try
        End Get
    End Property

#End Region

#Region "Public Methods"

    Public Sub Process()
        Do
            Try

                ' Counts the items written to the database during this pass only. With _isFinish
                ' set, a pass that saves 2 items loops again, and the next pass that saves 0 ends
                ' the loop.
                Dim iCount As Integer

                iCount = 0

                For Each objItem As WorkbookSaveManagerItem In _Item
                    If objItem.IsFinished = False Then

                        Dim isSavedToFileSystem As Boolean

                        isSavedToFileSystem = False

                        ' The cached flag is read first because CheckSavedToFileSystem returns
                        ' False once an item is already marked saved. Reading the flag lets an
                        ' item whose database write threw, and so stayed unfinished, be retried on
                        ' each pass.
                        isSavedToFileSystem = objItem.IsSavedToFileSystem

                        If isSavedToFileSystem = False Then
                            isSavedToFileSystem = objItem.CheckSavedToFileSystem()
                        End If

                        ' SaveToDatabase marks the item finished unless it throws before its loop
                        ' ends, so most items are written once.
                        If isSavedToFileSystem = True Then
                            objItem.SaveToDatabase()
                            iCount += 1
                        End If
                    End If

                    If _isAbort = True Then
                        Exit Sub
                    End If

                Next

                If _isFinish = True Then
                    If iCount = 0 Then
                        Exit Do
                    End If
                End If

            Catch ex As InvalidOperationException

            End Try

            Threading.Thread.Sleep(100)
        Loop

    End Sub

    Public Sub Abort()

        _isAbort = True

    End Sub

#End Region

End Class

''' <summary>
''' One queued file. It holds the time the file was queued, the file's bytes once it changes, and
''' the database targets still to be written.
''' </summary>
Public Class WorkbookSaveManagerItem

#Region "Private Declarations"

    Private _connectionDetails As List(Of WorkbookSaveManagerItemConnectionDetail)

    Private _filepath As String
    Private _fileGuid As String
    Private _workbookGuid As String

    ''' <summary>
    ''' Last-write time at queue time; any later difference, earlier or later, counts as a save.
    ''' </summary>
    Private _dateInitial As Date
    ''' <summary>
    ''' Local clock at queue time. SaveToDatabaseSystemTable measures the save offset from this
    ''' moment.
    ''' </summary>
    Private _dateSavedStart As Date
    Private _dateSaved As Date

    Private _isSavedToFileSystem As Boolean

    ''' <summary>
    ''' Compressed file bytes. Once filled, they are reused and never re-read.
    ''' </summary>
    Private _fileImage As Byte()

    Private _isFinished As Boolean
    ''' <summary>
    ''' Set only on byte-array or compression failure, and it stops all further checks. A failed
    ''' copy leaves it False so the copy is retried on the next poll.
    ''' </summary>
    Private _isFileImageReadFailure As Boolean
    Private _errorMessage As String

#End Region

    Public Sub New(ByVal FilePath As String, ByVal ConnectionDetails As List(Of WorkbookSaveManagerItemConnectionDetail), ByVal FileGuid As String, ByVal WorkbookGuid As String)

        _filepath = FilePath
        _connectionDetails = ConnectionDetails
        _fileGuid = FileGuid
        _workbookGuid = WorkbookGuid

        _dateInitial = File.GetLastWriteTime(FilePath)
        _dateSavedStart = Now

    End Sub

#Region "Properties"

    Public ReadOnly Property IsFinished() As Boolean
        Get
            Return _isFinished
        End Get
    End Property

    Public ReadOnly Property IsSavedToFileSystem() As Boolean
        Get
            Return _isSavedToFileSystem
        End Get
    End Property

    Public ReadOnly Property FilePath() As String
        Get
            Return _filepath
        End Get
    End Property

    Public ReadOnly Property FileGuid() As String
        Get
            Return _fileGuid
        End Get
    End Property

    Public ReadOnly Property WorkbookGuid() As String
        Get
            Return _workbookGuid
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns True at most once, on the poll where a changed write time is seen and the bytes are
    ''' read. Finished, already-saved or failed items always return False.
    ''' </summary>
    Public Function CheckSavedToFileSystem() As Boolean

        If _isFinished = True Then
            Return False
        End If

        If _isSavedToFileSystem = True Then
            Return False
        End If

        If _isFileImageReadFailure = True Then
            Return False
        End If

        Dim dateFile As Date

        dateFile = File.GetLastWriteTime(_filepath)

        If dateFile <> _dateInitial Then

            If GetFileImage() = False Then
                Return False
            End If

            ' Stored so the database timestamp reflects when the file was written, not when the
            ' change was noticed.
            _dateSaved = dateFile
            _isSavedToFileSystem = True

            Return True
        End If

        Return False

    End Function

    Private Function GetFileImage() As Boolean
        ' A single fixed temp name, overwritten on each copy. The file is read from this copy
        ' rather than in place.
        Dim sTempFile As String = Path.GetTempPath & "TempSource.xls"

        ' Skips rereading when bytes are already held, so a later call does not replace them.
        If _fileImage Is Nothing Then

            Try

                File.Copy(_filepath, sTempFile, True)

                _fileImage = oNeedle.FileToByteArray(sTempFile)

                If _fileImage Is Nothing Then
                    _errorMessage = "Can't convert file to byte array"
                    _isFileImageReadFailure = True
                    oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, _errorMessage, _filepath, _fileGuid, _workbookGuid)
                    Return False
                End If

                Try
                    _fileImage = QuickCompression.Compress(_fileImage)
                Catch ex As Exception
                    _errorMessage = "Can't compress file image"
                    _isFileImageReadFailure = True
                    oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, _errorMessage, _filepath, _fileGuid, _workbookGuid)
                    Return False
                End Try

                File.Delete(sTempFile)

            Catch ex As Exception

                _errorMessage = ex.Message

                oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, "Can't read file", _filepath, _fileGuid, _workbookGuid, ex.Message)

                Return False
            End Try

        End If

        Return True

    End Function

#Region "Save to Database"

    ''' <summary>
    ''' Step one of the transaction writes the workbook file's ProcessingStatus as its integer
    ''' value. With status 2 and Guid a'b, the WHERE becomes Guid='a''b'. ConnectionExecute fills ex
    ''' by reference when it returns False.
    ''' </summary>
    Private Function SaveToDatabaseBudgetFileTable(ByVal Connection As ADODB.Connection, ByVal ConnectionDetail As WorkbookSaveManagerItemConnectionDetail) As Boolean

        Try

            Dim sql As String

            sql = String.Format("UPDATE {0} SET ProcessingStatus = {1} WHERE Guid='{2}'", ConnectionDetail.TableNameBudgetFile, CInt(ConnectionDetail.BudgetFileWorkbook.File.ProcessingStatus).ToString, Replace(ConnectionDetail.BudgetFileWorkbook.File.Guid, "'", "''"))
            Dim ex As Exception = Nothing

            If oAgora.Fenteno.ConnectionExecute(Connection, sql, ex, False) = False Then
                oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, ex.Message, sql)
                Return False
            End If

            Return True

        Catch ex As Exception

            oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, WorkbookGuid, ex.Message)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Step two loads the workbook row matching File.FileGuid through a keyset, client-side,
    ''' optimistic-lock recordset and writes the compressed bytes to its FileImage field. Only the
    ''' current row is updated. Any error returns False, and the Finally block always wraps up the
    ''' recordset.
    ''' </summary>
    Private Function SaveToDatabaseBudgetWorkbookTable(ByVal Connection As ADODB.Connection, ByVal ConnectionDetail As WorkbookSaveManagerItemConnectionDetail) As Boolean

        Try

            Dim sql As String

            sql = String.Format("SELECT * FROM {0} WHERE Guid='{1}'", ConnectionDetail.TableNameBudgetWorkbook, Replace(ConnectionDetail.BudgetFileWorkbook.File.FileGuid, "'", "''"))

            Dim rs As ADODB.Recordset = Nothing

            Try

                oAgora.Fenteno.ConnectionOpenRecordSet(Connection, rs, sql, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)

                rs.Fields("FileImage").Value = oAgora.Fenteno.ValueForRecordSet(_fileImage)

                rs.Update()

                Return True

            Catch ex As Exception

                oAgora.Debug.Warning("Unable to update record", ConnectionDetail.TableNameBudgetWorkbook, ex.Message)

                Return False

            Finally

                oAgora.Fenteno.RecordSetWrapup(rs)

            End Try

        Catch ex As Exception

            oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, WorkbookGuid, ex.Message)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Step three deletes every transfer-value row for this item's FileGuid; nothing is inserted
    ''' here.
    ''' </summary>
    Private Function SaveToDatabaseWorkbookValues(ByVal Connection As ADODB.Connection, ByVal ConnectionDetail As WorkbookSaveManagerItemConnectionDetail) As Boolean

        Try

            Dim sql As String

            sql = "DELETE FROM " & ConnectionDetail.TableNameBudgetWorkbookTransferValues
            sql += " WHERE FileGuid=" & oAgora.Fenteno.ValueFormatForSql(FileGuid, False)

            Dim ex As Exception = Nothing

            If oAgora.Fenteno.ConnectionExecute(Connection, sql, ex, False) = False Then
                oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, ex.Message, sql)
                Return False
            End If

            Return True

        Catch ex As Exception

            oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, WorkbookGuid, ex.Message)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Step four stamps the same server-relative time under three system-table names in turn. The
    ''' first failed update returns False, which rolls back all steps.
    ''' </summary>
    Private Function SaveToDatabaseSystemTable(ByVal Connection As ADODB.Connection, ByVal ConnectionDetail As WorkbookSaveManagerItemConnectionDetail) As Boolean

        Dim sqlWhere As String
        Dim sql As String
        Dim tsTimeDifference As TimeSpan
        Dim dateServer As Date
        Dim dateString As String

        ' Maps the local save time onto the server clock. If the file was written 2.5 minutes
        ' after queuing and the server date was 09:58:00, the stored value is 10:00:30.
        tsTimeDifference = _dateSaved.Subtract(_dateSavedStart)
        dateServer = ConnectionDetail.ServerDateStarted.Add(tsTimeDifference)
        dateString = dateServer.ToString(DatabaseHandlerSystem.DateFormat)

        ' The date is embedded before the loop. Each statement only swaps the {name} placeholder
        ' for a quote-doubled system name.
        sqlWhere = "UPDATE " & ConnectionDetail.TableNameSystem & " SET Data='" & dateString & "' WHERE Name='{name}'"

        Try

            Dim ex As Exception = Nothing

            sql = sqlWhere.Replace("{name}", Replace(ConnectionDetail.SystemColumnNameLastUpdateBudgetFile, "'", "''"))

            If oAgora.Fenteno.ConnectionExecute(Connection, sql, ex, False) = False Then
                oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, ex.Message, sql)
                Return False
            End If

            sql = sqlWhere.Replace("{name}", Replace(ConnectionDetail.SystemColumnNameLastUpdateBudgetWorkbook, "'", "''"))

            If oAgora.Fenteno.ConnectionExecute(Connection, sql, ex, False) = False Then
                oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, ex.Message, sql)
                Return False
            End If

            sql = sqlWhere.Replace("{name}", Replace(ConnectionDetail.SystemColumnNameLastUpdateDisplay, "'", "''"))

            If oAgora.Fenteno.ConnectionExecute(Connection, sql, ex, False) = False Then
                oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, ex.Message, sql)
                Return False
            End If

            Return True

        Catch ex As Exception

            oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, WorkbookGuid, ex.Message)

        End Try

        Return False

    End Function

    ''' <summary>
    ''' Writes the item to each unfinished target in its own transaction. A target that commits is
    ''' flagged so that a later call skips it, and the item is marked finished once the loop
    ''' completes.
    ''' </summary>
    Public Sub SaveToDatabase()
        Try

            Dim iServerQueryTimeOut As Integer = oAgora.Direct.LocalClient.Engine.Connection.ListQueryTimeOut

            For i As Integer = 0 To _connectionDetails.Count - 1
                If _connectionDetails(i).IsFinished = False Then

                    Dim objConnection As New ADODB.Connection

                    ' A zero setting keeps the ADO default connection timeout.
                    If iServerQueryTimeOut <> 0 Then
                        objConnection.ConnectionTimeout = iServerQueryTimeOut
                    End If

                    ' In ADO, 0 means commands wait without a time limit.
                    objConnection.CommandTimeout = 0

                    ' Opened outside the inner Try, so an open failure such as a login error lands
                    ' in the outer Catch and stops the remaining targets.
                    objConnection.Open(_connectionDetails(i).ConnectionString, "", "", -1)

                    Try

                        objConnection.BeginTrans()

                        If SaveToDatabaseBudgetFileTable(objConnection, _connectionDetails(i)) = False Then
                            ' Each step returns False rather than throwing, and the GoTo sends
                            ' every failure to the single rollback below.
                            GoTo RollbackTransaction
                        End If

                        If SaveToDatabaseBudgetWorkbookTable(objConnection, _connectionDetails(i)) = False Then
                            GoTo RollbackTransaction
                        End If

                        If SaveToDatabaseWorkbookValues(objConnection, _connectionDetails(i)) = False Then
                            GoTo RollbackTransaction
                        End If

                        If SaveToDatabaseSystemTable(objConnection, _connectionDetails(i)) = False Then
                            GoTo RollbackTransaction
                        End If

                        objConnection.CommitTrans()

                        _connectionDetails(i).IsFinished = True

                        ' Skips the rollback label after a commit; the Finally block still closes
                        ' the connection.
                        Continue For

RollbackTransaction:

                        objConnection.RollbackTrans()

                    Catch ex As Exception

                        oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, "Error saving file", _filepath, _fileGuid, _workbookGuid, ex.Message)

                        objConnection.RollbackTrans()

                    Finally

                        objConnection.Close()

                    End Try

                End If

            Next

            ' Reached even when some targets rolled back, which ends the item's processing.
            _isFinished = True

            ' Raises a shared flag on the console application to signal that an item finished.
            SytarelMain.ConsoleApplication.ConsoleTreeUpdate = True

        Catch ex As Exception

            oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_DEBUG, "Error saving file", _filepath, _fileGuid, _workbookGuid, ex.Message)

            ' Only a message that starts with this text stops the shared manager. Process then
            ' exits at its next abort check, and other errors leave the item unfinished for the
            ' next pass.
            If ex.Message.IndexOf("Login failed for user") = 0 Then
                SytarelMain.ConsoleApplication.WorkbookSaveManager.Abort()
            End If

        End Try
    End Sub

#End Region

End Class

''' <summary>
''' Settings for one database target of a queued file: its connection, table and system-row names,
''' and the server date used for timestamps. IsFinished is the only value that changes after
''' construction.
''' </summary>
Public Class WorkbookSaveManagerItemConnectionDetail

#Region "Private Declarations"

    Private _connectionString As String
    Private _budgetFileWorkbook As VbmBudgetFileItemHelperWorkbook

    Private _isFinished As Boolean

    Private _tableNameSystem As String
    Private _systemLastUpdateDisplay As String
    Private _systemLastUpdateBudgetFile As String
    Private _systemLastUpdateBudgetWorkbook As String

    Private _tableNameBudgetFile As String
    Private _tableNameBudgetWorkbook As String
    Private _tableNameBudgetWorkbookTransferValues As String

    Private _serverDateStarted As Date

#End Region

    ''' <summary>
    ''' The ServerDate value becomes the base that SaveToDatabaseSystemTable adds the local save
    ''' offset to.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String, ByVal Workbook As VbmBudgetFileItemHelperWorkbook, ByVal ServerDate As Date, ByVal TableNameSystem As String, ByVal TableNameBudgetFile As String, ByVal TableNameBudgetWorkbook As String, ByVal TableNameBudgetWorkbookTransferValues As String, ByVal SystemLastUpdateDisplay As String, ByVal SystemLastUpdateBudgetFile As String, ByVal SystemLastUpdateBudgetWorkbook As String)

        _serverDateStarted = ServerDate
        _connectionString = ConnectionString
        _budgetFileWorkbook = Workbook

        _tableNameSystem = TableNameSystem
        _systemLastUpdateDisplay = SystemLastUpdateDisplay
        _systemLastUpdateBudgetFile = SystemLastUpdateBudgetFile
        _systemLastUpdateBudgetWorkbook = SystemLastUpdateBudgetWorkbook

        _tableNameBudgetFile = TableNameBudgetFile
        _tableNameBudgetWorkbook = TableNameBudgetWorkbook
        _tableNameBudgetWorkbookTransferValues = TableNameBudgetWorkbookTransferValues

    End Sub

#Region "Properties"

    Public ReadOnly Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
    End Property

    Public ReadOnly Property BudgetFileWorkbook() As VbmBudgetFileItemHelperWorkbook
        Get
            Return _budgetFileWorkbook
        End Get
    End Property

    ''' <summary>
    ''' Set by SaveToDatabase after a commit, so that retries of the item do not write this target
    ''' twice.
    ''' </summary>
    Public Property IsFinished() As Boolean
        Get
            Return _isFinished
        End Get
        Set(ByVal Value As Boolean)
            _isFinished = Value
        End Set
    End Property

    Public ReadOnly Property TableNameSystem() As String
        Get
            Return _tableNameSystem
        End Get
    End Property

    Public ReadOnly Property TableNameBudgetFile() As String
        Get
            Return _tableNameBudgetFile
        End Get
    End Property

    Public ReadOnly Property TableNameBudgetWorkbook() As String
        Get
            Return _tableNameBudgetWorkbook
        End Get
    End Property

    Public ReadOnly Property TableNameBudgetWorkbookTransferValues() As String
        Get
            Return _tableNameBudgetWorkbookTransferValues
        End Get
    End Property

    Public ReadOnly Property SystemColumnNameLastUpdateBudgetFile() As String
        Get
            Return _systemLastUpdateBudgetFile
        End Get
    End Property

    Public ReadOnly Property SystemColumnNameLastUpdateBudgetWorkbook() As String
        Get
            Return _systemLastUpdateBudgetWorkbook
        End Get
    End Property

    Public ReadOnly Property SystemColumnNameLastUpdateDisplay() As String
        Get
            Return _systemLastUpdateDisplay
        End Get
    End Property

    Public ReadOnly Property ServerDateStarted() As Date
        Get
            Return _serverDateStarted
        End Get
    End Property

#End Region

End Class
