' Routes remote-security items and groups between the caller and one of two backends: the
' administration web service or the in-process local client, chosen on each call by the system's
' WebServiceMode flag. Initialize must run first, because every method reads the shared csAgora
' reference it stores. Item passwords are protected with the logon user's password and the session
' ID before they are sent, and unprotected after they come back. Group records pass through
' untouched. Each public method catches exceptions, shows them through the debug error display and
' returns Nothing or False.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports Agora.Engine
Imports Agora.Engine.Enumerations
Imports Agora.WS.Stubs

Public Class csRemoteSecurity

    ''' <summary>
    ''' Shared gateway to system state, library helpers, the web service proxy and the local client;
    ''' it stays Nothing until Initialize runs.
    ''' </summary>
    Private _Agora As csAgora

    Friend Sub Initialize(ByRef pAgora As csAgora)
        _Agora = pAgora
    End Sub

    ''' <summary>
    ''' Joins the trimmed code, the admin key and the current session ID with dots and passes the
    ''' result with Buffer to the library's TripleDES encryption; for example Code " R1 ", AdminKey
    ''' "pw" and session "S9" give "R1.pw.S9". It must build exactly the same string as
    ''' _DataUnProtect, which is why both trim Code the same way.
    ''' </summary>
    Private Function _DataProtect(ByVal Code As String, ByVal AdminKey As String, ByVal Buffer As String) As String
        '--- Encripta la cadena suministrada
        Dim strData As String
        strData = Trim(Code) & "." & AdminKey & "." & _Agora.System.SessionID
        Return _Agora.Library.EncryptTripleDES(strData, Buffer)
    End Function

    ''' <summary>
    ''' Rebuilds the same dotted string from the trimmed code, admin key and current session ID and
    ''' passes it with Buffer to TripleDES decryption, reversing a value protected with those same
    ''' three inputs.
    ''' </summary>
    Private Function _DataUnProtect(ByVal Code As String, ByVal AdminKey As String, ByVal Buffer As String) As String
        '--- Desencripta la cadena suministrada
        Dim strData As String
        strData = Trim(Code) & "." & AdminKey & "." & _Agora.System.SessionID
        Return _Agora.Library.DecryptTripleDES(strData, Buffer)
    End Function

    ''' <summary>
    ''' Rewrites the item's Password in place before it is sent. Admins get the value protected
    ''' under the item's own Code; anyone else gets the fixed "????????" mask, so a non-admin caller
    ''' never sends the real password. A Nothing item is left alone.
    ''' </summary>
    Private Sub _UserProfileItemEncryptPasswords(ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal AdminKey As String, ByVal IsAdmin As Boolean)
        With UserRemoteSecItem
            If UserRemoteSecItem IsNot Nothing Then
                If IsAdmin = True Then
                    .Password = _DataProtect(.Code, AdminKey, .Password)
                Else
                    .Password = "????????"
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Counterpart applied after data comes back. For admins the Password is unprotected with the
    ''' same Code and key; for others it is replaced by the mask, so the value from the backend
    ''' never reaches a non-admin caller.
    ''' </summary>
    Private Sub _UserProfileItemDecryptPasswords(ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByVal AdminKey As String, ByVal IsAdmin As Boolean)
        With UserRemoteSecItem
            If UserRemoteSecItem IsNot Nothing Then
                If IsAdmin = True Then
                    .Password = _DataUnProtect(.Code, AdminKey, .Password)
                Else
                    .Password = "????????"
                End If
            End If
        End With
    End Sub

#Region " Configuration "

    ''' <summary>
    ''' Fetches one item by code from the active backend and unprotects its password using the logon
    ''' user's password and admin flag before returning it.
    ''' </summary>
    Public Function Find(ByVal Code As String) As csDtoUserRemoteSecItem
        Try

            Dim mRet As New csDtoUserRemoteSecItem

            ' In web service mode the reply is a stub object, so its fields are copied into a
            ' fresh engine DTO; in local mode the local client's DTO replaces mRet outright.
            If _Agora.System.WebServiceMode = True Then
                Dim PTemp As Object = _Agora.WebServiceAdmin.UserRemoteSecurityFind(_Agora.System.SessionID, Code)
                _Agora.Library.CloneObject(PTemp, mRet)
            Else
                mRet = _Agora.LocalClient.DTO.User.RemoteSecurity.Find(Code)
            End If

            ' The helper skips a Nothing item, so if the local client returns Nothing, Nothing is
            ' returned without raising.
            _UserProfileItemDecryptPasswords(mRet, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)
            Return mRet

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads every item and unprotects each password in turn, so the list reaches the caller in the
    ''' same readable-or-masked form that Find returns.
    ''' </summary>
    Public Function ListGet() As csDtoUserRemoteSecList
        Try

            Dim mRet As New csDtoUserRemoteSecList

            If _Agora.System.WebServiceMode = True Then
                Dim PTemp As Object = _Agora.WebServiceAdmin.UserRemoteSecurityListGet(_Agora.System.SessionID)
                _Agora.Library.CloneObject(PTemp, mRet)
            Else
                mRet = _Agora.LocalClient.DTO.User.RemoteSecurity.ListGet
            End If

            ' Either the list or its Item array can be Nothing, which skips the loop and returns
            ' the list as received. For a three-item array, UBound is 2 and N runs 0 to 2.
            If mRet IsNot Nothing Then
                If mRet.Item IsNot Nothing Then
                    For N As Integer = 0 To UBound(mRet.Item)
                        _UserProfileItemDecryptPasswords(mRet.Item(N), _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)
                    Next
                End If
            End If

            Return mRet

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Protects the password in the caller's item and sends it, then unprotects it again. This
    ''' returns the ByRef item to its readable form when the call ends; ErrorMessage is filled by
    ''' the backend.
    ''' </summary>
    Public Function Create(ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
        '--- Crea un item de seguridad de usuario particular
        Try

            _UserProfileItemEncryptPasswords(UserRemoteSecItem, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

            If _Agora.System.WebServiceMode = True Then
                ' The web service expects its own stub type, so the item, now carrying the
                ' protected password, is copied into an Admin DTO before sending.
                Dim PTemp0 As New Admin.csDtoUserRemoteSecItem
                _Agora.Library.CloneObject(UserRemoteSecItem, PTemp0)
                ' Assigning to the function name sets the value returned when execution leaves the
                ' Try normally.
                create = _Agora.WebServiceAdmin.UserRemoteSecurityCreate(_Agora.System.SessionID, PTemp0, ErrorMessage)
            Else
                create = _Agora.LocalClient.DTO.User.RemoteSecurity.Create(UserRemoteSecItem, ErrorMessage)
            End If

            ' Runs after the backend call so the caller's ByRef object holds the readable password
            ' again; for a non-admin this leaves the mask.
            _UserProfileItemDecryptPasswords(UserRemoteSecItem, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same protect, send, unprotect sequence as Create, applied to an existing item.
    ''' </summary>
    Public Function Update(ByRef UserRemoteSecItem As csDtoUserRemoteSecItem, ByRef ErrorMessage As String) As Boolean
        '--- Actualiza un item de seguridad de usuario particular
        Try

            _UserProfileItemEncryptPasswords(UserRemoteSecItem, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

            If _Agora.System.WebServiceMode = True Then
                Dim PTemp0 As New Admin.csDtoUserRemoteSecItem
                _Agora.Library.CloneObject(UserRemoteSecItem, PTemp0)
                update = _Agora.WebServiceAdmin.UserRemoteSecurityUpdate(_Agora.System.SessionID, PTemp0, ErrorMessage)
            Else
                ' Local mode passes the engine DTO itself, still holding the protected password.
                update = _Agora.LocalClient.DTO.User.RemoteSecurity.Update(UserRemoteSecItem, ErrorMessage)
            End If

            _UserProfileItemDecryptPasswords(UserRemoteSecItem, _Agora.Users._LogonUserPassword, _Agora.Users._LogonUserIsAdmin)

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Removes an item by code only, with no password handling and no error message, so a backend
    ''' refusal shows only as False.
    ''' </summary>
    Public Function Delete(ByVal Code As String) As Boolean
        '--- Elimina un permiso de seguridad
        Try

            If _Agora.System.WebServiceMode = True Then
                delete = _Agora.WebServiceAdmin.UserRemoteSecurityDelete(_Agora.System.SessionID, Code)
            Else
                delete = _Agora.LocalClient.DTO.User.RemoteSecurity.Delete(Code)
            End If

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region " Groups "

    ''' <summary>
    ''' Group records carry no password, so lookup is a plain pass-through: the web stub result is
    ''' copied into an engine DTO, and the local result is returned as is.
    ''' </summary>
    Public Function GroupFind(ByVal Code As String) As csDtoUserRemoteSecGroupItem
        Try
            If _Agora.System.WebServiceMode = True Then
                Dim PTemp As Object = _Agora.WebServiceAdmin.UserRemoteSecurityGroupFind(_Agora.System.SessionID, Code)
                Dim mRet As New csDtoUserRemoteSecGroupItem
                _Agora.Library.CloneObject(PTemp, mRet)
                Return mRet
            Else
                Return _Agora.LocalClient.DTO.User.RemoteSecurity.GroupFind(Code)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same pass-through pattern for the full group list.
    ''' </summary>
    Public Function GroupListGet() As csDtoUserRemoteSecGroupList
        Try
            If _Agora.System.WebServiceMode = True Then
                Dim PTemp As Object = _Agora.WebServiceAdmin.UserRemoteSecurityGroupListGet(_Agora.System.SessionID)
                Dim mRet As New csDtoUserRemoteSecGroupList
                _Agora.Library.CloneObject(PTemp, mRet)
                Return mRet
            Else
                Return _Agora.LocalClient.DTO.User.RemoteSecurity.GroupListGet
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends the caller's group item unchanged. In web mode a stub copy is sent and nothing is
    ''' copied back, so the ByRef argument does not reflect changes made on the service side.
    ''' </summary>
    Public Function GroupCreate(ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
        '--- Crea un item de seguridad de usuario particular
        Try
            If _Agora.System.WebServiceMode = True Then
                Dim PTemp0 As New Admin.csDtoUserRemoteSecGroupItem
                _Agora.Library.CloneObject(UserRemoteSecGroupItem, PTemp0)
                Return _Agora.WebServiceAdmin.UserRemoteSecurityGroupCreate(_Agora.System.SessionID, PTemp0, ErrorMessage)
            Else
                Return _Agora.LocalClient.DTO.User.RemoteSecurity.GroupCreate(UserRemoteSecGroupItem, ErrorMessage)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GroupCreate for updates, with the same one-way copy in web mode.
    ''' </summary>
    Public Function GroupUpdate(ByRef UserRemoteSecGroupItem As csDtoUserRemoteSecGroupItem, ByRef ErrorMessage As String) As Boolean
        '--- Actualiza un item de seguridad de usuario particular
        Try
            If _Agora.System.WebServiceMode = True Then
                Dim PTemp0 As New Admin.csDtoUserRemoteSecGroupItem
                _Agora.Library.CloneObject(UserRemoteSecGroupItem, PTemp0)
                Return _Agora.WebServiceAdmin.UserRemoteSecurityGroupUpdate(_Agora.System.SessionID, PTemp0, ErrorMessage)
            Else
                Return _Agora.LocalClient.DTO.User.RemoteSecurity.GroupUpdate(UserRemoteSecGroupItem, ErrorMessage)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes a group by code; in either backend, an exception is shown and becomes False.
    ''' </summary>
    Public Function GroupDelete(ByVal Code As String) As Boolean
        '--- Elimina un permiso de seguridad
        Try
            If _Agora.System.WebServiceMode = True Then
                Return _Agora.WebServiceAdmin.UserRemoteSecurityGroupDelete(_Agora.System.SessionID, Code)
            Else
                Return _Agora.LocalClient.DTO.User.RemoteSecurity.GroupDelete(Code)
            End If
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType().FullName & "." & MethodBase.GetCurrentMethod().Name, ex.Message)
            Return False
        End Try
    End Function

#End Region

End Class
