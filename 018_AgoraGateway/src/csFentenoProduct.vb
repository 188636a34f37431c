' Wraps product operations so callers use one API whether the program runs against a remote web
' service or a local engine client. Nearly every method checks the shared
' `_Agora.System.WebServiceMode` flag and picks one of the two back ends. In web mode, engine DTOs
' are copied into web-stub DTOs and back with `_Agora.Library.CloneObject`. Most methods need
' `Initialize` to have run first; only the single-argument directory lookups fall back to a fresh
' engine object when `_Agora` is Nothing. The two URL-taking overloads skip the mode flag and
' open, use and then end their own service session.
Imports System.Reflection
Imports System.Windows.Forms

Public Class csFentenoProduct

  ''' <summary>
  ''' Set only by `Initialize`. It gives access to the mode flag, session ID, both back ends, the
  ''' cloning helper and error display.
  ''' </summary>
  Private _Agora As csAgora

  Friend Sub Initialize(ByRef pAgora As csAgora)
    _Agora = pAgora
  End Sub

  ''' <summary>
  ''' Results are cached per instance in two tab-delimited strings for as long as the instance
  ''' lives, so a code that failed once keeps returning False without being rechecked.
  ''' </summary>
  Public Function IsValid(ByVal ProductCode As String) As Boolean
    Static Done As String = ""
    Static Fail As String = ""

    Try

      ' A code that is empty, only whitespace or Nothing returns False and is not cached.
      If Trim(ProductCode) = "" Or ProductCode Is Nothing Then Return False

      ' Wrapping the code in tabs makes the search match whole entries only. If Done is TAB "AB1"
      ' TAB, a search for TAB "AB" TAB finds nothing, while TAB "AB1" TAB is found. `InStr` gives
      ' a position above zero on a match, which counts as True.
      Dim TabProductCode As String = vbTab & ProductCode & vbTab
      If InStr(Done, TabProductCode) Then
        Return True
      ElseIf InStr(Fail, TabProductCode) Then
        Return False
      End If

      Dim Result As Boolean
      If _Agora.System.WebServiceMode Then
        Result = _Agora.WebService.ProductIsValid(_Agora.System.SessionID, ProductCode)
      Else
        ' The local check counts as valid only when `Check` returns False.
        Result = (_Agora.LocalClient.Alchemy.Product.Check(ProductCode) = False)
      End If

      If Result Then

        Done &= TabProductCode

      Else

        Fail &= TabProductCode

      End If

      Return Result

    Catch ex As Exception
      ' An exception returns False without caching, so the same code is tried again on the next
      ' call.
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
      Return False
    End Try

  End Function

  Public Function Uninstall(ByVal ProductCode As String) As Boolean
    Try
      ' Uninstalling exists only for the local client; web mode reports False without calling
      ' anything.
      If _Agora.System.WebServiceMode Then Return False
      Return _Agora.LocalClient.DTO.Product.Uninstall(ProductCode)
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
      Return False
    End Try
  End Function


  Public Function SerializeClearAll() As Boolean
    Try
      If _Agora.System.WebServiceMode Then Return False
      Return _Agora.LocalClient.DTO.Product.SerializeClearAll()
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
      Return False
    End Try
  End Function


  Public Function SerializeFentenoValidation(ByRef pModule As Engine.csDtoProductModuleItem, ByRef ErrorMessage As String) As Boolean
    Try
      ' Web mode reports success without validating, unlike its sibling methods, which report
      ' False in web mode.
      If _Agora.System.WebServiceMode Then Return True
      Return _Agora.LocalClient.DTO.Product.SerializeFentenoValidation(pModule, ErrorMessage)
    Catch ex As Exception
      ' `ErrorMessage` is filled here so a caller gets the reason even though the error was
      ' already shown.
      ErrorMessage = ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
      Return False
    End Try
  End Function

  Public Function SerializeModule(ByRef pModule As Engine.csDtoProductModuleItem) As Boolean
    Try
      If _Agora.System.WebServiceMode Then Return False
      Return _Agora.LocalClient.DTO.Product.SerializeModule(pModule)
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
      Return False
    End Try
  End Function


  ''' <summary>
  ''' In web mode the service returns a stub item, and its values are copied into a new engine item.
  ''' On any exception the error is shown and Nothing is returned.
  ''' </summary>
  Public Function Find(ByVal ProductCode As String, ByVal GetIcons As Boolean) As Engine.csDtoProductItem
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsItem As Agora.WS.Stubs.Alrivik.csDtoProductItem
        wsItem = _Agora.WebService.ProductFind(_Agora.System.SessionID, ProductCode, GetIcons)
        Dim pItem = New Engine.csDtoProductItem
        _Agora.Library.CloneObject(wsItem, pItem, Nothing)
        Return pItem
      Else
        Return _Agora.LocalClient.DTO.Product.Find(ProductCode, GetIcons)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
    End Try
    Return Nothing
  End Function

  ''' <summary>
  ''' Calls the private helper with its defaults: icons on, before-logon off, active connections
  ''' only, sub-connections kept.
  ''' </summary>
  Public Function ListGet() As Engine.csDtoProductList
    Return _ListGet()
  End Function

  Public Function ListGet(ByVal GetIcons As Boolean) As Engine.csDtoProductList
    Return _ListGet(GetIcons)
  End Function

  Public Function ListGet(ByVal GetIcons As Boolean, ByVal BeforeLogonMode As Boolean, ByVal ActiveConnectionsOnly As Boolean, ByVal RemoveSubConnection As Boolean) As Engine.csDtoProductList
    Return _ListGet(GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnection)
  End Function


  Private Function _ListGet(Optional ByVal GetIcons As Boolean = True, Optional ByVal BeforeLogonMode As Boolean = False, Optional ByVal ActiveConnectionsOnly As Boolean = True, Optional ByVal RemoveSubConnections As Boolean = False) As Engine.csDtoProductList
    Try
      If _Agora.System.WebServiceMode Then
        Dim wsList As Agora.WS.Stubs.Admin.csDtoProductList
        ' List requests go through the admin service rather than the regular one.
        wsList = _Agora.WebServiceAdmin.ProductListGet(_Agora.System.SessionID, GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections)
        Dim pList = New Engine.csDtoProductList
        _Agora.Library.CloneObject(wsList, pList, Nothing)
        Return pList
      End If
      Return _Agora.LocalClient.DTO.Product.ListGet(GetIcons, BeforeLogonMode, ActiveConnectionsOnly, RemoveSubConnections)
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
    End Try

    Return Nothing
  End Function

  ''' <summary>
  ''' The connection and control-tag members below have no mode check and no error handling. They
  ''' always call the local client, and any exception reaches the caller.
  ''' </summary>
  Public Sub ConnectionExecute(ByVal SQLcmd As String)
    _Agora.LocalClient.DTO.Product.ConnectionExecute(SQLcmd)
  End Sub
  Public Sub ConnectionExecute(ByVal SQLcmd As String, ByVal CommitRequired As Boolean)
    _Agora.LocalClient.DTO.Product.ConnectionExecute(SQLcmd, CommitRequired)
  End Sub
  Public Function ConnectionEngine() As Engine.csEngineConstants.LS_CONNECTION
    Return _Agora.LocalClient.DTO.Product.ConnectionEngine()
  End Function
  Public Function ConnectionPoolsActive() As Boolean
    Return _Agora.LocalClient.DTO.Product.ConnectionPoolsActive()
  End Function

  Public Function ControlTagSectionExecute(ByVal Buffer As String) As Boolean
    Return _Agora.LocalClient.DTO.Product.ControlTagSectionExecute(Buffer)
  End Function

  ''' <summary>
  ''' Works on whatever service the URL names, whatever the current mode. It returns False if no
  ''' session could be started, and exceptions go to the caller.
  ''' </summary>
  Public Function DirectoryImageGet(ByRef Item As Engine.csDtoProductDirectoryItem, ByVal WebServiceURL As String) As Boolean
    Try
      Dim SessionID As String = ""
      Dim FentenoDirectory As String = ""
      Dim oWebService As WS.Stubs.Alrivik.Alrivik = _WebServiceCreateObject(WebServiceURL, MethodInfo.GetCurrentMethod.Name, SessionID)
      If oWebService Is Nothing Then Return False
      Dim oDtoItem = New WS.Stubs.Alrivik.csDtoProductDirectoryItem
      ' Uses `_Agora.Library`, so this overload still needs `Initialize` to have run.
      _Agora.Library.CloneObject(Item, oDtoItem, Nothing)
      Dim Result As Boolean
      Try
        Result = oWebService.ProductDirectoryImageGet(SessionID, oDtoItem)
      Finally
        ' The session opened for this one call is ended even when the call throws.
        oWebService.SessionTerminate(SessionID)
      End Try
      ' Copies the stub back so values the service set reach the caller's `Item`.
      _Agora.Library.CloneObject(oDtoItem, Item, Nothing)
      Return Result
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  Public Function DirectoryImageGet(ByRef Item As Engine.csDtoProductDirectoryItem) As Boolean
    Try
      If _Agora.System.WebServiceMode Then
        Dim oDtoItem = New WS.Stubs.Alrivik.csDtoProductDirectoryItem
        _Agora.Library.CloneObject(Item, oDtoItem, Nothing)
        Dim Result As Boolean = _Agora.WebService.ProductDirectoryImageGet(_Agora.System.SessionID, oDtoItem)
        _Agora.Library.CloneObject(oDtoItem, Item, Nothing)
        Return Result
      End If
      Return _Agora.LocalClient.DTO.Product.DirectoryImageGet(Item)
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
      ' The error is shown and then still thrown, so the caller must handle it too.
      Throw ex
    End Try
  End Function

  Public Function DirectoryImageSet(ByRef Item As Engine.csDtoProductDirectoryItem) As Boolean
    Try
      If _Agora.System.WebServiceMode Then
        Dim oDtoItem = New WS.Stubs.Alrivik.csDtoProductDirectoryItem
        _Agora.Library.CloneObject(Item, oDtoItem, Nothing)
        ' Data goes one way only here; `Item` is not updated from the service.
        Return _Agora.WebService.ProductDirectoryImageSet(_Agora.System.SessionID, oDtoItem, "")
      Else
        Return _Agora.LocalClient.DTO.Product.DirectoryImageSet(Item)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
      Throw ex
    End Try
  End Function

  Public Function DirectoryComparison(ByRef InstalledList As Engine.csDtoProductDirectoryList, ByRef UpdateList As Engine.csDtoProductDirectoryList) As Boolean
    Try

      If _Agora.System.WebServiceMode Then

        Dim oDirectoryInstalled = New WS.Stubs.Alrivik.csDtoProductDirectoryList
        Dim oDirectoryUpdate = New WS.Stubs.Alrivik.csDtoProductDirectoryList
        ' Both lists are copied out and, after the call, copied back, so any changes the service
        ' made to either list reach the caller's objects.
        _Agora.Library.CloneObject(InstalledList, oDirectoryInstalled, Nothing)
        _Agora.Library.CloneObject(UpdateList, oDirectoryUpdate, Nothing)
        Dim Result As Boolean = _Agora.WebService.ProductDirectoryComparison(_Agora.System.SessionID, oDirectoryInstalled, oDirectoryUpdate)
        _Agora.Library.CloneObject(oDirectoryInstalled, InstalledList, Nothing)
        _Agora.Library.CloneObject(oDirectoryUpdate, UpdateList, Nothing)
        Return Result

      Else

        Return _Agora.LocalClient.DTO.Product.DirectoryComparison(InstalledList, UpdateList)

      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodInfo.GetCurrentMethod.Name, ex.Message)
    End Try
    ' On an exception this returns False, the same as a failed comparison.
    Return False
  End Function

  Public Function DirectoryDetailsGet(ByVal FentenoDirectory As String, ByVal FentenoProductFile As String, ByRef Item As Engine.csDtoProductDirectoryItem) As Boolean
    Try

      ' Without `Initialize`, this works directly on a new engine object, so directory details can
      ' be read before a gateway exists.
      If _Agora Is Nothing Then

        Dim Product = New Agora.Engine.csDtoProduct
        Return Product.DirectoryDetailsGet(FentenoDirectory, FentenoProductFile, Item)

      ElseIf _Agora.System.WebServiceMode Then

        Dim wsItem As Agora.WS.Stubs.Alrivik.csDtoProductDirectoryItem = New Agora.WS.Stubs.Alrivik.csDtoProductDirectoryItem
        Dim pItem As Engine.csDtoProductDirectoryItem = New Engine.csDtoProductDirectoryItem
        Dim Result As Boolean = _Agora.WebService.ProductDirectoryDetailsGet(_Agora.System.SessionID, FentenoDirectory, FentenoProductFile, wsItem)
        _Agora.Library.CloneObject(wsItem, pItem, Nothing)
        ' In web mode the caller's reference is replaced with a new object rather than having its
        ' values filled in.
        Item = pItem
        Return Result

      Else

        Return _Agora.LocalClient.DTO.Product.DirectoryDetailsGet(FentenoDirectory, FentenoProductFile, Item)

      End If

    Catch ex As Exception
      Throw ex
    End Try
  End Function

  ''' <summary>
  ''' Opens its own session on the given URL, the same way the URL overload of `DirectoryImageGet`
  ''' does. It returns Nothing if the session cannot be started.
  ''' </summary>
  Public Function DirectoryListGet(ByVal SearchDirectories As String(), ByVal WebServiceURL As String) As Engine.csDtoProductDirectoryList
    Try
      Dim SessionID As String = ""
      Dim FentenoDirectory As String = ""
      Dim oWebService As WS.Stubs.Alrivik.Alrivik = _WebServiceCreateObject(WebServiceURL, MethodInfo.GetCurrentMethod.Name, SessionID)
      If oWebService Is Nothing Then Return Nothing
      Dim oDtoList As WS.Stubs.Alrivik.csDtoProductDirectoryList = Nothing
      Try
        oDtoList = oWebService.ProductDirectoryListGet(SessionID, SearchDirectories)
      Finally
        oWebService.SessionTerminate(SessionID)
      End Try
      Dim pList = New Engine.csDtoProductDirectoryList
      _Agora.Library.CloneObject(oDtoList, pList, Nothing)
      Return pList
    Catch ex As Exception
      Throw ex
    End Try
  End Function

  Public Function DirectoryListGet(ByVal SearchDirectories As String()) As Engine.csDtoProductDirectoryList
    Try

      ' Like `DirectoryDetailsGet`, this falls back to a new engine object when `_Agora` was never
      ' set.
      If _Agora Is Nothing Then

        Dim Product = New Agora.Engine.csDtoProduct
        Return Product.DirectoryListGet(SearchDirectories)

      ElseIf _Agora.System.WebServiceMode Then

        Dim wsList As Agora.WS.Stubs.Alrivik.csDtoProductDirectoryList = _Agora.WebService.ProductDirectoryListGet(_Agora.System.SessionID, SearchDirectories)
        Dim pList = New Engine.csDtoProductDirectoryList
        _Agora.Library.CloneObject(wsList, pList, Nothing)
        Return pList
      End If

      Return _Agora.LocalClient.DTO.Product.DirectoryListGet(SearchDirectories)

    Catch ex As Exception
      Throw ex
    End Try
  End Function

  ''' <summary>
  ''' Returns a service object with an open session and puts that session's ID in `SessionID`. Any
  ''' failure, including a thrown exception, comes back only as Nothing.
  ''' </summary>
  Private Function _WebServiceCreateObject(ByVal WebServiceURL As String, ByVal ClientApp As String, ByRef SessionID As String) As WS.Stubs.Alrivik.Alrivik
    Try
      Dim oWebService As Agora.WS.Stubs.Alrivik.Alrivik = New Agora.WS.Stubs.Alrivik.Alrivik
      Dim InfoMessage As String = ""

      SessionID = ""
      ' A timeout of -1 removes the time limit on calls made with this object.
      oWebService.Timeout = -1

      Dim URL As String = Trim(WebServiceURL)
      ' Normalizes the endpoint without regard to case. A URL ending in /app becomes
      ' /app/ALRIVIK.ASMX, one ending in /app/ gets ALRIVIK.ASMX appended, and one already
      ' ending in /alrivik.asmx is kept.
      Select Case True
        ' `Select Case True` runs only the first case that matches; this empty case leaves a URL
        ' that already names the endpoint as it is.
        Case UCase(URL) Like "*/ALRIVIK.ASMX"
        Case UCase(URL) Like "*/"
          URL &= "ALRIVIK.ASMX"
        Case Else
          URL &= "/ALRIVIK.ASMX"
      End Select

      oWebService.Url = Trim(URL)
      ' Builds an identifier such as `DirectoryListGet/HOST@DOMAIN:USER`, where the first part is
      ' the name of the calling method.
      Dim UserID As String = ClientApp & "/" & SystemInformation.ComputerName & "@" & SystemInformation.UserDomainName & ":" & SystemInformation.UserName
      ' `SessionID` starts empty and is sent with ASSIGN_ID. The callers then use `SessionID` for
      ' their service calls and to end the session.
      Select Case oWebService.SessionStart(SessionID, UserID, WS.Stubs.Alrivik.LS_SESSION_CONTROL.ASSIGN_ID, SessionID, InfoMessage)
        Case WS.Stubs.Alrivik.LS_SESSION_START.OK

        Case Else
          ' Any result other than OK gives up on the object, so the caller gets Nothing and makes
          ' no further calls.
          oWebService = Nothing
          Return Nothing
      End Select
      Return oWebService
    Catch ex As Exception
      Return Nothing
    End Try
  End Function


End Class
