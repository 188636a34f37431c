' Routes most query operations either to a remote web service or to an in-process local client,
' choosing the route on each call from _Agora.System.WebServiceMode. In web-service mode a method
' converts client DTOs into their WT stub counterparts through _Agora.Library, calls the matching
' _Agora.WebService operation with the current session ID, and converts the reply and any ByRef
' outputs back into client types. In local mode the caller's own arguments go straight to
' _Agora.LocalClient.DTO.Query. Most outputs are copied back only when the returned feedback list
' has no Item, the same test the private CheckFeedback helper applies. Initialize must hand over
' the shared csAgora first. Exceptions are shown through _Agora.Debug.ShowError and become either
' an ERROR_INTERNAL feedback entry or a Nothing result.
Imports WT = Agora.WS.Stubs.Alrivik
Imports Agora.Engine

Public Class csFentenoQuery

  ''' <summary>
  ''' Shared engine context that supplies the mode flag, session ID, web-service proxy, DTO
  ''' conversion library, local client and error display. Every method dereferences it, including
  ''' inside its Catch block.
  ''' </summary>
  Private _Agora As csAgora

  ''' <summary>
  ''' Must run before any other member. The Catch blocks also use _Agora, so a call made while this
  ''' field is still Nothing throws a NullReferenceException out of the method instead of returning
  ''' feedback.
  ''' </summary>
  Friend Sub Initialize(ByRef pAgora As csAgora)

    _Agora = pAgora

  End Sub

#Region " Processing "

  ''' <summary>
  ''' Asks the engine to render a query item as SQL text, which comes back through SQLstatement;
  ''' problems are reported in the returned feedback list. In web-service mode SQLstatement is
  ''' handed straight to the proxy call rather than through a converted copy.
  ''' </summary>
  Public Function ConvertQueryToSQL(ByRef pQueryItem As csDtoQueryItem, _
                                   ByRef SQLstatement As String) As csDtoQueryFeedBackList

    Try

      ' The flag is read on every call rather than cached, so changing
      ' _Agora.System.WebServiceMode alters the route of the very next call on this object.
      If _Agora.System.WebServiceMode Then

        ' The service accepts only WT stub types, so the client item is converted into a
        ' WT.csDtoQueryItem before the call. Nothing in this branch writes back into pQueryItem.
        Dim zQueryItem As WT.csDtoQueryItem = _
          _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)

        ' The proxy returns stub feedback, and CloneObjectFeedBackToClient turns it back into the
        ' csDtoQueryFeedBackList type callers expect. The session ID sent here identifies the
        ' caller's server session, as it does on every web-service call in this class.
        Return _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.QueryConvertQueryToSQL(_Agora.System.SessionID, _
          zQueryItem, SQLstatement))

      Else

        ' Local mode passes the caller's own objects, so any change the local client makes to
        ' pQueryItem or SQLstatement reaches the caller directly, without a conversion step.
        Return _Agora.LocalClient.DTO.Query.ConvertQueryToSQL(pQueryItem, SQLstatement)

      End If

    Catch ex As Exception
      ' Builds '<full type name>.<method> <message>'. For example, an exception with message
      ' 'Timeout' here yields '...csFentenoQuery.ConvertQueryToSQL Timeout'. GetCurrentMethod is
      ' evaluated in this method, so the name is the enclosing method's.
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      ' Failures are returned as data: the caller receives a one-entry list in the ERROR_INTERNAL
      ' category, with the message in both text fields and an empty last argument, instead of the
      ' exception propagating.
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Resolves the descriptions held in ConvertList against an SQL statement, filling the list in
  ''' place and reporting problems as feedback. In web-service mode a stub copy is sent, and results
  ''' are copied back into the caller's object only when the feedback is clean.
  ''' </summary>
  Public Function ConvertDescriptionsToCodePaths(ByVal SQLstatement As String, _
                                                 ByRef ConvertList As csDtoQueryConvertDescriptonList) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        ' The flag is cleared on the caller's list before the copy is made, so the service starts
        ' from FoundAll = False. If the service then reports feedback, the caller's list is left
        ' with FoundAll False rather than a value from an earlier call.
        ConvertList.FoundAll = False
        Dim zConvertList As Object = New WT.csDtoQueryConvertDescriptonList
        _Agora.Library.CloneObject(ConvertList, zConvertList, Nothing)

        Dim zFeedBack As Object = _Agora.Library.CloneObjectFeedBackToClient( _
                                    _Agora.WebService.QueryConvertDescriptionsToCodePaths(_Agora.System.SessionID, SQLstatement, zConvertList))
        ' A Nothing result from the feedback conversion is turned into an ERROR_INTERNAL entry
        ' ending in 'clFeedBack is nothing', so this branch never returns Nothing.
        If zFeedBack Is Nothing Then
          Dim zError As String = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & " clFeedBack is nothing"
          Dim clFeedBack As New csDtoQueryFeedBackList
          clFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, zError, zError, "")
          Return clFeedBack
        Else
          ' An Item of Nothing means the service reported no errors or warnings, and only then are
          ' the stub results copied back into the caller's ConvertList. With feedback present, the
          ' caller's list keeps its pre-call contents apart from the cleared FoundAll.
          If zFeedBack.Item Is Nothing Then
            _Agora.Library.CloneObject(zConvertList, ConvertList, Nothing)
          End If
          Return zFeedBack
        End If

      Else

        ' In local mode the local client receives the caller's list itself, so FoundAll is not
        ' cleared beforehand on this route.
        Return _Agora.LocalClient.DTO.Query.ConvertDescriptionsToCodePaths(SQLstatement, ConvertList)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Runs a batch of SQL statements and returns a single record-set list. There is no feedback list
  ''' for this operation: an exception on either route surfaces to the caller only as a Nothing
  ''' return after ShowError.
  ''' </summary>
  Public Function ExecuteSQLBatch(ByRef QuerySqlList As csDtoQuerySqlList) As csDtoRecordSetList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zRecordSetList As New WT.csDtoRecordSetList

        Dim zQuerySqlList As New WT.csDtoQuerySqlList
        ' The SQL list is copied into a new stub list for sending. Nothing on this route writes
        ' back into QuerySqlList, even though it is declared ByRef.
        _Agora.Library.CloneObject(QuerySqlList, zQuerySqlList, Nothing)
        zRecordSetList = _Agora.WebService.QueryExecuteSQLBatch(_Agora.System.SessionID, zQuerySqlList)
        ' Assigning to the function name sets the result instead of using Return; control then
        ' leaves the Try and reaches End Function, which returns that value. The empty stub list
        ' created above has already been replaced by the service's reply.
        ExecuteSQLBatch = _Agora.Library.CloneObjectQueryRecordSetListToClient(zRecordSetList)

      Else

        Return _Agora.LocalClient.DTO.Query.ExecuteSQLBatch(QuerySqlList)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      ' Nothing is the only failure signal the caller gets here; the error text reaches only
      ' ShowError.
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Executes one SQL statement and hands the rows back through pRecordSet. The stub record set is
  ''' converted to a client record set only when feedback is clean, so on failure pRecordSet keeps
  ''' whatever it held before the call.
  ''' </summary>
  Public Function ExecuteSQL(ByVal SQLstatement As String, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        ' Created before the call so the proxy has an instance to work with; the rows are read
        ' from this same object afterwards. It is held As Object, so the later conversion call is
        ' late-bound.
        Dim zRecordSet As Object = New WT.csDtoRecordSet

        Dim zFeedBack As Object = _
          _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryExecuteSQL(_Agora.System.SessionID, SQLstatement, zRecordSet))
        ' A Nothing conversion result becomes an ERROR_INTERNAL entry ending in 'clFeedBack is
        ' nothing', so this route never returns Nothing.
        If zFeedBack Is Nothing Then
          Dim zError As String = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & " clFeedBack is nothing"
          Dim clFeedBack As New csDtoQueryFeedBackList
          clFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, zError, zError, "")
          Return clFeedBack
        Else
          ' Only clean feedback (Item is Nothing) replaces pRecordSet; with errors or warnings the
          ' caller's record set is left untouched.
          If zFeedBack.Item Is Nothing Then
            pRecordSet = _Agora.Library.CloneObjectQueryRecordSetToClient(zRecordSet)
          End If
          Return zFeedBack
        End If

      Else

        Return _Agora.LocalClient.DTO.Query.ExecuteSQL(SQLstatement, pRecordSet)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Executes a list of structured query items as one batch and returns a single record-set list.
  ''' As with ExecuteSQLBatch, no feedback list exists, and exceptions are signalled by a Nothing
  ''' return.
  ''' </summary>
  Public Function ExecuteBatch(ByRef QueryList As csDtoQueryList) As csDtoRecordSetList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zRecordSetList As New WT.csDtoRecordSetList

        ' CloneObjectQueryListToWS produces the stub list. The next CloneObject call then copies
        ' from the client list onto that same stub list before it is sent.
        Dim zQueryList As WT.csDtoQueryList = _
          _Agora.Library.CloneObjectQueryListToWS(QueryList)
        _Agora.Library.CloneObject(QueryList, zQueryList, Nothing)

        ' The empty stub list created above is discarded here; only the service's reply is
        ' converted back for the caller.
        zRecordSetList = _Agora.WebService.QueryExecuteBatch(_Agora.System.SessionID, zQueryList)
        Return _Agora.Library.CloneObjectQueryRecordSetListToClient(zRecordSetList)

      Else

        Return _Agora.LocalClient.DTO.Query.ExecuteBatch(QueryList)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      ' Nothing is the only failure signal; callers must test for it before using the list.
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Runs a structured query item and returns rows through pRecordSet. pQueryItem is ByVal, so only
  ''' pRecordSet acts as an output.
  ''' </summary>
  Public Function Execute(ByVal pQueryItem As csDtoQueryItem, _
                          ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zRecordSet As Object = New WT.csDtoRecordSet

        Dim zQueryItem As WT.csDtoQueryItem = _
          _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)

        Dim zFeedBack As Object = _
          _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryExecute(_Agora.System.SessionID, zQueryItem, zRecordSet))
        ' Clean feedback replaces pRecordSet with the converted rows. With feedback present, the
        ' caller's record set is left as it was.
        If zFeedBack.Item Is Nothing Then
          pRecordSet = _Agora.Library.CloneObjectQueryRecordSetToClient(zRecordSet)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.Execute(pQueryItem, pRecordSet)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Query Construction "

  ''' <summary>
  ''' Sends an SQL list, a target parameter tag and a delimiter to the engine and returns the
  ''' resulting grouping list. In web-service mode the function name doubles as a local variable: it
  ''' is set to a new client list, filled from the reply, then returned.
  ''' </summary>
  Public Function LookupSQLGrouping(ByRef pQuerySqlList As csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String) As csDtoQueryLookupSQLGroupingList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zLookupSQLGroupingList As New WT.csDtoQueryLookupSQLGroupingList
        ' A fresh client list is created up front so CloneObject has a target to copy the stub
        ' reply into.
        LookupSQLGrouping = New csDtoQueryLookupSQLGroupingList

        Dim zQuerySqlList As New WT.csDtoQuerySqlList
        _Agora.Library.CloneObject(pQuerySqlList, zQuerySqlList, Nothing)
        zLookupSQLGroupingList = _Agora.WebService.QueryLookupSQLGrouping(_Agora.System.SessionID, zQuerySqlList, TargetParmTag, Delimiter)
        ' The stub reply is source and the function's own result is target, so the returned object
        ' is a client-typed list, not the stub.
        _Agora.Library.CloneObject(zLookupSQLGroupingList, LookupSQLGrouping, Nothing)

        Return LookupSQLGrouping

      Else

        Return _Agora.LocalClient.DTO.Query.LookupSQLGrouping(pQuerySqlList, TargetParmTag, Delimiter)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      ' Nothing signals failure; this operation has no feedback list to carry the error.
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Converts each SQL text in pQuerySqlList into a query item collected in pQueryList. In
  ''' web-service mode pQueryList is replaced by a fresh list and filled from the reply whether or
  ''' not feedback is present, so callers should test the feedback before trusting its contents.
  ''' </summary>
  Public Function ConvertSQLToQueryBatch(ByRef pQuerySqlList As csDtoQuerySqlList, ByRef pQueryList As csDtoQueryList) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryList As New WT.csDtoQueryList
        ' Replacing the caller's list here means a web-service call never appends to the list the
        ' caller passed in; it always starts from an empty one.
        pQueryList = New csDtoQueryList

        Dim zQuerySqlList As New WT.csDtoQuerySqlList
        _Agora.Library.CloneObject(pQuerySqlList, zQuerySqlList, Nothing)
        Dim zFeedBack As Object = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.QueryConvertSQLToQueryBatch(_Agora.System.SessionID, zQuerySqlList, zQueryList))
        ' Unlike most methods here, the copy back runs without checking the feedback first.
        _Agora.Library.CloneObject(zQueryList, pQueryList, Nothing)
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.ConvertSQLToQueryBatch(pQuerySqlList, pQueryList)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      ' Returns Nothing rather than an ERROR_INTERNAL list after an exception, so callers must
      ' allow for a Nothing feedback list from this method.
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Parses one SQL statement into a query item returned through pQueryItem, with problems reported
  ''' as feedback.
  ''' </summary>
  Public Function ConvertSQLToQuery(ByVal SQLstatement As String, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As Object = New WT.csDtoQueryItem
        ' pQueryItem is replaced before the call, so if the service reports feedback the caller
        ' ends up with an empty query item, not the one it passed in.
        pQueryItem = New csDtoQueryItem

        Dim zFeedBack As csDtoQueryFeedBackList = _
          _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryConvertSQLToQuery(_Agora.System.SessionID, SQLstatement, zQueryItem))
        ' zFeedBack is typed as the client list here, so Item is bound at compile time. Clean
        ' feedback replaces the empty item with the converted stub item.
        If zFeedBack.Item Is Nothing Then
          pQueryItem = _Agora.Library.CloneObjectQueryItemToClient(zQueryItem)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.ConvertSQLToQuery(SQLstatement, pQueryItem)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Converts an array of SQL strings into query items, returned through query, using the service's
  ''' NoValidation batch operation. The function name holds the feedback so it can be passed to
  ''' CheckFeedback and then returned.
  ''' </summary>
  Public Function ConvertSQLToQueryNoValidationBatch(ByVal sql() As String, ByRef query() As csDtoQueryItem) As csDtoQueryFeedBackList

    Try
      If _Agora.System.WebServiceMode Then
        ' Starts as Nothing; the array read afterwards is the one that comes out of the proxy
        ' call.
        Dim zDtoQueries() As WT.csDtoQueryItem = Nothing
        ConvertSQLToQueryNoValidationBatch = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryConvertSQLToQueryNoValidationBatch(_Agora.System.SessionID, sql, zDtoQueries))
        ' CheckFeedback treats a Nothing list as clean, so the copy loop also runs when the
        ' feedback conversion yields Nothing.
        If Not CheckFeedback(ConvertSQLToQueryNoValidationBatch) Then
          ' The output array is sized to the reply: three returned items give ReDim Preserve
          ' query(2), indices 0 to 2, each of which the loop then fills. An empty reply gives
          ' query(-1), a zero-length array, and the loop does not run. A longer caller array is
          ' truncated to the reply's length.
          ReDim Preserve query(zDtoQueries.Length - 1)
          For i As Integer = 0 To query.Length - 1
            query(i) = _Agora.Library.CloneObjectQueryItemToClient(zDtoQueries(i))
          Next
        End If
        Return ConvertSQLToQueryNoValidationBatch
      Else
        Return _Agora.LocalClient.DTO.Query.ConvertSQLToQueryNoValidationBatch(sql, query)
      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Single-statement form of the NoValidation conversion; the query item comes back through query.
  ''' </summary>
  Public Function ConvertSQLToQueryNoValidation(ByVal sql As String, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Dim zDtoQuery As WT.csDtoQueryItem = Nothing
        ConvertSQLToQueryNoValidation = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryConvertSQLToQueryNoValidation(_Agora.System.SessionID, sql, zDtoQuery))
        ' CheckFeedback returns True only when the list is non-Nothing and has an Item, so query
        ' is replaced when no errors or warnings came back, and also when the feedback list itself
        ' is Nothing.
        If Not CheckFeedback(ConvertSQLToQueryNoValidation) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(zDtoQuery)
        End If
        Return ConvertSQLToQueryNoValidation
      Else
        Return _Agora.LocalClient.DTO.Query.ConvertSQLToQueryNoValidation(sql, query)
      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Validation "

  ''' <summary>
  ''' Validates a query item and returns only feedback. In web-service mode the stub copy is sent
  ''' and nothing is written back into pQueryItem, despite the ByRef.
  ''' </summary>
  Public Function Validate(ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As WT.csDtoQueryItem = _
          _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
        ' The stub feedback is converted straight into the return value; no Item test is needed
        ' because no output object has to be copied back.
        Return _Agora.Library.CloneObjectFeedBackToClient( _
                          _Agora.WebService.QueryValidate(_Agora.System.SessionID, zQueryItem))

      Else

        Return _Agora.LocalClient.DTO.Query.Validate(pQueryItem)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Validates raw SQL text. Only a string and the session ID cross to the service, so no DTO
  ''' conversion is needed on the way out, only on the feedback coming back.
  ''' </summary>
  Public Function ValidateSQL(ByVal SQLstatement As String) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Return _Agora.Library.CloneObjectFeedBackToClient( _
                          _Agora.WebService.QueryValidateSQL(_Agora.System.SessionID, SQLstatement))

      Else

        Return _Agora.LocalClient.DTO.Query.ValidateSQL(SQLstatement)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Query Pages "

  ''' <summary>
  ''' Fetches page PageNo of the result identified by Handle into pRecordSet. PageWasReady is passed
  ''' straight through to both the proxy and the local client and tells the caller whether that page
  ''' was available yet.
  ''' </summary>
  Public Function PageGet(ByVal Handle As String, ByVal PageNo As Integer, ByRef pRecordSet As csDtoRecordSet, ByRef PageWasReady As Boolean) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        ' Created empty so the proxy has a record set to work with; it is converted only if the
        ' page turns out to be ready.
        Dim zRecordSet As Object = New WT.csDtoRecordSet

        Dim zFeedBack As Object = _
          _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryPageGet(_Agora.System.SessionID, Handle, PageNo, zRecordSet, PageWasReady))
        ' With feedback present, neither pRecordSet nor the ready test below is touched, so the
        ' caller's record set keeps its old value.
        If zFeedBack.Item Is Nothing Then
          ' A page that is not ready yields pRecordSet = Nothing instead of a converted empty stub
          ' record set, so a pending page is distinguishable from an empty one both by
          ' PageWasReady and by the Nothing record set.
          If Not PageWasReady Then
            pRecordSet = Nothing
          Else
            pRecordSet = _Agora.Library.CloneObjectQueryRecordSetToClient(zRecordSet)
          End If
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.PageGet(Handle, PageNo, pRecordSet, PageWasReady)

      End If

    Catch ex As Exception
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Releases the result handle identified by Handle on the engine side; only feedback comes back
  ''' from either route.
  ''' </summary>
  Public Function PageHandleClose(ByVal Handle As String) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zRecordSet As Object = New WT.csDtoRecordSet

        Dim zFeedBack As Object = _
          _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryPageHandleClose(_Agora.System.SessionID, Handle))
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.PageHandleClose(Handle)

      End If

    Catch ex As Exception
      ' Here ShowError receives the bare exception message, while the feedback entry built below
      ' carries the type- and method-qualified text.
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Query Templates "

  ''' <summary>
  ''' Loads the query template identified by TemplateCode into pQueryItem, reporting problems as
  ''' feedback.
  ''' </summary>
  Public Function TemplateLoad(ByVal TemplateCode As String, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As New WT.csDtoQueryItem

        Dim zFeedBack As Object = _
          _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryTemplateLoad(_Agora.System.SessionID, TemplateCode, zQueryItem))
        ' Only clean feedback replaces pQueryItem; otherwise the caller keeps the item it passed
        ' in.
        If zFeedBack.Item Is Nothing Then
          pQueryItem = _Agora.Library.CloneObjectQueryItemToClient(zQueryItem)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.TemplateLoad(TemplateCode, pQueryItem)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Normal Field Queries "

  ''' <summary>
  ''' Fetches lookup values for the field at pCodePath in the context of a query item, returning
  ''' them through pLookup. pCodePath is sent separately from pLookup.CodePath, and both reach the
  ''' service.
  ''' </summary>
  Public Function FieldLookupGet(ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As Object = _
          _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
        Dim zLookup As New WT.csDtoLookup
        ' The client lookup is copied member by member into a stub lookup rather than through
        ' CloneObject: its code path and then each Value element. pLookup and its Value array must
        ' be non-Nothing, or the Length access throws and the Catch reports ERROR_INTERNAL.
        zLookup.CodePath = pLookup.CodePath
        ' ReDim to Length - 1 gives the stub the same element count: four values produce indices 0
        ' to 3, and an empty array yields a zero-length one with the copy loop skipped.
        ReDim zLookup.Value(pLookup.Value.Length - 1)
        For i As Integer = 0 To pLookup.Value.Length - 1
          zLookup.Value(i) = pLookup.Value(i)
        Next

        Dim zFeedBack As Object = _
          _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryFieldLookupGet(_Agora.System.SessionID, zQueryItem, pCodePath, zLookup))
        ' On clean feedback pLookup is reassigned to the converted stub lookup; with feedback
        ' present it keeps the caller's original object.
        If zFeedBack.Item Is Nothing Then
          pLookup = _Agora.Library.CloneObjectLookupToClient(zLookup)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.FieldLookupGet(pQueryItem, pCodePath, pLookup)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Fetches details for every code path in pCodePathList, in the context of a query item, into
  ''' pFieldList.
  ''' </summary>
  Public Function FieldDetailsListGet(ByVal pQueryItem As csDtoQueryItem, ByVal pCodePathList As csDtoFieldCodePathList, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As Object = _
          _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
        Dim zFieldList As New WT.csDtoFieldList
        Dim zFieldsCodePathList As New WT.csDtoFieldCodePathList

        ' The client code-path list is source and the stub list is target; the caller's list is
        ' not written back.
        _Agora.Library.CloneObject(pCodePathList, zFieldsCodePathList, Nothing)

        Dim zFeedBack As Object = _
          _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryFieldDetailsListGet(_Agora.System.SessionID, zQueryItem, zFieldsCodePathList, zFieldList))
        ' pFieldList is replaced and filled from the stub list regardless of feedback, so after a
        ' reported error the caller receives whatever the stub list held.
        pFieldList = New csDtoFieldList
        _Agora.Library.CloneObject(zFieldList, pFieldList, Nothing)
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.FieldDetailsListGet(pQueryItem, pCodePathList, pFieldList)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      ' The second text field is left empty here, whereas most other methods repeat zError in it.
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, "", "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Fetches details for one field, named by pCodePath, into pFieldItem. On clean feedback a new
  ''' client field item is created and filled from the stub; otherwise pFieldItem is left as passed.
  ''' </summary>
  Public Function FieldDetailsGet(ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pFieldItem As csDtoFieldItem) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As Object = _
          _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
        Dim zFieldItem As New WT.csDtoFieldItem

        Dim zFeedBack As Object = _
          _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryFieldDetailsGet(_Agora.System.SessionID, zQueryItem, pCodePath, zFieldItem))
        If zFeedBack.Item Is Nothing Then
          pFieldItem = New csDtoFieldItem
          _Agora.Library.CloneObject(zFieldItem, pFieldItem, Nothing)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.FieldDetailsGet(pQueryItem, pCodePath, pFieldItem)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      ' The code path goes in as the last argument, so the internal error is tied to the field
      ' that was being looked up; the second text field is left empty.
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, "", pCodePath)
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " TableLookup Queries "

  ''' <summary>
  ''' Bypasses the mode switch and the error handling entirely and delegates to
  ''' _Agora.Fenteno.Table.LookupGet, so routing, feedback and exceptions for table lookups are
  ''' whatever that method does.
  ''' </summary>
  Public Function TableLookupGet(ByVal pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList

    Return _Agora.Fenteno.Table.LookupGet(pQueryItem, pLookup)

  End Function

#End Region

#Region " Filters & SuperFields "

  'We shall always show all mandatory filters.  However, the 'SuperFields' flag can
  'be set to cause only the super fields to be returned - provided they are in the list
  'of mandatory filters.
  Public Function MandatoryFiltersGet(ByVal pQueryItem As csDtoQueryItem, ByVal SuperFields As Boolean, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList

    ' In web-service mode the SuperFields flag selects one of two separate service operations; in
    ' local mode the flag itself is passed on to the local client.
    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As Object = _
          _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
        Dim zFieldList As New WT.csDtoFieldList

        Dim zFeedBack As New csDtoQueryFeedBackList
        ' The empty feedback list created above is always replaced by one of these two results
        ' before it is tested.
        If SuperFields Then
          zFeedBack = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QuerySuperFiltersGet(_Agora.System.SessionID, zQueryItem, zFieldList))
        Else
          zFeedBack = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryMandatoryFiltersGet(_Agora.System.SessionID, zQueryItem, zFieldList))
        End If
        ' A new client field list replaces pFieldList only on clean feedback; otherwise the caller
        ' keeps the list it passed in.
        If zFeedBack.Item Is Nothing Then
          pFieldList = New csDtoFieldList
          _Agora.Library.CloneObject(zFieldList, pFieldList, Nothing)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.MandatoryFiltersGet(pQueryItem, SuperFields, pFieldList)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Fetches the super-field values for a product code. Only the string crosses to the service, and
  ''' the result list replaces pQuerySuperFieldValueList only on clean feedback.
  ''' </summary>
  Public Function SuperFieldValuesGet(ByVal ProductCode As String, ByRef pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQuerySuperFieldValueList As New WT.csDtoQuerySuperFieldValueList

        Dim zFeedBack As New csDtoQueryFeedBackList
        ' The empty list created on the previous line is replaced by the converted reply; the Item
        ' test below runs on that reply.
        zFeedBack = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.QuerySuperFieldValuesGet(_Agora.System.SessionID, ProductCode, zQuerySuperFieldValueList))
        If zFeedBack.Item Is Nothing Then
          pQuerySuperFieldValueList = New csDtoQuerySuperFieldValueList
          _Agora.Library.CloneObject(zQuerySuperFieldValueList, pQuerySuperFieldValueList, Nothing)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.SuperFieldValuesGet(ProductCode, pQuerySuperFieldValueList)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Queries262 - To Be Decided "

  ''' <summary>
  ''' Produces a buffer string for a query item, returned through Buffer. Buffer goes to the proxy
  ''' directly, and feedback is returned without an Item test because no DTO needs converting back.
  ''' </summary>
  Public Function BufferGet(ByVal pQueryItem As csDtoQueryItem, ByRef Buffer As String) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As Object = _
          _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)

        Dim zFeedBack As New csDtoQueryFeedBackList
        zFeedBack = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.QueryBufferGet(_Agora.System.SessionID, zQueryItem, Buffer))
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.BufferGet(pQueryItem, Buffer)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
        zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Sends a buffer string together with the stub form of pQueryItem; the service's version of the
  ''' item replaces pQueryItem only on clean feedback.
  ''' </summary>
  Public Function BufferSet(ByVal Buffer As String, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As Object = _
          _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
        Dim zFeedBack As New csDtoQueryFeedBackList
        zFeedBack = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.QueryBufferSet(_Agora.System.SessionID, _
                                                               Buffer, zQueryItem))
        If zFeedBack.Item Is Nothing Then
          pQueryItem = _Agora.Library.CloneObjectQueryItemToClient(zQueryItem)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.BufferSet(Buffer, pQueryItem)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Move Query Between Languages "

  ''' <summary>
  ''' Sends the query item together with CurrentLanguage, the language its filter values are in now.
  ''' On clean feedback pQueryItem is replaced by the service's converted version.
  ''' </summary>
  Public Function ConvertFilterValuesToNeutral(ByVal CurrentLanguage As csEngineConstants.LS_LANGUAGE, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As WT.csDtoQueryItem = _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
        Dim zFeedBack As New csDtoQueryFeedBackList
        zFeedBack = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.QueryConvertFilterValuesToNeutral( _
                                                         _Agora.System.SessionID, CurrentLanguage, zQueryItem))
        If zFeedBack.Item Is Nothing Then
          pQueryItem = _Agora.Library.CloneObjectQueryItemToClient(zQueryItem)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.ConvertFilterValuesToNeutral(CurrentLanguage, pQueryItem)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      ' This Add call takes three arguments, without the empty trailing string the other methods
      ' pass.
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError)
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Sends the query item together with ToLanguage, the language its filter values are converted
  ''' into; as with the neutral conversion, pQueryItem is replaced only on clean feedback.
  ''' </summary>
  Public Function ConvertFilterValuesToLanguage(ByVal ToLanguage As csEngineConstants.LS_LANGUAGE, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList

    Try

      If _Agora.System.WebServiceMode Then

        Dim zQueryItem As WT.csDtoQueryItem = _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
        Dim zFeedBack As New csDtoQueryFeedBackList
        zFeedBack = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.QueryConvertFilterValuesToLanguage( _
                                                         _Agora.System.SessionID, ToLanguage, zQueryItem))
        If zFeedBack.Item Is Nothing Then
          pQueryItem = _Agora.Library.CloneObjectQueryItemToClient(zQueryItem)
        End If
        Return zFeedBack

      Else

        Return _Agora.LocalClient.DTO.Query.ConvertFilterValuesToLanguage(ToLanguage, pQueryItem)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      ' Three-argument Add, as in ConvertFilterValuesToNeutral.
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError)
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Validates a query item and returns the cleaned version through query, with problems reported
  ''' as feedback.
  ''' </summary>
  Public Function ValidateAndClean(ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList

    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        ValidateAndClean = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryValidateAndClean(_Agora.System.SessionID, wsQuery))
        ' CheckFeedback False means no errors or warnings, or a Nothing feedback list; in both
        ' cases query is replaced with the service's cleaned item.
        If Not CheckFeedback(ValidateAndClean) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return ValidateAndClean
      Else
        Return _Agora.LocalClient.DTO.Query.ValidateAndClean(query)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Output Items "

  ''' <summary>
  ''' Adds an output item for one code path. Like the editing methods that follow, it round-trips
  ''' the whole query item: the item is converted to a stub, changed by the service, and copied back
  ''' into query only when CheckFeedback finds no errors or warnings.
  ''' </summary>
  Public Function OutputItemAdd(ByRef query As csDtoQueryItem, ByRef codepath As String) As csDtoQueryFeedBackList

    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemAdd = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemAdd(_Agora.System.SessionID, wsQuery, codepath))
        If Not CheckFeedback(OutputItemAdd) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemAdd
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemAdd(query, codepath)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Array overload: all code paths go out in one QueryOutputItemsAdd call instead of one call per
  ''' path, so the query item makes a single round trip.
  ''' </summary>
  Public Function OutputItemAdd(ByRef query As csDtoQueryItem, ByRef codepath() As String) As csDtoQueryFeedBackList

    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        ' The same codepath array is forwarded as is; nothing in this method converts or checks
        ' its elements.
        OutputItemAdd = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemsAdd(_Agora.System.SessionID, wsQuery, codepath))
        If Not CheckFeedback(OutputItemAdd) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemAdd
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemAdd(query, codepath)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Filter Items "

  ''' <param name="isNormalFilter">True if not codepath</param>
  Public Function FilterItemAdd(ByRef query As csDtoQueryItem, ByVal codepath As String, ByRef rowIndex As Integer, ByVal isNormalFilter As Boolean) As csDtoQueryFeedBackList
    ' Adds a filter for codepath at rowIndex, with isNormalFilter forwarded unchanged to both
    ' routes. The query item is written back only on clean feedback.
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        FilterItemAdd = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryFilterItemAdd(_Agora.System.SessionID, wsQuery, codepath, rowIndex, isNormalFilter))
        If Not CheckFeedback(FilterItemAdd) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return FilterItemAdd
      Else
        Return _Agora.LocalClient.DTO.Query.FilterItemAdd(query, codepath, rowIndex, isNormalFilter)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try
  End Function

  ''' <summary>
  ''' Removes the filter at index from the query item; the edited item replaces query only when
  ''' CheckFeedback finds no errors or warnings.
  ''' </summary>
  Public Function FilterItemDelete(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        FilterItemDelete = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryFilterItemDelete(_Agora.System.SessionID, wsQuery, index))
        If Not CheckFeedback(FilterItemDelete) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return FilterItemDelete
      Else
        Return _Agora.LocalClient.DTO.Query.FilterItemDelete(query, index)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Delete Output Items "

  ''' <summary>
  ''' Removes the output item at index. A failed removal leaves the caller's query item exactly as
  ''' it was passed in.
  ''' </summary>
  Public Function OutputItemDelete(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList

    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemDelete = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemDelete(_Agora.System.SessionID, wsQuery, index))
        If Not CheckFeedback(OutputItemDelete) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemDelete
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemDelete(query, index)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Array overload: every index goes out in one QueryOutputItemsDelete call, so the item makes a
  ''' single round trip for the whole set.
  ''' </summary>
  Public Function OutputItemDelete(ByRef query As csDtoQueryItem, ByVal index() As Integer) As csDtoQueryFeedBackList

    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemDelete = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemsDelete(_Agora.System.SessionID, wsQuery, index))
        If Not CheckFeedback(OutputItemDelete) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemDelete
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemDelete(query, index)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Sort Output Items "

  ''' <summary>
  ''' Starts a new sort on the output item at index; the service returns the edited query item,
  ''' copied back only on clean feedback.
  ''' </summary>
  Public Function OutputItemSortNew(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemSortNew = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemSortNew(_Agora.System.SessionID, wsQuery, index))
        If Not CheckFeedback(OutputItemSortNew) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemSortNew
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemSortNew(query, index)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Changes the sort mode of the output item at index, using the same round trip and copy-back
  ''' rule as the other sort operations.
  ''' </summary>
  Public Function OutputItemSortModeChange(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemSortModeChange = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemSortModeChange(_Agora.System.SessionID, wsQuery, index))
        If Not CheckFeedback(OutputItemSortModeChange) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemSortModeChange
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemSortModeChange(query, index)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Moves the sort position of the output item at index one step forward through
  ''' QueryOutputItemSortMoveNext.
  ''' </summary>
  Public Function OutputItemSortMoveNext(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemSortMoveNext = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemSortMoveNext(_Agora.System.SessionID, wsQuery, index))
        If Not CheckFeedback(OutputItemSortMoveNext) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemSortMoveNext
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemSortMoveNext(query, index)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Overload taking count: it calls the separate QueryOutputItemSortMoveNextMultiple operation
  ''' with both index and count instead of repeating the single-step call.
  ''' </summary>
  Public Function OutputItemSortMoveNext(ByRef query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemSortMoveNext = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemSortMoveNextMultiple(_Agora.System.SessionID, wsQuery, index, count))
        If Not CheckFeedback(OutputItemSortMoveNext) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemSortMoveNext
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemSortMoveNext(query, index, count)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Moves the sort position of the output item at index one step back through
  ''' QueryOutputItemSortMovePrevious.
  ''' </summary>
  Public Function OutputItemSortMovePrevious(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemSortMovePrevious = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemSortMovePrevious(_Agora.System.SessionID, wsQuery, index))
        If Not CheckFeedback(OutputItemSortMovePrevious) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemSortMovePrevious
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemSortMovePrevious(query, index)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Overload taking count: it calls QueryOutputItemSortMovePreviousMultiple with both index and
  ''' count in one request.
  ''' </summary>
  Public Function OutputItemSortMovePrevious(ByRef query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemSortMovePrevious = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemSortMovePreviousMultiple(_Agora.System.SessionID, wsQuery, index, count))
        If Not CheckFeedback(OutputItemSortMovePrevious) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemSortMovePrevious
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemSortMovePrevious(query, index, count)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Cancels the sort on the output item at index; as in the other sort methods, the caller's query
  ''' item changes only when the service reports no errors or warnings.
  ''' </summary>
  Public Function OutputItemSortCancel(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(query)
        OutputItemSortCancel = _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryOutputItemSortCancel(_Agora.System.SessionID, wsQuery, index))
        If Not CheckFeedback(OutputItemSortCancel) Then
          query = _Agora.Library.CloneObjectQueryItemToClient(wsQuery)
        End If
        Return OutputItemSortCancel
      Else
        Return _Agora.LocalClient.DTO.Query.OutputItemSortCancel(query, index)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & _
         System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
      Dim zFeedBack As New csDtoQueryFeedBackList
      Dim zError As String = _
        Me.GetType.FullName & "." & _
        System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, _
                     zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Reference Manipulation "

  ''' <summary>
  ''' Extracts reference names from sql into referenceName. Only strings and a string array cross
  ''' the boundary, so neither route converts anything, and no Item test decides whether
  ''' referenceName is updated.
  ''' </summary>
  Public Function GetReferenceNames(ByVal sql As String, ByRef referenceName() As String) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        ' The proxy receives the caller's referenceName array directly, so any filling happens
        ' without an intermediate stub copy.
        Return _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryGetReferenceNames(_Agora.System.SessionID, sql, referenceName))
      Else
        Return _Agora.LocalClient.DTO.Query.GetReferenceNames(sql, referenceName)
      End If
    Catch ex As Exception
      Dim zError As String = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Rewrites sql in terms of reference names; sql is passed ByRef to both routes and the method
  ''' itself only returns the converted feedback.
  ''' </summary>
  Public Function UpdateSqlWithReferenceNames(ByRef sql As String) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Return _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryUpdateSqlWithReferenceNames(_Agora.System.SessionID, sql))
      Else
        Return _Agora.LocalClient.DTO.Query.UpdateSqlWithReferenceNames(sql)
      End If
    Catch ex As Exception
      Dim zError As String = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, zError, zError, "")
      Return zFeedBack
    End Try

  End Function

  ''' <summary>
  ''' Substitutes reference values into sql; the two arrays are forwarded unchanged, and the
  ''' rewritten text comes back through the ByRef sql.
  ''' </summary>
  Public Function UpdateSqlWithReferenceValues(ByRef sql As String, ByVal referenceName() As String, ByVal referenceValue() As String) As csDtoQueryFeedBackList
    Try
      If _Agora.System.WebServiceMode Then
        Return _Agora.Library.CloneObjectFeedBackToClient( _
            _Agora.WebService.QueryUpdateSqlWithReferenceValues(_Agora.System.SessionID, sql, referenceName, referenceValue))
      Else
        Return _Agora.LocalClient.DTO.Query.UpdateSqlWithReferenceValues(sql, referenceName, referenceValue)
      End If
    Catch ex As Exception
      Dim zError As String = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & " " & ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, zError)
      Dim zFeedBack As New csDtoQueryFeedBackList
      zFeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, zError, zError, "")
      Return zFeedBack
    End Try

  End Function

#End Region

#Region " Utility Functions "

  ''' <summary> Returns true is the feedback list contains an error/warning.</summary>
  Private Function CheckFeedback(ByVal feedback As csDtoQueryFeedBackList) As Boolean
    ' A Nothing list counts as no feedback, so callers using this helper treat a Nothing result as
    ' success; True comes only from a list whose Item is non-Nothing.
    If feedback IsNot Nothing Then
      If feedback.Item IsNot Nothing Then
        Return True
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Converts the key to text with CStr and looks it up through _Agora.Culture.TransMes; a key CStr
  ''' cannot convert throws InvalidCastException to the caller, since there is no Try here.
  ''' </summary>
  Private Function Translate(ByVal languageKey As Object) As String
    Return _Agora.Culture.TransMes(CStr(languageKey))
  End Function

#End Region

End Class
