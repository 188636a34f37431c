' The query-engine core that the csAlchemy* wrappers and the DTO sections call: its GUI state and
' session members here; products, tables and fields, the current query, its execution and the
' query buffer in csAlchemyBaseQuery.vb and csAlchemyBaseTransfer.vb; fields and lookups in
' csAlchemyBaseField.vb, filters and output in csAlchemyBaseFilter.vb, periods and dates in
' csAlchemyBasePeriod.vb, control tags and the connection pool in csAlchemyBaseControlTags.vb,
' product members in csAlchemyBaseProduct.vb.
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

End Class
