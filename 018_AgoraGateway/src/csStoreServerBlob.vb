' Forwards blob operations of the server store to the local engine client's DTO layer: fetching,
' creating, updating and deleting a blob, deleting a list of blobs, and finding the temporary blob
' directory. Initialize must run first to set the shared _Agora reference. Each method reports
' problems through _Agora.Debug.ShowError and then returns a fixed failure value: Nothing, -1 or
' False.
Option Strict On
Option Explicit On 

''' <summary>
''' Every method reads _Agora, which is set only by Initialize.
''' </summary>
Public Class csStoreServerBlob

  Private _Agora As csAgora

  Friend Sub Initialize(ByRef pAgora As csAgora)
    _Agora = pAgora
  End Sub

  ''' <summary>
  ''' Rejects Category 0 or BlobID of 0 or less before any lookup, e.g. (5, 0) reports the error and
  ''' returns Nothing; negative categories pass the check.
  ''' </summary>
  Public Function ObjectGet(Category As Integer, BlobID As Integer) As Engine.csDtoStoreServerBlobItem

    Try
      If Category = 0 Or BlobID <= 0 Then
        _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "Category = 0 Or BlobID <= 0")
        Return Nothing
      End If
      If _Agora.System.WebServiceMode Then

      Else
        Return _Agora.LocalClient.DTO.Store.Server.Blob.ObjectGet(Category, BlobID)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try

    Return Nothing

  End Function

  ''' <summary>
  ''' Returns the engine's Integer result; -1 stands for a Nothing item or a caught exception.
  ''' </summary>
  Public Function ObjectSet(ByRef BlobItem As Engine.csDtoStoreServerBlobItem) As Integer

    Try
      If BlobItem Is Nothing Then
        _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "BlobItem Is Nothing")
        Return -1
      End If
      If _Agora.System.WebServiceMode Then

      Else
        Return _Agora.LocalClient.DTO.Store.Server.Blob.ObjectSet(BlobItem)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try

    Return -1

  End Function

  ''' <summary>
  ''' False stands for a Nothing item or a caught exception; otherwise the engine's result is
  ''' returned.
  ''' </summary>
  Public Function ObjectUpdate(ByRef BlobItem As Engine.csDtoStoreServerBlobItem) As Boolean

    Try
      If BlobItem Is Nothing Then
        _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "BlobItem Is Nothing")
        Return False
      End If
      If _Agora.System.WebServiceMode Then

      Else
        Return _Agora.LocalClient.DTO.Store.Server.Blob.ObjectUpdate(BlobItem)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try

    Return False
  End Function

  ''' <summary>
  ''' Uses the same argument check as ObjectGet and returns False when it fails.
  ''' </summary>
  Public Function ObjectDelete(Category As Integer, BlobID As Integer) As Boolean

    Try
      If Category = 0 Or BlobID <= 0 Then
        _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "Category = 0 Or BlobID <= 0")
        Return False
      End If
      If _Agora.System.WebServiceMode Then

      Else
        Return _Agora.LocalClient.DTO.Store.Server.Blob.ObjectDelete(Category, BlobID)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try

    Return False
  End Function

  ''' <summary>
  ''' Unlike the single-item methods, the list is passed on without a Nothing check.
  ''' </summary>
  Public Function ObjectDeleteList(BlobList As Engine.csDtoStoreServerBlobList) As Boolean
    Try
      If _Agora.System.WebServiceMode Then

      Else
        Return _Agora.LocalClient.DTO.Store.Server.Blob.ObjectDeleteList(BlobList)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try

    Return False
  End Function

  ''' <summary>
  ''' Returns the engine server's BlobTempDir, or Nothing after reporting an error.
  ''' </summary>
  Public Function TempDir() As String

    Try
      If _Agora.System.WebServiceMode Then

      Else
        Return _Agora.LocalClient.Engine.Server.BlobTempDir
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
    End Try

    Return Nothing
  End Function

End Class
