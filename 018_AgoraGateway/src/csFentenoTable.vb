' Runs table listing, table lookup and table detail queries against either the remote web service
' or the local engine DTO layer, chosen by _Agora.System.WebServiceMode. In web service mode each
' call converts client DTOs into service stub types and sends them with the current session id.
' The reply and any filled output objects are then converted back with the _Agora.Library clone
' helpers. Output parameters are filled from the service only when the returned feedback list has
' no items, and exceptions are reported through ShowError and yield Nothing.
Imports Microsoft.Win32

Imports Agora.Engine

Public Class csFentenoTable
    Private _Agora As csAgora

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

    Public Function ListGet(ByVal ProductCode As String) As csDtoTableList
        Try
            If _Agora.System.WebServiceMode Then
                Dim Result As Object = _Agora.WebService.TableListGet(_Agora.System.SessionID, ProductCode)
                Dim ClientResult As New csDtoTableList
                _Agora.Library.CloneObject(Result, ClientResult, Nothing)
                Return ClientResult
            Else
                Return _Agora.LocalClient.DTO.Table.ListGet(ProductCode)
            End If
        Catch ex As Exception
            ' The product code is added to the error caption so a failure can be tied to the code
            ' requested, e.g. "...ListGet(ABC)".
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & "(" & ProductCode & ")", ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Two-argument overload; hidden tables are left out by passing False.
    ''' </summary>
    Public Function LookupGet(ByRef pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
        Return _LookupGet(pQueryItem, pLookup, False)
    End Function
    Public Function LookupGet(ByRef pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean) As csDtoQueryFeedBackList
        Return _LookupGet(pQueryItem, pLookup, ShowHiddenTables)
    End Function


    ''' <summary>
    ''' Both public overloads end here; pLookup is both input and output and may be replaced by a
    ''' different object.
    ''' </summary>
    Private Function _LookupGet(ByRef pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean) As csDtoQueryFeedBackList
        Try
            If _Agora.System.WebServiceMode Then
                Dim WSLookup As New Agora.WS.Stubs.Alrivik.csDtoLookup
                Dim WSQuery As Agora.WS.Stubs.Alrivik.csDtoQueryItem = _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
                ' A missing lookup is replaced by an empty one so its CodePath and Value can be
                ' read below.
                If pLookup Is Nothing Then pLookup = New csDtoLookup
                WSLookup.CodePath = pLookup.CodePath
                ' Value is copied element by element into a stub array of the same length; for
                ' example, three values give a ReDim to upper index 2.
                ReDim WSLookup.Value(pLookup.Value.Length - 1)
                For i As Integer = 0 To pLookup.Value.Length - 1
                    WSLookup.Value(i) = pLookup.Value(i)
                Next

                Dim Result As csDtoQueryFeedBackList = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.TableLookupHiddenGet(_Agora.System.SessionID, WSQuery, WSLookup, ShowHiddenTables))
                ' No feedback items means the lookup ran without problems, so the caller gets a
                ' client copy of the stub lookup as the service left it; otherwise pLookup is
                ' reset to a new empty lookup.
                If Result.Item Is Nothing Then
                    Dim ClientLookup As csDtoLookup = _Agora.Library.CloneObjectLookupToClient(WSLookup)
                    pLookup = ClientLookup
                Else
                    pLookup = New csDtoLookup
                End If
                Return Result
            Else
                Return _Agora.LocalClient.DTO.Query.TableLookupGet(pQueryItem, pLookup, ShowHiddenTables)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' pTableItem is replaced only when the service reports no feedback items; with feedback it
    ''' keeps whatever the caller passed in, unlike _LookupGet, which resets its output.
    ''' </summary>
    Public Function DetailsGet(ByVal pQueryItem As csDtoQueryItem, ByRef pTableItem As csDtoTableItem) As csDtoQueryFeedBackList
        Try
            If _Agora.System.WebServiceMode Then
                Dim WSItem As New Agora.WS.Stubs.Alrivik.csDtoTableItem
                Dim WSQuery As Agora.WS.Stubs.Alrivik.csDtoQueryItem = _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
                Dim Result As csDtoQueryFeedBackList = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.TableDetailsGet(_Agora.System.SessionID, WSQuery, WSItem))
                If Result.Item Is Nothing Then
                    pTableItem = New csDtoTableItem
                    _Agora.Library.CloneObject(WSItem, pTableItem, Nothing)
                End If
                Return Result
            Else
                Return _Agora.LocalClient.DTO.Query.TableDetailsGet(pQueryItem, pTableItem)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

End Class
