' Fetches tree data (a single branch, a whole list or a recursive structure) from either the web
' service or the local engine DTO layer, depending on _Agora.System.WebServiceMode. The three
' methods share one web service pattern: the query is converted to a stub, and an empty stub tree
' is handed to the service to fill. The returned feedback is converted to the client type. On each
' web service call that does not throw, the ByRef tree argument is replaced with a new client
' object, empty when feedback has items and otherwise copied from the filled stub.
Imports Microsoft.Win32

Imports Agora.Engine

Public Class csFentenoTree
    Private _Agora As csAgora

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

    ''' <summary>
    ''' pCodePath picks the branch and is passed unchanged; the local engine call receives an extra
    ''' True argument that the web service call does not.
    ''' </summary>
    Public Function ListBranchGet(ByRef pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
        Try
            If _Agora.System.WebServiceMode Then
                Dim WSQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
                Dim WSTree As New Agora.WS.Stubs.Alrivik.csDtoTreeList
                Dim Result As csDtoQueryFeedBackList = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.TreeBranchListGet(_Agora.System.SessionID, WSQuery, pCodePath, WSTree))
                Dim Tree As New csDtoTreeList
                ' Feedback items signal a problem, so the caller gets an empty tree plus the
                ' feedback; a Nothing feedback list falls through, and the stub tree is still
                ' copied.
                If Result IsNot Nothing Then
                    If Result.Item IsNot Nothing Then
                        pTreeList = Tree
                        Return Result
                    End If
                End If
                ' CloneObject copies the filled stub into client types, so callers never hold
                ' service stub objects.
                _Agora.Library.CloneObject(WSTree, Tree, Nothing)
                pTreeList = Tree
                Return Result
            Else
                Return _Agora.LocalClient.DTO.Tree.ListBranchGet(pQueryItem, pCodePath, pTreeList, True)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Same flow as ListBranchGet but for the full list, with no code path.
    ''' </summary>
    Public Function ListGet(ByRef pQueryItem As csDtoQueryItem, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
        Try
            If _Agora.System.WebServiceMode Then
                Dim WSQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
                Dim WSTree As New Agora.WS.Stubs.Alrivik.csDtoTreeList
                Dim Result As csDtoQueryFeedBackList = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.TreeListGet(_Agora.System.SessionID, WSQuery, WSTree))
                Dim Tree As New csDtoTreeList
                If Result IsNot Nothing Then
                    If Result.Item IsNot Nothing Then
                        pTreeList = Tree
                        Return Result
                    End If
                End If
                _Agora.Library.CloneObject(WSTree, Tree, Nothing)
                pTreeList = Tree
                Return Result
            Else
                Return _Agora.LocalClient.DTO.Tree.ListGet(pQueryItem, pTreeList)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' DepthLimit defaults to 0 and is passed unchanged to both the service and the local engine,
    ''' which decide how it limits recursion.
    ''' </summary>
    Public Function ListRecursiveGet(ByRef pQueryItem As csDtoQueryItem, ByRef pTreeRecursiveList As csDtoTreeRecursiveList, Optional ByVal DepthLimit As Int16 = 0) As csDtoQueryFeedBackList
        Try
            If _Agora.System.WebServiceMode Then
                Dim WSQuery As Object = _Agora.Library.CloneObjectQueryItemToWS(pQueryItem)
                Dim WSTree As New Agora.WS.Stubs.Alrivik.csDtoTreeRecursiveList
                Dim Result As csDtoQueryFeedBackList = _Agora.Library.CloneObjectFeedBackToClient(_Agora.WebService.TreeRecursiveGet(_Agora.System.SessionID, WSQuery, WSTree, DepthLimit))
                Dim Tree As New csDtoTreeRecursiveList
                If Result IsNot Nothing Then
                    If Result.Item IsNot Nothing Then
                        pTreeRecursiveList = Tree
                        Return Result
                    End If
                End If
                _Agora.Library.CloneObject(WSTree, Tree, Nothing)
                pTreeRecursiveList = Tree
                Return Result
            Else
                Return _Agora.LocalClient.DTO.Tree.ListRecursiveGet(pQueryItem, pTreeRecursiveList, DepthLimit)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

End Class
