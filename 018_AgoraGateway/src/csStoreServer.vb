' Gives read, write, list and delete access to server-side stored values and records keyed by
' group and code. Each call goes either to the web service with the session id or to the local
' engine DTO store, chosen by _Agora.System.WebServiceMode. Service results are copied into client
' DTOs through CloneObject, and outgoing records into stub DTOs. Unlike the client and config
' stores, no blank-key check is made here, so Group and Code go straight to the back end. Failures
' are reported through ShowError and turned into False, Nothing or an empty string.
Imports Agora.Engine


Public Class csStoreServer
    Private _Agora As csAgora 'Core Class of Agora system

    ''' <summary>
    ''' Initialize does not create or set this field.
    ''' </summary>
    Public Blob As csStoreServerBlob

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

    ''' <summary>
    ''' Web service mode does not contact the service and returns the literal "??"; an exception
    ''' returns an empty string rather than Nothing.
    ''' </summary>
    Public Function ValueGet(ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String) As String
        Try
            If _Agora.System.WebServiceMode Then
                Return "??"
            Else
                Return _Agora.LocalClient.DTO.Store.Server.ValueGet(Group, Code, DefaultValue)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return ""
    End Function

    Public Function ValueSet(ByVal Group As String, ByVal Code As String, ByVal DataText As String) As Boolean

        Try
            If _Agora.System.WebServiceMode Then
                Return _Agora.WebService.ServerRegisterValueSet(_Agora.System.SessionID, Group, Code, DataText)
            Else
                Return _Agora.LocalClient.DTO.Store.Server.ValueSet(Group, Code, DataText)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' In web service mode the item is copied into a new stub item before sending, and the
    ''' service's Boolean is returned.
    ''' </summary>
    Public Function RecordSet(ByRef ServerItem As csDtoStoreServerItem) As Boolean
        Try
            If _Agora.System.WebServiceMode Then
                Dim Input As New Agora.WS.Stubs.Alrivik.csDtoStoreServerItem
                _Agora.Library.CloneObject(ServerItem, Input, Nothing)
                Return _Agora.WebService.ServerRegisterRecordSet(_Agora.System.SessionID, Input)
            Else
                Return _Agora.LocalClient.DTO.Store.Server.RecordSet(ServerItem)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' The service reply is typed Object and is copied into a fresh client item through
    ''' CloneObject; the local branch returns the engine's item directly.
    ''' </summary>
    Public Function RecordGet(ByVal Group As String, ByVal Code As String) As csDtoStoreServerItem
        Try
            If _Agora.System.WebServiceMode Then
                Dim Result As Object = _Agora.WebService.ServerRegisterRecordGet(_Agora.System.SessionID, Group, Code)
                Dim Item As New csDtoStoreServerItem
                _Agora.Library.CloneObject(Result, Item, Nothing)
                Return Item
            Else
                Return _Agora.LocalClient.DTO.Store.Server.RecordGet(Group, Code)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns a list for the group and code; the service result is copied into a new client list
    ''' the same way as in RecordGet.
    ''' </summary>
    Public Function Find(ByVal Group As String, ByVal Code As String) As csDtoStoreServerList
        Try
            If _Agora.System.WebServiceMode Then
                Dim Result As Object = _Agora.WebService.ServerRegisterListGet(_Agora.System.SessionID, Group, Code)
                Dim Item As New csDtoStoreServerList
                _Agora.Library.CloneObject(Result, Item, Nothing)
                Return Item
            Else
                Return _Agora.LocalClient.DTO.Store.Server.Find(Group, Code)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the back end's Boolean; False also covers an exception.
    ''' </summary>
    Public Function Delete(ByVal Group As String, ByVal Code As String) As Boolean
        Try
            If _Agora.System.WebServiceMode Then
                Return _Agora.WebService.ServerRegisterDelete(_Agora.System.SessionID, Group, Code)
            Else
                Return _Agora.LocalClient.DTO.Store.Server.Delete(Group, Code)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return False
    End Function

End Class
