Imports Agora.Engine.csEngineConstants
Imports Agora.Engine.csDtoUser

''' <summary>
''' Sends user logon, validation, single sign-on and user administration either to the web service
''' (when _Agora.System.WebServiceMode is set) or to the in-process LocalClient engine. It also
''' keeps the logged-on user's code, password and hashes for the session. Initialize must run first,
''' because every member reads _Agora. Logon must succeed before Logoff. The admin members act only
''' while the logged-on code is "system".
''' </summary>
Public Class csUsers

#Region " Module Variables "

  ''' <summary>
  ''' The owner that supplies System, Library, WebService, WebServiceAdmin, LocalClient and Debug.
  ''' It stays Nothing until Initialize runs, so a member called earlier fails inside its own Try
  ''' block.
  ''' </summary>
  Private _Agora As csAgora

  ''' <summary>
  ''' Logon sets this to the trimmed user code and Logoff clears it. Logon's "already logged on"
  ''' guard, Logoff's "nobody logged on" guard, LogonDone and LogonKilled all test whether it is
  ''' empty.
  ''' </summary>
  Friend _LogonUserCode As String = ""
  ''' <summary>
  ''' The password that was typed in or taken from an SSO packet. Every admin password field uses it
  ''' as the AdminKey part of the Triple-DES key, so data encrypted under one logon only decrypts
  ''' under a logon with the same password.
  ''' </summary>
  Friend _LogonUserPassword As String = ""
  ''' <summary>
  ''' Logon sets this True only when the trimmed code equals "system" in any letter case.
  ''' _IsAdminUser reads it to gate each admin member.
  ''' </summary>
  Friend _LogonUserIsAdmin As Boolean
  ''' <summary>
  ''' The key that was sent to the logon call. It is either the session hash from _UserLogonHash or
  ''' the raw UserCode when that code was a datalink token or already hashed. Logoff uses it when it
  ''' is given a blank code.
  ''' </summary>
  Friend _LogonUserHash As String = ""
  ''' <summary>
  ''' The SHA hash of "CODE.password" with no session ID. Unlike _LogonUserHash, it gives the same
  ''' value for the same credentials in every session.
  ''' </summary>
  Friend _LogonUserHashSimple As String = ""

#End Region

#Region " Initialize "

  ''' <summary>
  ''' Must run before any other member, because each of them dereferences _Agora without a Nothing
  ''' check.
  ''' </summary>
  Friend Sub Initialize(ByRef pAgora As csAgora)

    _Agora = pAgora

  End Sub

#End Region

#Region " Data Protection "

  ''' <summary>
  ''' Reads the flag from the csUsers instance that _Agora.Users returns, not from Me. Every admin
  ''' member stops, or returns an empty object or False, when this is False.
  ''' </summary>
  Private Function _IsAdminUser() As Boolean
    Return _Agora.Users._LogonUserIsAdmin
  End Function

  ''' <summary>
  ''' Encrypts Buffer with Triple-DES under the key "UserCode.AdminKey.SessionID", with UserCode
  ''' trimmed but not upper-cased. For example, code " bob ", key "pw" and session "S1" give the key
  ''' "bob.pw.S1". Because the session ID is part of the key, text protected here decrypts only in
  ''' the same session.
  ''' </summary>
  Private Function _DataProtect(ByVal UserCode As String, ByVal AdminKey As String, ByVal Buffer As String) As String
    Return _Agora.Library.EncryptTripleDES(Trim(UserCode) & "." & AdminKey & "." & _Agora.System.SessionID, Buffer)
  End Function

  ''' <summary>
  ''' The inverse of _DataProtect. Decryption recovers the text only when the same trimmed code,
  ''' admin key and session ID are used that produced the ciphertext.
  ''' </summary>
  Private Function _DataUnProtect(ByVal UserCode As String, ByVal AdminKey As String, ByVal Buffer As String) As String
    Return _Agora.Library.DecryptTripleDES(Trim(UserCode) & "." & AdminKey & "." & _Agora.System.SessionID, Buffer)
  End Function

  ''' <summary>
  ''' Encrypts the item in place. The main password's key uses the item's Code. Each product-mapping
  ''' AdditionalPassword uses the mapping's Code joined to the entry's Code; for example, mapping
  ''' "M" and entry "X" give the user part "M.X". Create and Update call this just before saving and
  ''' _UserItemDecryptPasswords just after.
  ''' </summary>
  Private Sub _UserItemEncryptPasswords(ByRef UserAdminItem As Agora.Engine.csDtoUserAdminItem)
    With UserAdminItem
      'Encrypt User's Password
      UserAdminItem.Password.Password = _DataProtect(UserAdminItem.Code, _LogonUserPassword, UserAdminItem.Password.Password)
      'Now encrypt any "Additional Passwords"
      If Not .ProductMapping Is Nothing AndAlso Not .ProductMapping.Item Is Nothing Then
        ' The Nothing checks above skip items that have no mapping. An empty Item array has UBound
        ' -1, so the loop runs zero times.
        With .ProductMapping
          For idx As Integer = 0 To UBound(.Item)
            'Item(idx).Code = MapCode
            'Item(idx).Details.AdditionalPassword = Encrypted PW
            .Item(idx).Details.AdditionalPassword = _DataProtect(.Code & "." & .Item(idx).Code, _LogonUserPassword, .Item(idx).Details.AdditionalPassword)
          Next idx
        End With
      End If
    End With
  End Sub

  ''' <summary>
  ''' Mirrors _UserItemEncryptPasswords with the same key composition, so a round trip returns the
  ''' original plain passwords to the caller's object.
  ''' </summary>
  Private Sub _UserItemDecryptPasswords(ByRef UserAdminItem As Agora.Engine.csDtoUserAdminItem)
    With UserAdminItem
      'Decrypt User's Password
      UserAdminItem.Password.Password = _DataUnProtect(UserAdminItem.Code, _LogonUserPassword, UserAdminItem.Password.Password)
      'Now decrypt any of the "Additional Passwords"
      If Not .ProductMapping Is Nothing AndAlso Not .ProductMapping.Item Is Nothing Then
        With .ProductMapping
          ' Uses the same mapping-code plus entry-code user part as the encrypt loop. If the two
          ' loops drift apart, AdditionalPassword values will no longer decrypt.
          For idx As Integer = 0 To UBound(.Item)
            'Item(idx).Code = MapCode
            'Item(idx).Details.AdditionalPassword = Decrypted PW
            .Item(idx).Details.AdditionalPassword = _DataUnProtect(.Code & "." & .Item(idx).Code, _LogonUserPassword, .Item(idx).Details.AdditionalPassword)
          Next idx
        End With
      End If
    End With
  End Sub

#End Region

#Region " Validation "

  ''' <summary>
  ''' Hashes "CODE.password.SessionID" with the code upper-cased and trimmed, so the code's letter
  ''' case is ignored but the password's is not. For example, "bob", "Pw" and "S1" hash the text
  ''' "BOB.Pw.S1". The same credentials give a different hash in another session.
  ''' </summary>
  Private Function _UserLogonHash(ByVal UserCode As String, ByVal UserPassword As String, ByVal SessionID As String) As String
    Return _Agora.Library.HashKeySHA(Trim(UserCode.ToUpper) & "." & UserPassword & "." & SessionID)
  End Function

  ''' <summary>
  ''' Checks credentials without storing any logon state. With no active session it returns
  ''' INTERNAL_ERROR. On an exception it shows the error and returns whatever value Validate holds
  ''' at that moment, which is the enum's zero value if nothing has been assigned yet.
  ''' </summary>
  Public Function Validate(ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByRef Message As String) As Agora.Engine.csDtoUser.LS_USER_VALIDATE

    Try
      Dim APIUserCode As String
      Dim oRetVal As Object
      Dim pParam1 As Object, pParam2 As Object
      ' The web-service stub has its own validate-mode enum, so the engine's Mode is converted
      ' into it through CloneObject rather than by a direct cast.
      Dim nStubMode As Agora.WS.Stubs.Alrivik.LS_USER_VALIDATE_MODE

      If Not _Agora.System.SessionActive Then
        _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, "No active Session")
        Return LS_USER_VALIDATE.INTERNAL_ERROR
      End If

      ' Datalink tokens and codes that are already hashed are sent unchanged. Only a plain
      ' code/password pair is turned into the session hash here. Logon repeats the same choice, so
      ' the two must stay in step.
      If _IsUserDataLinkToken(UserCode) Then
        APIUserCode = UserCode
      ElseIf UserDetailsAreHashed(UserCode, UserPassword) Then
        APIUserCode = UserCode
      Else
        APIUserCode = _UserLogonHash(UserCode, UserPassword, _Agora.System.SessionID)
      End If

      ' CloneObject takes Object arguments, so Mode and the stub enum go through pParam1/pParam2
      ' and are read back from them afterwards.
      If _Agora.System.WebServiceMode Then
        pParam1 = Mode
        pParam2 = nStubMode
        _Agora.Library.CloneObject(pParam1, pParam2)
        nStubMode = pParam2
        Mode = pParam1
        ' Only the hash (or token) is sent as the code, with an empty password argument, so this
        ' call carries no plain password.
        oRetVal = _Agora.WebService.UserValidate(_Agora.System.SessionID, _
                                                 APIUserCode, _
                                                 "", _
                                                 nStubMode, _
                                                 LastAttempt, _
                                                 Message)
        ' The service answers with its stub enum boxed as Object. It is cloned into the function's
        ' return variable to become the engine's LS_USER_VALIDATE.
        pParam1 = oRetVal
        pParam2 = Validate
        _Agora.Library.CloneObject(pParam1, pParam2)
        Validate = pParam2
      ElseIf APIUserCode <> UserCode Then
        ' The engine beside the gateway takes the code and password as given (its hash finds no user for a
        ' wrong password), so that its answer comes back as it gives it: a wrong password, not an unknown name.
        Return _Agora.LocalClient.DTO.User.Validate(UserCode, UserPassword, Mode, LastAttempt, Message)
      Else
        ' Reached only for token or pre-hashed codes (APIUserCode equals UserCode). These go to
        ' the local engine with an empty password, as they do in web mode.
        Return _Agora.LocalClient.DTO.User.Validate(APIUserCode, "", Mode, LastAttempt, Message)
      End If

    Catch ex As Exception
      ' The error is shown but not rethrown, so the caller gets whatever value Validate held when
      ' the exception occurred.
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
    End Try

  End Function

  ''' <summary>
  ''' In web mode the engine list is cloned into a stub list, the service fills it, and the stub
  ''' list is cloned back. The caller therefore sees the results through the ByRef pTransList. It
  ''' returns False on any exception.
  ''' </summary>
  Private Function TransKeysGet(ByRef pTransList As Agora.Engine.csDtoTranslateList) As Boolean

    Try
      Dim pWebServiceTransList As Agora.WS.Stubs.Alrivik.csDtoTranslateList
      Dim oRetVal As Boolean
      Dim pParam1 As Object, pParam2 As Object

      If _Agora.System.WebServiceMode Then
        pWebServiceTransList = New Agora.WS.Stubs.Alrivik.csDtoTranslateList
        pParam1 = pTransList
        pParam2 = pWebServiceTransList
        _Agora.Library.CloneObject(pParam1, pParam2)
        pWebServiceTransList = pParam2
        pTransList = pParam1
        oRetVal = _Agora.WebService.LanguageTransKeysGet(_Agora.System.SessionID, pWebServiceTransList)
        pParam1 = pWebServiceTransList
        pParam2 = pTransList
        _Agora.Library.CloneObject(pParam1, pParam2)
        pTransList = pParam2
        pWebServiceTransList = pParam1
        Return oRetVal
      Else
        Return _Agora.LocalClient.DTO.Language.TransKeysGet(pTransList)
      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return False
    End Try

  End Function

  Private Function _TransMes(ByVal LanguageKey As String) As String
    Try
      Dim pTrans As Agora.Engine.csDtoTranslationItem
      Dim pTransList As Agora.Engine.csDtoTranslateList

      ' Left on an empty key gives "", which is not "@", so an empty key comes back as "".
      If Left(LanguageKey, 1) <> "@" Then Return LanguageKey

      If _Agora.System.WebServiceMode Then
        pTransList = New Agora.Engine.csDtoTranslateList
        pTrans = pTransList.Add(LanguageKey)
        TransKeysGet(pTransList)
        Return pTransList.Item(0).Description
      Else
        Return _Agora.LocalClient.DTO.Language.TransMes(LanguageKey, Nothing, Nothing, Nothing, Nothing, Nothing)
      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return "???" & LanguageKey
    End Try
  End Function

  Private Function WindowsGetUserName() As String
    Try
      Return System.Environment.UserName
    Catch ex As Exception
      Return "??"
    End Try
  End Function

  Private Function WindowsGetUserDomain() As String
    Try
      Return System.Environment.UserDomainName
    Catch ex As Exception
      Return ""
    End Try
  End Function

  Public Function SingleSignOnActive(ByVal AdminOnly As Boolean, _
                                     ByRef UserMessage As String, _
                                     ByRef UserCodeHash As String, _
                                     ByRef Language As Agora.Engine.csEngineConstants.LS_LANGUAGE _
                                     ) As csUserSingleSignOn.LS_USER_SINGLE_SIGNON

    Try
      Dim WinLogonUserName As String = ""
      Dim mUserCode As String = ""
      Dim mPassword As String = ""
      Dim mPacketMessage As String = ""
      Dim mPacketHash As String = ""
      Dim pUserLanguage As Agora.Engine.csEngineConstants.LS_LANGUAGE

      '******************************************************************************************
      '* 1 - Identify the Current Windows NT/2K Logon User Name
      '******************************************************************************************
      WinLogonUserName = WindowsGetUserDomain() & "\" & WindowsGetUserName()

      ' Web mode hands the lookup to the service. Local mode reads the engine's user record
      ' directly.
      If _Agora.System.WebServiceMode Then
        '******************************************************************************************
        '* Web Services Mode 
        '******************************************************************************************
        Dim pWindowsLogonDetails As String = _Agora.Library.EncryptTripleDES("1.6180339" & _Agora.System.SessionID, WinLogonUserName)
        ' The account name is Triple-DES encrypted under the fixed prefix joined to the session
        ' ID, so the service must build the same session key to read it. On True, the service
        ' fills UserCodeHash and UserMessage through ByRef, and IS_ACTIVE is returned at once.
        If _Agora.WebService.UserSingleSignOnHash(_Agora.System.SessionID, pWindowsLogonDetails, UserCodeHash, UserMessage) Then
          Return csUserSingleSignOn.LS_USER_SINGLE_SIGNON.IS_ACTIVE
        End If
      Else
        '******************************************************************************************
        '* 2 - Validate Current User - can't go past this point if not in there
        '******************************************************************************************
        If Not _Agora.LocalClient.Engine.User.Find(WinLogonUserName, True) Then
          '******************************************************************************************
          '* 3 - Retrieve stored UserCode/Password for this Windows NT/2K Logon User Name
          '******************************************************************************************
          Try
            ' This branch runs when Find returns False. It then reads Code and Hash from the
            ' engine's current user record.
            mUserCode = _Agora.LocalClient.Engine.User.Code
            Dim mLadgerPassword As String = _Agora.LocalClient.Engine.User.Hash
            ' The stored Hash is decrypted under the key "code.SessionID", so it must have been
            ' encrypted under this code and the current session's ID. A mismatch lands in the
            ' Catch below.
            mPassword = _Agora.LocalClient.Engine.Library.DecryptTripleDES(mUserCode & "." & _Agora.System.SessionID, mLadgerPassword)
            ' The upper-casing has no effect on the result, because _UserLogonHash upper-cases the
            ' code itself.
            UserCodeHash = _UserLogonHash(mUserCode.ToUpper, mPassword, _Agora.System.SessionID)

            '******************************************************************************************
            '* 3 - Prepare SingleSignOn Packets to pass back to Browser for Client PC Reference
            '******************************************************************************************
            mPacketMessage = mUserCode & Chr(9) & mPassword & Chr(9) & _
                             Format(Now(), "yyyy-MM-dd hh:mm:ss")
            ' The packet is "<SS>" followed by Triple-DES under the session ID of
            ' "hash-->:code<TAB>password<TAB>timestamp". SingleSignOnPacketDetails splits exactly
            ' this layout, so the marker, separator and field order must match there.
            UserCodeHash = "<SS>" & _Agora.Library.EncryptTripleDES(_Agora.System.SessionID, UserCodeHash & "-->:" & mPacketMessage)
            ' Returns IS_ACTIVE only when the packet was built. Any exception above is swallowed,
            ' and control continues to the checks below.
            Return csUserSingleSignOn.LS_USER_SINGLE_SIGNON.IS_ACTIVE
          Catch ex As Exception
            '<SS>UserCodeHash -->:user1    password1    2003-11-25 11:20:33
            '   *Access denied to user due to hash error on UserCode*
          End Try
        End If
      End If

      '******************************************************************************************
      '* 3 - Validate Current User - Check Single Signon setup on all systems
      '******************************************************************************************
      Dim pSingleSignOn As New csUserSingleSignOn
      ' Starts as IS_INACTIVE, and nothing before the Select changes it. Only IS_ACTIVE and
      ' USER_NOT_MAPPED_BUT_ADMIN lead to credential retrieval.
      Dim pSingleSignOnResult As csUserSingleSignOn.LS_USER_SINGLE_SIGNON

      pSingleSignOn.Initialize(_Agora)
      ' The outputs are cleared here, so a partly filled hash or message from the earlier attempt
      ' is not returned with a failure result.
      UserCodeHash = ""
      UserMessage = ""
      pSingleSignOnResult = csUserSingleSignOn.LS_USER_SINGLE_SIGNON.IS_INACTIVE

      '******************************************************************************************
      '* 4 - If the SingleSignOn structure is in place, then change the language being used
      '* to the language the user requested from their Browser (Windows User Language)
      '******************************************************************************************
      Try
        ' The language is changed only for a result other than IS_INACTIVE. Web mode asks the
        ' service to change it, and local mode sets the engine's Translation. Any failure while
        ' doing so is ignored.
        If pSingleSignOnResult <> csUserSingleSignOn.LS_USER_SINGLE_SIGNON.IS_INACTIVE Then
          Language = pUserLanguage
          If _Agora.System.WebServiceMode Then
            _Agora.WebService.LanguageSet(_Agora.System.SessionID, pUserLanguage)
          Else
            _Agora.LocalClient.Engine.Language.Translation = pUserLanguage
          End If
        End If
      Catch ex As Exception
        'We can ignore this error if we can't set the Language
      End Try

      '******************************************************************************************
      '* 5 - Retrieval of the Users stored User Name and Password
      '******************************************************************************************
      Select Case pSingleSignOnResult
        ' Both the active result and the admin-without-mapping result go on to fetch credentials
        ' in the same way as the early attempt. If that fetch fails, the result is downgraded to
        ' USER_NOT_MAPPED with a message.
        Case csUserSingleSignOn.LS_USER_SINGLE_SIGNON.IS_ACTIVE, _
             csUserSingleSignOn.LS_USER_SINGLE_SIGNON.USER_NOT_MAPPED_BUT_ADMIN
          If _Agora.System.WebServiceMode Then
            ' Rebuilds the same encrypted account name used earlier under the fixed prefix and
            ' session key.
            Dim pWindowsLogonDetails As String = _Agora.Library.EncryptTripleDES("1.6180339" & _Agora.System.SessionID, WinLogonUserName)
            ' A False answer from the service means no mapped credentials. The message joins two
            ' translated keys with a blank line between them.
            If Not _Agora.WebService.UserSingleSignOnHash(_Agora.System.SessionID, pWindowsLogonDetails, UserCodeHash, UserMessage) Then
              pSingleSignOnResult = csUserSingleSignOn.LS_USER_SINGLE_SIGNON.USER_NOT_MAPPED
              UserMessage = _TransMes("@USER_SU_ERR2") & vbLf & vbLf & _TransMes("@SETUP_ERROR")
            End If
          Else
            ' Here Find returning True means the account is not mapped, which matches the early
            ' branch running only on False.
            If _Agora.LocalClient.Engine.User.Find(WinLogonUserName, True) Then
              pSingleSignOnResult = csUserSingleSignOn.LS_USER_SINGLE_SIGNON.USER_NOT_MAPPED
              UserMessage = _TransMes("@USER_SU_ERR2") & vbLf & vbLf & _TransMes("@SETUP_ERROR")
            Else
              Try
                mUserCode = _Agora.LocalClient.Engine.User.Code
                Dim mLadgerPassword As String = _Agora.LocalClient.Engine.User.Hash
                ' Uses the same session-bound decryption as the early attempt. A key mismatch
                ' throws into the Catch, which reports a hash error.
                mPassword = _Agora.LocalClient.Engine.Library.DecryptTripleDES(mUserCode & "." & _Agora.System.SessionID, mLadgerPassword)

                UserCodeHash = _UserLogonHash(mUserCode.ToUpper, mPassword, _Agora.System.SessionID)

                '******************************************************************************************
                '* 3 - Prepare SingleSignOn Packets to pass back to Browser for Client PC Reference
                '******************************************************************************************
                mPacketMessage = mUserCode & Chr(9) & mPassword & Chr(9) & _
                                 Format(Now(), "yyyy-MM-dd hh:mm:ss")
                ' Builds the same "<SS>" packet layout as the early attempt, so Logon can unpack
                ' it.
                UserCodeHash = "<SS>" & _Agora.Library.EncryptTripleDES(_Agora.System.SessionID, UserCodeHash & "-->:" & mPacketMessage)
              Catch ex As Exception
                '<SS>UserCodeHash -->:user1    password1    2003-11-25 11:20:33
                '   *Access denied to user due to hash error on UserCode*
                UserMessage = _TransMes("@SETUP_ERROR") & vbLf & "The user name and password caused a hash error"
                ' A hash or decryption failure is reported as USER_NOT_MAPPED, with the
                ' setup-error text followed by a fixed English line.
                pSingleSignOnResult = csUserSingleSignOn.LS_USER_SINGLE_SIGNON.USER_NOT_MAPPED
              End Try
            End If
          End If
        ' Each failure case below puts its own translated reason, then a blank line, then the
        ' common setup-error text into UserMessage.
        Case csUserSingleSignOn.LS_USER_SINGLE_SIGNON.USER_NOT_MAPPED
          UserMessage = _TransMes("@USER_SU_ERR1") & vbLf & vbLf & _TransMes("@SETUP_ERROR")
        Case csUserSingleSignOn.LS_USER_SINGLE_SIGNON.INVALID_USER_MAPPING
          UserMessage = _TransMes("@USER_SU_ERR2") & vbLf & vbLf & _TransMes("@SETUP_ERROR")
        Case csUserSingleSignOn.LS_USER_SINGLE_SIGNON.USER_MAPPED_BUT_DOES_NOT_HAVE_ADMIN_RIGHTS
          UserMessage = _TransMes("@USER_SU_ERR3") & vbLf & vbLf & _TransMes("@SETUP_ERROR")
        Case csUserSingleSignOn.LS_USER_SINGLE_SIGNON.MORE_THAN_ONE_GLOBAL_SECURITY_SERVICE_PRESENT
          UserMessage = _TransMes("@USER_SU_ERR4") & vbLf & vbLf & _TransMes("@SETUP_ERROR")
      End Select

      ' UserCodeHash is non-empty only when a packet or a service hash was produced.
      Return pSingleSignOnResult
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      ' Any unexpected exception is reported as IS_INACTIVE. UserMessage and UserCodeHash may
      ' still hold values set before the exception.
      Return csUserSingleSignOn.LS_USER_SINGLE_SIGNON.IS_INACTIVE

    End Try
  End Function

  ''' <summary>
  ''' True only when the code contains ";" or "|" and also contains both "DATALINK=" and "TOKEN=",
  ''' ignoring case. For example, "DataLink=A;Token=B" gives True, while "DataLink=A Token=B" has no
  ''' separator and gives False. When there is no separator the function ends without a Return,
  ''' which yields the Boolean default False.
  ''' </summary>
  Private Function _IsUserDataLinkToken(ByVal pUserCode As String) As Boolean
    'A UserCode holding a ";" or "|" together with both "DataLink=" and "Token=" is
    'a "Local DataLink For This User"
    If (InStr(pUserCode, ";") <> 0 Or InStr(pUserCode, "|") <> 0) Then
      ' The And here is not short-circuited, so both InStr calls always run. That costs nothing,
      ' because the string is never Nothing at this point.
      If (InStr(pUserCode.ToUpper, "DATALINK=") <> 0 And InStr(pUserCode.ToUpper, "TOKEN=") <> 0) Then
        Return True
      End If
      Return False
    End If
  End Function

  ''' <summary>
  ''' Treats the pair as already hashed when the code is longer than 30 characters, contains no
  ''' space and the password is empty. For example, a 40-character hex string with "" gives True,
  ''' but the same string with any password gives False. Otherwise it ends without a Return and
  ''' yields False.
  ''' </summary>
  Private Function UserDetailsAreHashed(ByVal UserCode As String, ByVal UserPassword As String) As Boolean

    If (Len(UserCode) > 30 And UserPassword = "" And InStr(UserCode, Space(1)) = 0) Then
      Return True
    End If
  End Function

  ''' <summary>
  ''' Recognises an SSO packet as text starting with "&lt;SS&gt;" and longer than 30 characters in
  ''' total. A short "&lt;SS&gt;..." string is treated as an ordinary user code.
  ''' </summary>
  Private Function SingleSignOnPacketCheck(ByVal PacketBuffer As String) As Boolean

    If PacketBuffer Like "<SS>*" And Len(PacketBuffer) > 30 Then
      Return True
    End If
  End Function

  ''' <summary>
  ''' Unpacks a packet built by SingleSignOnActive. It strips "&lt;SS&gt;", decrypts under the
  ''' session ID, splits at the first "--&gt;:" into the hash and the payload, takes the code and
  ''' password from the tab-separated payload, and re-hashes them to compare. Any exception, such as
  ''' a missing marker or fewer than two fields, gives False with the exception text.
  ''' </summary>
  Private Function SingleSignOnPacketDetails(ByVal PacketBuffer As String, ByRef UserCode As String, ByRef UserPassword As String, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
    Dim PacketHash As String = ""

    Try
      Message = ""
      DeveloperMessage = ""

      If Not SingleSignOnPacketCheck(PacketBuffer) Then
        Message = "invalid packet" & vbLf & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name
        DeveloperMessage = Message
        Return False
      End If

      '******************************************************************************************
      '* Decrypt the Packet which will contain the SingleSignOn Information
      '******************************************************************************************
      Dim pSingleSignOnDetails As String = Mid(PacketBuffer, 5)
      ' The key is the session ID alone, so a packet made in another session does not decrypt to a
      ' matching layout here.
      pSingleSignOnDetails = _Agora.Library.DecryptTripleDES(_Agora.System.SessionID, pSingleSignOnDetails)

      '******************************************************************************************
      '* Receive the SingleSignOn Structure and consider as valid
      '******************************************************************************************
      PacketHash = Left(pSingleSignOnDetails, InStr(pSingleSignOnDetails, "-->:") - 1)
      ' Everything after the first "-->:" is the payload. If the marker is missing, InStr gives 0,
      ' and Left with length -1 on the line before throws into the Catch.
      pSingleSignOnDetails = Mid(pSingleSignOnDetails, InStr(pSingleSignOnDetails, "-->:") + Len("-->:"))

      ' The payload is "code<TAB>password<TAB>timestamp". Only the first two fields are read, and
      ' the timestamp is not checked.
      Dim pSingleSignOnParts() As String = Split(pSingleSignOnDetails, Chr(9))
      ' UserCode and UserPassword are ByRef, so the caller's variables are overwritten even when
      ' the hash check below then fails.
      UserCode = pSingleSignOnParts(0)
      UserPassword = pSingleSignOnParts(1)

      '******************************************************************************************
      '* Check the Hash Keys equal each other - if so, extract UserCode and Password 
      '******************************************************************************************
      If PacketHash <> _UserLogonHash(UserCode, UserPassword, _Agora.System.SessionID) Then
        ' Rejected when the embedded hash does not equal the session hash of the extracted code
        ' and password, for example after tampering or when the packet came from a different
        ' session.
        Message = "The hash key for single signon is invalid" & vbLf & Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name
        DeveloperMessage = Message
        Return False
      End If

      Return True
    Catch ex As Exception
      Message = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbLf & ex.Message
      DeveloperMessage = Message
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Logs a user on. It requires an active session and no current logon. An "&lt;SS&gt;" packet in
  ''' UserCode is first replaced by the code and password it carries. Then Validate checks the
  ''' credentials, the same key as in Validate is sent to the logon call, and on OK the session
  ''' fields are stored for Logoff and the admin gate.
  ''' </summary>
  Public Function Logon(ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal TimeoutMintues As Integer, ByRef Message As String, ByRef DeveloperMessage As String) As Agora.Engine.csDtoUser.LS_USER_VALIDATE

    Dim oUserHash As String = ""

    Try
      Dim oRetVal As Object
      Dim pParam1 As Object, pParam2 As Object
      Dim nStubMode As Agora.WS.Stubs.Alrivik.LS_USER_VALIDATE_MODE

      Message = ""
      DeveloperMessage = ""

      If Not _Agora.System.SessionActive Then
        Message = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbLf & "There is no active Session. You must call System.SessionStart first."
        DeveloperMessage = Message
        Return LS_USER_VALIDATE.INTERNAL_ERROR
      End If

      ' A second Logon in the same session is refused with INTERNAL_ERROR until Logoff clears
      ' _LogonUserCode.
      If _LogonUserCode <> "" Then
        'UnExpected False response
        Message = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbLf & "The User " & _LogonUserCode & " has already been logged onto this Session. Please Logoff before calling Logon."
        DeveloperMessage = Message
        Return LS_USER_VALIDATE.INTERNAL_ERROR
      End If

      '******************************************************************************************
      '* Handle Single SignOn (SSO)
      '******************************************************************************************
      If SingleSignOnPacketCheck(UserCode) Then
        ' The packet is copied out first, because SingleSignOnPacketDetails writes the extracted
        ' code back into UserCode by reference.
        Dim pPacket As String = UserCode
        If Not SingleSignOnPacketDetails(pPacket, UserCode, UserPassword, Message, DeveloperMessage) Then
          ' Any packet problem, whether bad layout, decryption or hash, is reported to the caller
          ' as PASSWORD_IS_INVALID.
          Return LS_USER_VALIDATE.PASSWORD_IS_INVALID
        End If
      End If

      '******************************************************************************************
      '* Standardize the information passed from the web to Agora Login Information either as is 
      '* a datalink path or the typical userCode/password pair limited or _UpdateDataTookit Hashes
      '******************************************************************************************
      Logon = Validate(UserCode, UserPassword, Mode, False, Message)
      ' Validate runs with LastAttempt False. Its message is copied into DeveloperMessage so that
      ' both outputs carry the reason.
      If Logon <> LS_USER_VALIDATE.OK Then
        DeveloperMessage = Message
        Return Logon
      End If

      '******************************************************************************************
      '* The value in UserCode will be transformed in a Hash key if is necessary
      '******************************************************************************************
      If UserDetailsAreHashed(UserCode, UserPassword) Or _IsUserDataLinkToken(UserCode) Then
        'When user and pass are already hashed then they pass the same information as it came (UserCode) into
        'the Session Variables.
        oUserHash = UserCode
      Else
        ' Plain code/password pairs become the session hash. Tokens and pre-hashed codes are
        ' passed through as they came, using the same rule as Validate.
        oUserHash = _UserLogonHash(UserCode, UserPassword, _Agora.System.SessionID)
      End If

      ' The engine's Mode is converted to the stub enum through Object variables, because
      ' CloneObject works on Object references.
      If _Agora.System.WebServiceMode Then
        pParam1 = Mode
        pParam2 = nStubMode
        _Agora.Library.CloneObject(pParam1, pParam2)
        nStubMode = pParam2
        Mode = pParam1
        ' Only the hash or token goes to the service, with an empty password argument, together
        ' with the timeout in minutes.
        oRetVal = _Agora.WebService.UserLogon(_Agora.System.SessionID, _
                                              oUserHash, _
                                              "", _
                                              TimeoutMintues, _
                                              nStubMode, _
                                              Message, _
                                              DeveloperMessage)
        ' The boxed stub result is cloned into Logon to turn it into the engine's enum.
        pParam1 = oRetVal
        pParam2 = Logon
        _Agora.Library.CloneObject(pParam1, pParam2)
        Logon = pParam2
      Else
        ' The local engine gets the same hash and empty password as the web path, so both modes
        ' log on with identical inputs.
        Logon = _Agora.LocalClient.DTO.User.Logon(oUserHash, "", Mode, TimeoutMintues, Message, DeveloperMessage)
      End If

      '******************************************************************************************
      '* Failed to Logon - no more to do - return the failure result
      '******************************************************************************************
      If Logon <> LS_USER_VALIDATE.OK Then
        ' On failure no session field has been set yet, so a later Logon is still allowed.
        Return Logon
      End If

      '******************************************************************************************
      '* Load some Session level Variables used for operational Security
      '******************************************************************************************
      _LogonUserCode = Trim(UserCode)
      ' Kept so that the admin data calls can build their _DataProtect keys. Logoff clears it.
      _LogonUserPassword = UserPassword
      ' For example, " System " trims and upper-cases to "SYSTEM" and becomes admin, while any
      ' other code does not.
      _LogonUserIsAdmin = (UCase(Trim(UserCode)) = UCase("system"))
      _LogonUserHash = oUserHash
      ' Built without the session ID, unlike _LogonUserHash, so it stays stable across sessions.
      _LogonUserHashSimple = _Agora.Library.HashKeySHA(Trim(UCase(UserCode)) & "." & UserPassword)

      '******************************************************************************************
      '* Logon succeeded
      '******************************************************************************************
      Return LS_USER_VALIDATE.OK
    Catch ex As Exception
      Message = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbLf & ex.Message
      DeveloperMessage = Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return LS_USER_VALIDATE.INTERNAL_ERROR
    End Try

  End Function

  ''' <summary>
  ''' Logs off the current user. It fails with a message when there is no session or nobody is
  ''' logged on. The session fields are cleared after the service or engine call, whatever that call
  ''' returns. If the call throws, the fields are left as they were.
  ''' </summary>
  Public Function Logoff(ByVal UserCode As String, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
    Try
      Message = ""
      DeveloperMessage = ""

      If Not _Agora.System.SessionActive Then
        Message = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbLf & "There is no active Session. Must call SessionStart first."
        DeveloperMessage = Message
        Return False
      End If

      'Why bother Logoff if No User is logged in?
      If _LogonUserCode = "" Then
        Message = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbLf & "No User has been logged on for this Session " & _Agora.System.SessionID & vbLf & "Please Logon " & UserCode & " before calling Logoff."
        DeveloperMessage = Message
        Return False
      End If

      ' With a blank code, the key used at logon (the hash or token) is sent, which is the value
      ' the logon call received.
      If Trim(UserCode) = "" Then UserCode = _LogonUserHash

      Dim ReturnValue As Boolean
      If _Agora.System.WebServiceMode Then
        ReturnValue = _Agora.WebService.UserLogoff(_Agora.System.SessionID, UserCode, Message, DeveloperMessage)
      Else
        ReturnValue = _Agora.LocalClient.DTO.User.Logoff(UserCode, Message, DeveloperMessage)
      End If

      'Clear Session Level Variables
      _LogonUserCode = ""
      ' The fields are cleared even when the logoff call returns False, so this object considers
      ' the user logged off and allows a new Logon.
      _LogonUserPassword = ""
      _LogonUserHash = ""
      _LogonUserHashSimple = ""
      _LogonUserIsAdmin = False
      Return ReturnValue
    Catch ex As Exception
      Message = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name & vbLf & ex.Message
      DeveloperMessage = Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Returns False with no session and True when nobody is logged on. In web mode it is always
  ''' False. Otherwise it returns the local engine's LogonKilled. ShowMessage is not used in any
  ''' branch.
  ''' </summary>
  Public Function LogonKilled(ByVal ShowMessage As Boolean) As Boolean

    If Not _Agora.System.SessionActive Then
      Return False
    ElseIf Trim(_LogonUserCode) = "" Then
      Return True
    ElseIf _Agora.System.WebServiceMode Then
      Return False
    Else
      Return _Agora.LocalClient.DTO.User.LogonKilled
    End If

  End Function

  Public ReadOnly Property LogonUserCode() As String
    Get
      Return Trim(_LogonUserCode)
    End Get
  End Property

  ''' <summary>
  ''' True exactly when Logon has stored a non-blank user code and Logoff has not yet cleared it.
  ''' </summary>
  Public ReadOnly Property LogonDone() As Boolean
    Get
      Return (Trim(_LogonUserCode) <> "")
    End Get
  End Property

  Public ReadOnly Property LogonUserHash() As String
    Get
      Return _LogonUserHash
    End Get
  End Property

  Public ReadOnly Property LogonUserHashSimple() As String
    Get
      Return _LogonUserHashSimple
    End Get
  End Property

#End Region

#Region " User Listing "

  ''' <summary>
  ''' In web mode the service result is cloned into a new engine list. On an exception it returns
  ''' Nothing rather than an empty list.
  ''' </summary>
  Public Function ListGet() As Agora.Engine.csDtoUserList

    Try
      If _Agora.System.WebServiceMode Then
        Dim ReturnValue As Object = _Agora.WebService.UserListGet(_Agora.System.SessionID)
        Dim pList As New Agora.Engine.csDtoUserList
        _Agora.Library.CloneObject(ReturnValue, pList)
        Return pList
      Else
        Return _Agora.LocalClient.DTO.User.ListGet
      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return Nothing
    End Try
  End Function

#End Region

#Region " Admin API "

#Region " Listing "

  ''' <summary>
  ''' Both overloads that take fewer arguments pass False for the omitted flags.
  ''' </summary>
  Public Function ListGetAdmin() As Agora.Engine.csDtoUserAdminList
    Return _ListGetAdmin(False, False)
  End Function

  Public Function ListGetAdmin(ByVal GetUserMappingDetails As Boolean) As Agora.Engine.csDtoUserAdminList
    Return _ListGetAdmin(GetUserMappingDetails, False)
  End Function

  Public Function ListGetAdmin(ByVal GetUserMappingDetails As Boolean, ByVal GetLogonStatus As Boolean) As Agora.Engine.csDtoUserAdminList
    Return _ListGetAdmin(GetUserMappingDetails, GetLogonStatus)
  End Function

  ''' <summary>
  ''' A non-admin caller gets a new, empty list, while an exception gives Nothing. GetLogonStatus
  ''' reaches only the local engine, because the web call takes no such argument. Each returned
  ''' password is decrypted with a key built from its item's code and the logon password.
  ''' </summary>
  Private Function _ListGetAdmin(ByVal GetUserMappingDetails As Boolean, ByVal GetLogonStatus As Boolean) As Agora.Engine.csDtoUserAdminList
    Dim UserAdminList As New Agora.Engine.csDtoUserAdminList
    Dim DecryptedPassword As String

    Try
      If Not _IsAdminUser() Then
        Return UserAdminList
      End If

      If _Agora.System.WebServiceMode Then
        Dim ReturnValue As Object = _Agora.WebServiceAdmin.UserListGet(_Agora.System.SessionID, GetUserMappingDetails)
        _Agora.Library.CloneObject(ReturnValue, UserAdminList)
      Else
        UserAdminList = _Agora.LocalClient.DTO.UserAdmin.ListGet(GetUserMappingDetails, GetLogonStatus)
      End If

      'Decrypt those Users Password which are double encrypted
      If Not UserAdminList Is Nothing AndAlso Not UserAdminList.Item Is Nothing Then
        ' An empty Item array has Length 0, so the loop runs zero times.
        For Idx As Integer = 0 To UserAdminList.Item.Length - 1
          DecryptedPassword = _DataUnProtect(UserAdminList.Item(Idx).Code, _LogonUserPassword, _
                                             UserAdminList.Item(Idx).Password.Password)
          UserAdminList.Item(Idx).Password.Password = DecryptedPassword
          With UserAdminList.Item(Idx)
            'Now decrypt any of the "Additional Passwords"
            If Not .ProductMapping Is Nothing AndAlso Not .ProductMapping.Item Is Nothing Then
              ' Decrypts each additional password with the mapping's Code joined to the entry's
              ' Code, the same user part that _UserItemEncryptPasswords uses when saving.
              With .ProductMapping
                For idx2 As Integer = 0 To .Item.Length - 1
                  'Item(idx).Code = MapCode
                  'Item(idx).Details.AdditionalPassword = Decrypted PW
                  DecryptedPassword = _DataUnProtect(.Code & "." & .Item(idx2).Code, _LogonUserPassword, _
                                                     .Item(idx2).Details.AdditionalPassword)
                  .Item(idx2).Details.AdditionalPassword = DecryptedPassword
                Next idx2
              End With
            End If
          End With
        Next Idx
      End If

      Return UserAdminList

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return Nothing
    End Try
  End Function

#End Region

#Region " Finding "

  ''' <summary>
  ''' In web mode a new item is filled by cloning the service result. On an exception it returns
  ''' Nothing.
  ''' </summary>
  Public Function Find(ByVal UserCode As String) As Agora.Engine.csDtoUserItem

    Try
      If _Agora.System.WebServiceMode Then
        Dim pUserItem As New Agora.Engine.csDtoUserItem
        Dim ReturnValue As Object = _Agora.WebService.UserFind(_Agora.System.SessionID, UserCode)
        _Agora.Library.CloneObject(ReturnValue, pUserItem)
        Return pUserItem
      Else
        Return _Agora.LocalClient.DTO.User.Find(UserCode)
      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Passes "" as the user code, so the decryption user part becomes "." followed by the entry
  ''' code, for example ".X".
  ''' </summary>
  Public Function FindAdminMapping(ByVal UserProfileCode As String) As Agora.Engine.csDtoUserAdminProductMapping
    Return _FindAdminMapping("", UserProfileCode)
  End Function

  Public Function FindAdminMapping(ByVal UserCode As String, ByVal UserProfileCode As String) As Agora.Engine.csDtoUserAdminProductMapping
    Return _FindAdminMapping(UserCode, UserProfileCode)
  End Function

  ''' <summary>
  ''' A non-admin caller gets a new, empty mapping, while an exception gives Nothing. Each entry's
  ''' AdditionalPassword is decrypted with the user part UserCode &amp; "." &amp; entry Code, for
  ''' example "bob.X".
  ''' </summary>
  Private Function _FindAdminMapping(ByVal UserCode As String, ByVal UserProfileCode As String) As Agora.Engine.csDtoUserAdminProductMapping
    Dim UserProductMapping As New Agora.Engine.csDtoUserAdminProductMapping
    Dim DecryptedPassword As String

    Try
      If Not _IsAdminUser() Then
        Return UserProductMapping
      End If

      If _Agora.System.WebServiceMode Then
        Dim ReturnValue As Object = _Agora.WebServiceAdmin.UserFindMapping(_Agora.System.SessionID, UserCode, UserProfileCode)
        _Agora.Library.CloneObject(ReturnValue, UserProductMapping)
      Else
        UserProductMapping = _Agora.LocalClient.DTO.UserAdmin.FindMapping(UserCode, UserProfileCode)
      End If


      If Not UserProductMapping Is Nothing AndAlso Not UserProductMapping.Item Is Nothing Then
        For Idx As Integer = 0 To UBound(UserProductMapping.Item)
          With UserProductMapping.Item(Idx)
            'Item(idx).Code = MapCode
            'Item(idx).Details.AdditionalPassword = Decrypted PW
            DecryptedPassword = _DataUnProtect(UserCode & "." & .Code, _LogonUserPassword, .Details.AdditionalPassword)
            .Details.AdditionalPassword = DecryptedPassword
          End With
        Next Idx
      End If

      Return UserProductMapping

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return Nothing
    End Try
  End Function

  Public Function FindAdmin(ByVal UserCode As String) As Agora.Engine.csDtoUserAdminItem
    Return _FindAdmin(UserCode, False)
  End Function

  Public Function FindAdmin(ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean) As Agora.Engine.csDtoUserAdminItem
    Return _FindAdmin(UserCode, GetUserMappingDetails)
  End Function

  ''' <summary>
  ''' A non-admin caller gets a new, empty item, while an exception gives Nothing. An item whose
  ''' Code is blank is returned without any decryption. Otherwise the main password and every
  ''' additional password are decrypted with the same key scheme used when saving.
  ''' </summary>
  Private Function _FindAdmin(ByVal UserCode As String, ByVal GetUserMappingDetails As Boolean) As Agora.Engine.csDtoUserAdminItem
    Dim UserAdminItem As New Agora.Engine.csDtoUserAdminItem
    Dim DecryptedPassword As String

    Try
      If Not _IsAdminUser() Then
        Return UserAdminItem
      End If

      If _Agora.System.WebServiceMode Then
        Dim ReturnValue As Object = _Agora.WebServiceAdmin.UserFind(_Agora.System.SessionID, UserCode, GetUserMappingDetails)
        _Agora.Library.CloneObject(ReturnValue, UserAdminItem)
      Else
        UserAdminItem = _Agora.LocalClient.DTO.UserAdmin.Find(UserCode, GetUserMappingDetails)
      End If

      If Not UserAdminItem Is Nothing Then
        ' A blank Code skips decryption. An item with a Nothing Code would throw here and end up
        ' as Nothing through the Catch.
        If Not UserAdminItem.Code.Trim = "" Then
          With UserAdminItem
            'Decrypt User's Password
            DecryptedPassword = _DataUnProtect(UserAdminItem.Code, _LogonUserPassword, UserAdminItem.Password.Password)
            UserAdminItem.Password.Password = DecryptedPassword
            'Now decrypt any of the "Additional Passwords"
            If Not .ProductMapping Is Nothing AndAlso Not .ProductMapping.Item Is Nothing Then
              With .ProductMapping
                For idx As Integer = 0 To UBound(.Item)
                  'Item(idx).Code = MapCode
                  'Item(idx).Details.AdditionalPassword = Decrypted PW
                  DecryptedPassword = _DataUnProtect(.Code & "." & .Item(idx).Code, _LogonUserPassword, .Item(idx).Details.AdditionalPassword)
                  .Item(idx).Details.AdditionalPassword = DecryptedPassword
                Next idx
              End With
            End If
          End With
        End If
      End If

      Return UserAdminItem

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return Nothing
    End Try
  End Function

#End Region

#Region " Create/Update/Delete "

  ''' <summary>
  ''' Admin only; a non-admin caller gets a message and False. The item's passwords are encrypted in
  ''' place, the item is saved (in web mode as a clone in the admin stub type), and then it is
  ''' decrypted back so the caller sees plain text again. If the save throws, the decrypt step is
  ''' skipped and the item keeps its encrypted passwords.
  ''' </summary>
  Public Function Create(ByRef UserAdminItem As Agora.Engine.csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
    Try
      If Not _IsAdminUser() Then
        ErrorMessage = "You do not have adequate permissions to create this information"
        Return False
      End If

      _UserItemEncryptPasswords(UserAdminItem)

      If _Agora.System.WebServiceMode Then
        Dim pUserAdminItem As New Agora.WS.Stubs.Admin.csDtoUserAdminItem
        ' Only the clone goes to the service, so the caller's item is changed only by the encrypt
        ' and decrypt steps.
        _Agora.Library.CloneObject(UserAdminItem, pUserAdminItem)
        Create = _Agora.WebServiceAdmin.UserCreate(_Agora.System.SessionID, pUserAdminItem, ErrorMessage)
      Else
        Create = _Agora.LocalClient.DTO.UserAdmin.Create(UserAdminItem, ErrorMessage)
      End If

      _UserItemDecryptPasswords(UserAdminItem)

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Follows the same encrypt, save, decrypt sequence as Create, with the same non-admin message
  ''' and the same exception behaviour.
  ''' </summary>
  Public Function Update(ByRef UserAdminItem As Agora.Engine.csDtoUserAdminItem, ByRef ErrorMessage As String) As Boolean
    Try
      If Not _IsAdminUser() Then
        ErrorMessage = "You do not have adequate permissions to update this information"
        Return False
      End If

      _UserItemEncryptPasswords(UserAdminItem)

      If _Agora.System.WebServiceMode Then
        Dim pUserAdminItem As New Agora.WS.Stubs.Admin.csDtoUserAdminItem
        _Agora.Library.CloneObject(UserAdminItem, pUserAdminItem)
        Update = _Agora.WebServiceAdmin.UserUpdate(_Agora.System.SessionID, pUserAdminItem, ErrorMessage)
      Else
        Update = _Agora.LocalClient.DTO.UserAdmin.Update(UserAdminItem, ErrorMessage)
      End If

      _UserItemDecryptPasswords(UserAdminItem)

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' Admin only. It returns False for a non-admin caller or on an exception, and otherwise returns
  ''' the result of the service or engine delete.
  ''' </summary>
  Public Function Delete(ByVal UserCode As String) As Boolean
    Try
      If Not _IsAdminUser() Then
        Return False
      End If

      If _Agora.System.WebServiceMode Then
        Return _Agora.WebServiceAdmin.UserDelete(_Agora.System.SessionID, UserCode)
      Else
        Return _Agora.LocalClient.DTO.UserAdmin.Delete(UserCode)
      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return False
    End Try
  End Function

#End Region

#Region " Password & Options "

  ''' <summary>
  ''' Needs no logon. The old credentials go as their session hash with an empty password. Each new
  ''' password is Triple-DES encrypted under "CODE.OldPassword.SessionID", so the receiver can read
  ''' it only if it knows the old password. For example, "bob", "old" and "S1" give the key
  ''' "BOB.old.S1". On an exception ErrorMessage holds the exception text.
  ''' </summary>
  Public Function PasswordChange(ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean

    Try
      Dim APIUserCode As String = _Agora.Library.EncryptTripleDES(Trim(UserCode.ToUpper) & "." & OldPassword & "." & _Agora.System.SessionID, NewPassword1)
      Dim APIUserCode2 As String = _Agora.Library.EncryptTripleDES(Trim(UserCode.ToUpper) & "." & OldPassword & "." & _Agora.System.SessionID, NewPassword2)
      Dim UserOldPasswordHash As String = _UserLogonHash(UserCode, OldPassword, _Agora.System.SessionID)

      If _Agora.System.WebServiceMode Then
        Return _Agora.WebService.UserPasswordChange(_Agora.System.SessionID, UserOldPasswordHash, "", APIUserCode, APIUserCode2, LastAttempt, ErrorMessage)
      Else
        Return _Agora.LocalClient.DTO.User.PasswordChange(UserOldPasswordHash, "", APIUserCode, APIUserCode2, LastAttempt, ErrorMessage)
      End If

    Catch ex As Exception
      ErrorMessage = ex.Message
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return False
    End Try
  End Function

  ''' <summary>
  ''' In web mode this always returns "guest" without calling the service. On an exception it
  ''' returns "".
  ''' </summary>
  Public Function DefaultUserGet() As String
    Try
      If _Agora.System.WebServiceMode Then
        Return "guest"
      Else
        Return _Agora.LocalClient.DTO.User.DefaultUserGet
      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
      Return ""
    End Try
  End Function

#End Region

#Region " Allocations "

  ''' <summary>
  ''' Unlike the Set and Adjust calls, this has no admin check. On an exception it ends without a
  ''' Return, which yields Nothing.
  ''' </summary>
  Public Function AllocationListGet(ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION) As String()
    Try
      If _Agora.System.WebServiceMode Then
        Return _Agora.WebServiceAdmin.UserAllocationListGet(_Agora.System.SessionID, ProductCode, ModuleId, AppId)
      Else
        Return _Agora.LocalClient.DTO.UserAdmin.AllocationListGet(ProductCode, ModuleId, AppId)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
    End Try
  End Function

  ''' <summary>
  ''' Admin only. It returns False for a non-admin caller or on an exception.
  ''' </summary>
  Public Function AllocationListSet(ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByRef UserList() As String) As Boolean
    Try
      If Not _IsAdminUser() Then
        Return False
      End If

      If _Agora.System.WebServiceMode Then
        Return _Agora.WebServiceAdmin.UserAllocationListSet(_Agora.System.SessionID, ProductCode, ModuleId, AppId, UserList)
      Else
        Return _Agora.LocalClient.DTO.UserAdmin.AllocationListSet(ProductCode, ModuleId, AppId, UserList)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
    End Try

    Return False
  End Function

  ''' <summary>
  ''' Admin only. It returns False for a non-admin caller, and on an exception it ends without a
  ''' Return, which also yields False.
  ''' </summary>
  Public Function AllocationAdjust(ByVal ProductCode As String, ByVal ModuleId As Short, ByVal AppId As LS_APPLICATION, ByVal NewMaxUserCount As Integer) As Boolean
    Try
      If Not _IsAdminUser() Then
        Return False
      End If

      If _Agora.System.WebServiceMode Then
        Return _Agora.WebServiceAdmin.UserAllocationAdjust(_Agora.System.SessionID, ProductCode, ModuleId, AppId, NewMaxUserCount)
      Else
        Return _Agora.LocalClient.DTO.UserAdmin.AllocationAdjust(ProductCode, ModuleId, AppId, NewMaxUserCount)
      End If

    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
    End Try
  End Function

#End Region

#Region " Kill Logons "

  ''' <summary>
  ''' Admin only and silent: a non-admin call simply returns. Errors are shown through Debug and not
  ''' raised, so the caller gets no success signal.
  ''' </summary>
  Public Sub ClearLogonFor(ByVal UserCode As String, ByVal AppId As LS_APPLICATION)
    Try
      If Not _IsAdminUser() Then
        Exit Sub
      End If

      If _Agora.System.WebServiceMode Then
        _Agora.WebServiceAdmin.UserClearLogonFor(_Agora.System.SessionID, UserCode, AppId)
      Else
        _Agora.LocalClient.DTO.UserAdmin.ClearLogonFor(UserCode, AppId)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Uses the same silent admin gate and error handling as ClearLogonFor, but is not limited to one
  ''' application.
  ''' </summary>
  Public Sub ClearLogon(ByVal UserCode As String)
    Try
      If Not _IsAdminUser() Then
        Exit Sub
      End If

      If _Agora.System.WebServiceMode Then
        _Agora.WebServiceAdmin.UserClearLogon(_Agora.System.SessionID, UserCode)
      Else
        _Agora.LocalClient.DTO.UserAdmin.ClearLogon(UserCode)
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Uses the same silent admin gate and error handling. The call takes no user argument.
  ''' </summary>
  Public Sub ClearLogonAll()
    Try
      If Not _IsAdminUser() Then
        Exit Sub
      End If

      If _Agora.System.WebServiceMode Then
        _Agora.WebServiceAdmin.UserClearLogonAll(_Agora.System.SessionID)
      Else
        _Agora.LocalClient.DTO.UserAdmin.ClearLogonAll()
      End If
    Catch ex As Exception
      _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
    End Try
  End Sub

#End Region

#End Region

End Class
