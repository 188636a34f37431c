' The members of the query-engine core that the csAlchemy* wrappers and the DTO sections call
' and that are not written yet: each refuses with NotImplementedException. The written core
' (products, tables and fields, the current query, its execution, the query buffer) is in
' csAlchemyBaseQuery.vb and csAlchemyBaseTransfer.vb. Parameter and return types here are taken
' from the wrappers that pass them on; where no wrapper shows them they are Object.
Partial Public Class csAlchemyBase
    Inherits csAlchemyGlobal

    Public Enum LS_CONNECTION_POOL_OBJECT
        IS_ADO_NET_CONNECTION = 0
        IS_ADO_NET_COMMAND = 1
    End Enum

    Friend Structure LE_ALCHEMY_GUI_SEND_STRUCT
        Dim Buffer As String
    End Structure

    Friend Structure LE_ALCHEMY_GUI_WINDOW_RESULT_STRUCT
        Dim Count As Integer
    End Structure

    Friend Structure LE_ALCHEMY_GUI_GEN_LOOKUP_CUSTOM_STRUCT
        Dim Value() As String
    End Structure

    Friend Structure LE_ALCHEMY_GUI_GEN_LOOKUP_STRUCT
        Dim Custom As LE_ALCHEMY_GUI_GEN_LOOKUP_CUSTOM_STRUCT
    End Structure

    Friend Structure LE_ALCHEMY_GUI_STRUCT
        Dim Active As Boolean
        Dim EventTextBoxObject As Object
        Dim Send As LE_ALCHEMY_GUI_SEND_STRUCT
        Dim WindowResult As LE_ALCHEMY_GUI_WINDOW_RESULT_STRUCT
        Dim GenLookup As LE_ALCHEMY_GUI_GEN_LOOKUP_STRUCT
    End Structure

    Friend curAlchemyGUI As LE_ALCHEMY_GUI_STRUCT


    Public Function xif(ByVal Condition As Boolean, ByVal Value1 As Object, ByVal Value2 As Object) As Object
        If Condition Then Return Value1
        Return Value2
    End Function

    ''' <summary>
    ''' A new identity for a user session's SQL work; Dead gives the one the session carries once
    ''' it is logged off, which no live session can match.
    ''' </summary>
    Public Function AlchemySessionID(ByVal Dead As Boolean) As String
        Return CStr(xif(Dead, "DEAD-", "")) & Guid.NewGuid.ToString("N").ToUpper
    End Function
    ''' <summary>
    ''' Sets the session state again for every product with a session override script; True when
    ''' one fails.
    ''' </summary>
    Public Function AlchemyProductSessionStatesRefresh() As Boolean
        For i As Short = 1 To curAlchemyDef.ProductCount
            Dim Script As String = curAlchemyDef.Product(i).ControlTags.SessionOverride.ScriptBuffer
            If Script <> "" AndAlso AlchemyProductSessionStatesSet(Script) Then Return True
        Next
        Return False
    End Function
    Public Function AlchemyProductTransMes(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object) As String
        Throw New NotImplementedException("AlchemyProductTransMes: not written yet")
    End Function
    Public Function AlchemyProductConvertOEMtoANSI() As Boolean
        Throw New NotImplementedException("AlchemyProductConvertOEMtoANSI: not written yet")
    End Function
    Public Function AlchemyOutputExtractTypeSegmentGet(ByRef ExtractMode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE, ByRef Offset As Short, ByRef Length As Short) As Object
        Throw New NotImplementedException("AlchemyOutputExtractTypeSegmentGet: not written yet")
    End Function
    ''' <summary>
    ''' True while the current user session is logged on with administrator rights.
    ''' </summary>
    Public Function AlchemyUserIsAdmin() As Object
        Return AlchemyUserIsLoggedOn() AndAlso curUserSession.Item(gUserSessionCurrent).IsAdmin
    End Function
    ''' <summary>
    ''' Starts the query engine on the started engine with a clear query; True (failure) while the
    ''' engine itself has not been started.
    ''' </summary>
    Public Function AlchemyStart() As Boolean
        If Not Engine.System.Started Then Return True
        AlchemyClear(True, True, True)
        Return False
    End Function
    ''' <summary>
    ''' Closes an open result and clears the query, as before the next AlchemyStart.
    ''' </summary>
    Public Function AlchemyShutdown() As Object
        AlchemyClear(True, True, True)
        Return Nothing
    End Function
    Public Function AlchemyProductWindow(Optional ByVal GetIcons As Boolean = Nothing) As csDtoLookup
        Throw New NotImplementedException("AlchemyProductWindow: not written yet")
    End Function
    Public Function AlchemyProductVersion() As String
        Throw New NotImplementedException("AlchemyProductVersion: not written yet")
    End Function
    Public Function AlchemyProductToolTip() As String
        Throw New NotImplementedException("AlchemyProductToolTip: not written yet")
    End Function
    Public Function AlchemyProductSqlTerminate2(ByRef p1 As Object, ByRef p2 As Object) As Object
        Throw New NotImplementedException("AlchemyProductSqlTerminate2: not written yet")
    End Function
    Public Function AlchemyProductSetFirstAvailable() As Boolean
        Throw New NotImplementedException("AlchemyProductSetFirstAvailable: not written yet")
    End Function
    Public Function AlchemyProductIsSet() As Boolean
        Throw New NotImplementedException("AlchemyProductIsSet: not written yet")
    End Function
    Public Function AlchemyProductIconFileName(Optional ByRef Index As Short = Nothing) As String
        Throw New NotImplementedException("AlchemyProductIconFileName: not written yet")
    End Function
    Public Function AlchemyProductHasSuperFields() As Boolean
        Throw New NotImplementedException("AlchemyProductHasSuperFields: not written yet")
    End Function
    Public Function AlchemyProductDesc() As Object
        Throw New NotImplementedException("AlchemyProductDesc: not written yet")
    End Function
    Public Function AlchemyProductCompileDateStamp() As Date
        Throw New NotImplementedException("AlchemyProductCompileDateStamp: not written yet")
    End Function
    Public Function AlchemyProductCompareAreSame(ByRef ProductCode1 As String, ByRef ProductCode2 As String) As Boolean
        Throw New NotImplementedException("AlchemyProductCompareAreSame: not written yet")
    End Function
    Public Function AlchemyProductCodeBaseGet(ByRef ProductCode As String) As String
        Throw New NotImplementedException("AlchemyProductCodeBaseGet: not written yet")
    End Function
    Public Function AlchemyProductAccessDenied() As Boolean
        Throw New NotImplementedException("AlchemyProductAccessDenied: not written yet")
    End Function
    Public Function AlchemyOutputExtractTypeSegmentSet(ByRef ExtractMode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE, ByRef Offset As Short, ByRef Length As Short) As Object
        Throw New NotImplementedException("AlchemyOutputExtractTypeSegmentSet: not written yet")
    End Function
    Public Function AlchemyOEMtoANSI(ByVal OEMStr As String) As String
        Throw New NotImplementedException("AlchemyOEMtoANSI: not written yet")
    End Function
    Public Function AlchemyIsTopRowsPossible() As Boolean
        Throw New NotImplementedException("AlchemyIsTopRowsPossible: not written yet")
    End Function
    Public Function AlchemyIsTopRowsEmulationPossible() As Boolean
        Throw New NotImplementedException("AlchemyIsTopRowsEmulationPossible: not written yet")
    End Function
    Public Function AlchemyIsTopPercentPossible() As Boolean
        Throw New NotImplementedException("AlchemyIsTopPercentPossible: not written yet")
    End Function
    Public Function AlchemyIsSqlIsNullPossible() As Boolean
        Throw New NotImplementedException("AlchemyIsSqlIsNullPossible: not written yet")
    End Function
    Public Function AlchemyIsSqlCaseInsensitivePossible() As Boolean
        Throw New NotImplementedException("AlchemyIsSqlCaseInsensitivePossible: not written yet")
    End Function
    Public Function AlchemyANSItoOEM(ByVal AnsiStr As String) As String
        Throw New NotImplementedException("AlchemyANSItoOEM: not written yet")
    End Function

End Class
