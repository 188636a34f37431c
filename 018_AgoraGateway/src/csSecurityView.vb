' Forwards create, update, delete, find and list requests for security view records to the
' administration web service or the local client, depending on the WebServiceMode flag read on
' each call. Initialize must run first to set the shared csAgora reference every method uses.
' Delete and Find are overloaded so a record can be addressed by code or by bit position. Web
' replies arrive as stub types and are copied into engine DTOs. Any exception is shown through the
' debug display and turned into False or Nothing.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports Agora.Engine
Imports Agora.Engine.Enumerations
Imports Agora.WS.Stubs

Public Class csSecurityView

    ''' <summary>
    ''' Shared gateway set by Initialize and read by every method below.
    ''' </summary>
    Private _Agora As csAgora

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

    ''' <summary>
    ''' Deletes by code. A String argument selects this overload, while a Short argument selects the
    ''' bit-position overload below.
    ''' </summary>
    Public Function Delete(ByVal Code As String) As Boolean
        '--- Elimina un permiso de seguridad
        Try
            If _Agora.System.WebServiceMode = True Then
                Return _Agora.WebServiceAdmin.SecurityViewDeleteByCode(_Agora.System.SessionID, Code)
            Else
                Return _Agora.LocalClient.DTO.SecurityView.Delete(Code)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes by bit position; the web service has a separate operation for this, while the local
    ''' client overloads Delete on the Short type.
    ''' </summary>
    Public Function Delete(ByVal BitPosition As Short) As Boolean
        Try
            If _Agora.System.WebServiceMode = True Then
                Return _Agora.WebServiceAdmin.SecurityViewDeleteByBitPosition(_Agora.System.SessionID, BitPosition)
            Else
                Return _Agora.LocalClient.DTO.SecurityView.Delete(BitPosition)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sends a new record. In web mode a stub copy is sent and not copied back, so the ByRef
    ''' argument is not updated from the service. ErrorMessage carries the backend's reason for a
    ''' False result.
    ''' </summary>
    Public Function Create(ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        '--- Crea un item de seguridad de usuario particular
        Try
            If _Agora.System.WebServiceMode = True Then
                Dim PTemp0 As New Admin.csDtoSecurityViewItem
                _Agora.Library.CloneObject(pSecViewItem, PTemp0)
                Return _Agora.WebServiceAdmin.SecurityViewCreate(_Agora.System.SessionID, PTemp0, ErrorMessage)
            Else
                Return _Agora.LocalClient.DTO.SecurityView.Create(pSecViewItem, ErrorMessage)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same flow as Create, applied to an existing record.
    ''' </summary>
    Public Function Update(ByRef pSecViewItem As csDtoSecurityViewItem, ByRef ErrorMessage As String) As Boolean
        '--- Actualiza un item de seguridad de usuario particular
        Try
            If _Agora.System.WebServiceMode = True Then
                Dim PTemp0 As New Admin.csDtoSecurityViewItem
                _Agora.Library.CloneObject(pSecViewItem, PTemp0)
                Return _Agora.WebServiceAdmin.SecurityViewUpdate(_Agora.System.SessionID, PTemp0, ErrorMessage)
            Else
                Return _Agora.LocalClient.DTO.SecurityView.Update(pSecViewItem, ErrorMessage)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    Public Function Find(ByVal Code As String) As csDtoSecurityViewItem
        Try
            If _Agora.System.WebServiceMode = True Then
                ' This freshly created stub is replaced by the service reply two lines below; only
                ' the reply's fields are copied into the engine DTO.
                Dim mRetWS As New Admin.csDtoSecurityViewItem
                Dim mRet As New csDtoSecurityViewItem
                mRetWS = _Agora.WebServiceAdmin.SecurityViewFindByCode(_Agora.System.SessionID, Code)
                _Agora.Library.CloneObject(mRetWS, mRet)
                Return mRet
            Else
                Return _Agora.LocalClient.DTO.SecurityView.Find(Code)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        ' An exception leaves the Try without returning, so execution falls through to this
        ' Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up by bit position, copying the web reply into an engine DTO the same way as the code
    ''' overload.
    ''' </summary>
    Public Function Find(ByVal BitPosition As Short) As csDtoSecurityViewItem
        Try
            If _Agora.System.WebServiceMode = True Then
                Dim mRetWS As New Admin.csDtoSecurityViewItem
                Dim mRet As New csDtoSecurityViewItem
                mRetWS = _Agora.WebServiceAdmin.SecurityViewFindByBitPosition(_Agora.System.SessionID, BitPosition)
                _Agora.Library.CloneObject(mRetWS, mRet)
                Return mRet
            Else
                Return _Agora.LocalClient.DTO.SecurityView.Find(BitPosition)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads all records; in web mode the stub list is copied into an engine list, so callers
    ''' receive the engine type from either backend.
    ''' </summary>
    Public Function ListGet() As csDtoSecurityViewList
        Try
            If _Agora.System.WebServiceMode = True Then
                Dim mRetWS As New Admin.csDtoSecurityViewList
                Dim mRet As New csDtoSecurityViewList
                mRetWS = _Agora.WebServiceAdmin.SecurityViewListGet(_Agora.System.SessionID)
                _Agora.Library.CloneObject(mRetWS, mRet)
                Return mRet
            Else
                Return _Agora.LocalClient.DTO.SecurityView.ListGet
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
        Return Nothing
    End Function

End Class
