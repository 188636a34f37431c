' Gives callers one dictionary API that works both against a remote web service and against the
' in-process engine, choosing the backend on each call from WebServiceMode. In web-service mode
' each call passes the current SessionID, and objects are copied with Library.CloneObject between
' the service stub types and the local DTO types. Every method catches exceptions, reports them
' through Debug.ShowError under the type-qualified method name, and returns a fallback value
' instead of rethrowing. Initialize must be called first.
Imports Agora.Engine

Public Class csDictionary
    Dim _Agora As csAgora

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub


    Public Function ListGet() As csDtoDictionaryList
        ' The parameterless form passes an empty code to the backend.
        Return _ListGet("")
    End Function
    Public Function ListGet(ByVal Code As String) As csDtoDictionaryList
        Return _ListGet(Code)
    End Function
    Private Function _ListGet(ByVal Code As String) As csDtoDictionaryList
        Try

            If (_Agora.System.WebServiceMode = True) Then
                Dim pDto As Object = _Agora.WebService.DictionaryListGet(_Agora.System.SessionID, Code)
                Dim pList As New csDtoDictionaryList

                ' The service result is copied into a new local csDtoDictionaryList so both modes
                ' return the same type.
                _Agora.Library.CloneObject(pDto, pList)

                Return pList
            Else
                Return _Agora.LocalClient.DTO.Dictionary.ListGet(Code)
            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' On failure callers get Nothing, so the result must be checked before use.
            Return Nothing
        End Try
    End Function

    Public Function FindDescription(ByVal Code As String) As String
        Try
            If (_Agora.System.WebServiceMode = True) Then
                Return _Agora.WebService.DinctionaryFindDescription(_Agora.System.SessionID, Code)
            Else
                Return _Agora.LocalClient.DTO.Dictionary.FindDescription(Code)
            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            ' "??" is the failure result, so a caller cannot tell an error from a description that
            ' reads "??".
            Return "??"
        End Try
    End Function

    Public Function Update(ByRef pDictionaryItem As csDtoDictionaryItem) As Boolean
        Try
            If (_Agora.System.WebServiceMode = True) Then
                Dim dtoDictionaryItem As New Agora.WS.Stubs.Alrivik.csDtoDictionaryItem
                ' In web mode the item is cloned into the service stub type, and nothing from the
                ' call is copied back into pDictionaryItem; only the local path receives the ByRef
                ' item itself.
                _Agora.Library.CloneObject(pDictionaryItem, dtoDictionaryItem)

                Update = _Agora.WebService.DictionaryUpdate(_Agora.System.SessionID, dtoDictionaryItem)

            Else
                Update = _Agora.LocalClient.DTO.Dictionary.Update(pDictionaryItem)

            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function
    Public Function Delete(ByVal Code As String) As Boolean
        Try
            If (_Agora.System.WebServiceMode = True) Then
                Delete = _Agora.WebService.DictionaryDelete(_Agora.System.SessionID, Code)
            Else
                Delete = _Agora.LocalClient.DTO.Dictionary.Delete(Code)
            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

End Class
