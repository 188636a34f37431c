' Works out, for each connection in curcon, whether the logged-on user may use its serial-licensed
' modules, and writes module licence details to the server register.
' SerialLogonUserAllocAndModulesCheck calls SerialUserDeniedAccessToProductModule for each module
' and sets the AccessDenied flags on modules and connections.
' SerialUserDeniedAccessToProductModuleConcurrentMaxCheck reads those flags and counts matching
' register keys to enforce concurrent-user limits through AccessDeniedToUser. In all three checks,
' finding an allocation key in the server register counts as a denial. SerialModuleDetailsSave
' stores one module as numbered register segments whose keys come from SerialModuleDetailsKey, and
' SerialClearAll deletes register entries by a wildcard pattern.
Partial Friend Class csEngineBase
  Inherits csEngineBaseGlobals

  '******************************************************************************************
  '* Name         : SerialLogonUserAllocAndModulesCheck
  '******************************************************************************************
  Friend Sub SerialLogonUserAllocAndModulesCheck(ByRef UserCode As String)

    Dim c As Short
    Dim m As Short
    ' t gets one "*" for each denied module, so its length is the count of denied modules for the
    ' current connection.
    Dim t As String = ""

    ' The loop is 1-based. The primary connection and demo-mode connections are skipped, so their
    ' AccessDenied flags keep whatever value they already had.
    For c = 1 To curcon.Count 'careful
      If c = curcon.PrimaryIndex Then
      ElseIf ConnectSerialListDemoMode(c) Then
      Else
        With curcon.Item(c)
          '
          'Do individual modules
          '
          t = ""
          ' The connection-level flag is cleared before the modules are re-evaluated. It is set
          ' again below only if every module ends up denied.
          .Serial.AccessDenied = False
          For m = 1 To .Serial.Modules.Count
            ' A module that is already denied stays denied and gets no lookup, so this loop can
            ' set module flags but never clears them.
            If Not .Serial.Modules.Item(m).AccessDenied Then
              .Serial.Modules.Item(m).AccessDenied = SerialUserDeniedAccessToProductModule(UserCode, c, m)
              If .Serial.Modules.Item(m).AccessDenied Then
                If ec.Logging Then LogMessage("SerialLogonUserAllocAndModulesCheck", "User has not been allocated to " & curcon.Item(c).ProductCode & " ModuleID=" & CStr(.Serial.Modules.Item(m).ModuleId))
              End If
            End If
            ' Counts modules denied earlier as well as those denied by the lookup above.
            If .Serial.Modules.Item(m).AccessDenied Then
              t = t & "*"
            End If
          Next m
          '
          'If user has no access to any module then deny access to Fenteno
          '
          If Len(t) = .Serial.Modules.Count Then
            ' Example: with 3 modules of which 2 are denied, t is "**" and 2 <> 3, so the
            ' connection stays allowed. A connection with no modules gives 0 = 0 and is denied.
            If ec.Logging Then LogMessage("SerialLogonUserAllocAndModulesCheck", "Access denied to all modules " & curcon.Item(c).ProductCode)
            .Serial.AccessDenied = True
          End If
        End With
      End If
    Next c

  End Sub

  '******************************************************************************************
  '* Name         : SerialUserDeniedAccessToApplication
  '******************************************************************************************
  '*
  '* Description  : Finds out if the user has access to the application ie: are they allocated.
  '*
  '******************************************************************************************
  Friend Function SerialUserDeniedAccessToApplication(ByRef UserCode As String, ByRef DisplayMessage As String, ByVal pAppID As LS_APPLICATION) As Boolean
    ' c_Renamed is the application being tested, which may be remapped below. c and VQL are the
    ' connection and module loop indexes.
    Dim c_Renamed As LS_APPLICATION, c As Short, vKey As String = "", VQL As Short, key As String = ""
    Dim denied As Boolean

    ' Setup is allowed before any register lookup, and DisplayMessage is left unchanged.
    c_Renamed = pAppID
    '
    'Always grant setup access
    '
    If c_Renamed = LS_APPLICATION.IS_SETUP Then Return False

    ' After this remap, generic VBM is matched against modules whose MapsToApplication is IS_XL.
    If c_Renamed = LS_APPLICATION.IS_GENERIC_VBM Then
      '
      'Test generic VBM is part of XL
      '
      c_Renamed = LS_APPLICATION.IS_XL
    End If

    denied = False
    ' A register lookup happens only when SerialApplicationIsServerSet returns True. Otherwise
    ' denied stays False.
    If SerialApplicationIsServerSet() Then
      For c = 1 To curcon.Count 'careful
        For VQL = 1 To curcon.Item(c).Serial.Modules.Count
          With curcon.Item(c)
            ' The first module across all connections that maps to this application decides the
            ' result. IS_NONE never matches, so no lookup is made for it.
            If (.Serial.Modules.Item(VQL).MapsToApplication = c_Renamed) And (c_Renamed <> LS_APPLICATION.IS_NONE) Then
              '
              'Is there an entry for the user for this Fenteno/module and application.
              '
              vKey = SerialModuleUserAllocationKey(.ProductCode, .Serial.Id, .Serial.Modules.Item(VQL).ModuleId, LS_APPLICATION.IS_NONE, 0, UserCode)
              ' Finding the key means denial: a translated message naming the user is appended and
              ' True is returned at once. Not finding it returns False at once, so no later
              ' modules are examined.
              If ServerRegisterFind(vKey) Then
                If ec.Logging Then LogMessage("SerialUserDeniedAccessToApplication", "User " & UserCode & " not allocated to this application")
                DisplayMessage = DisplayMessage & TranslateMes("@USER_ALLOC_APP", UserCode) & vbLf
                denied = True
                Return denied
              Else
                denied = False
                Return denied
              End If
            End If
          End With
        Next VQL
      Next c
    End If
    '
    'If denied access then display message
    '
    If denied Then
      DisplayMessage = DisplayMessage & TranslateMes("@ACCESS_DENIED") & vbLf
      If ec.Logging Then LogMessage("SerialUserDeniedAccessToApplication", "User " & UserCode & " Profile " & CurUser.ProfileCode & " denies access to application")
    End If

    ' Reached when the server setting is off or no module maps to the application. In those cases
    ' the result is False.
    Return denied

  End Function

  '******************************************************************************************
  '* Name         : SerialUserDeniedAccessToProductModule
  '******************************************************************************************
  '*
  '* Description  : Function - return of true = denied access
  '*
  '******************************************************************************************
  Friend Function SerialUserDeniedAccessToProductModule(ByRef UserCode As String, ByRef ConIndex As Short, ByRef ModuleIndex As Short) As Boolean

    Dim vKey As String
    Dim denied As Boolean = False

    ' The setup application is never denied a module.
    If ec.Application = LS_APPLICATION.IS_SETUP Then Return denied

    ' Unlike SerialUserDeniedAccessToApplication, the register lookup here runs only when
    ' SerialApplicationIsServerSet returns False.
    If SerialApplicationIsServerSet() Then
      denied = False
    Else
      With curcon.Item(ConIndex)
        ' The current application is part of the key, so allocation is tested per application for
        ' this module.
        vKey = SerialModuleUserAllocationKey(curcon.Item(ConIndex).ProductCode, .Serial.Id, .Serial.Modules.Item(ModuleIndex).ModuleId, ec.Application, 0, UserCode)
        ' An existing key means denied. A missing key means allowed.
        If ServerRegisterFind(vKey) Then
          denied = True
        Else
          denied = False
        End If
      End With
    End If

    Return denied

  End Function

  '******************************************************************************************
  '* Name         : SerialUserDeniedAccessToProductModuleConcurrentMaxCheck
  '******************************************************************************************
  '*
  '* Description  : Function - return of true = denied access
  '                 Also makes sure that user is not allocated to more modules than user max number
  '******************************************************************************************
  Friend Function SerialUserDeniedAccessToProductModuleConcurrentMaxCheck(ByRef UserCode As String, ByRef DisplayMessage As String) As Boolean

    Dim QUse As Integer
    Dim QUest As Integer
    Dim ProductModuleOperatorLimit As Integer
    Dim concProductModuleUserCount As Integer
    Dim KeyForCount As String
    Dim bFirstMessage As Boolean
    Dim bAnyModuleAllowed As Boolean
    Dim Fentenomodule As String
    Dim VSI As Short, VMI As Short

    Dim serCon As LS_APPLICATION
    Dim denied As Boolean = False
    Dim key As String = ""

    ' Read once. It is used only as the shared limit for products whose ProductFlags(4) is set.
    ProductModuleOperatorLimit = ConnectionCustomAlrivikMaxCount()
    ' -1 means the pooled count has not been queried yet. It is queried once and then raised by
    ' one for each pooled module checked. Example: the query returns 3 and the limit is 5, so the
    ' first three pooled modules see 3, 4 and 5, and the third is denied because 5 >= 5.
    concProductModuleUserCount = -1

    ' In demo mode or with the server setting on, the method returns False without changing any
    ' flags.
    If curSerialisation.DemoMode Then Return denied
    If SerialApplicationIsServerSet() Then Return denied

    If ec.Logging Then LogMessage("SerialUserDeniedAccessToProductModuleConcurrentMaxCheck", "Start")

    ' Makes sure the separator before the limit messages is added only once, and only when
    ' DisplayMessage already holds text.
    bFirstMessage = True
    For VSI = 1 To curcon.Count 'careful
      ' The primary connection and disabled connections are skipped, so their AccessDeniedToUser
      ' flags are not reset here.
      If (VSI = curcon.PrimaryIndex) Or Not curcon.Item(VSI).Enabled Then
        '
        'Skip XL application module as it is checked first
        '
      Else
        For VMI = 1 To curcon.Item(VSI).Serial.Modules.Count

          curcon.Item(VSI).Serial.AccessDeniedToUser = False
          ' The module's own per-user flag is cleared before its concurrency state is recomputed.
          curcon.Item(VSI).Serial.Modules.Item(VMI).AccessDeniedToUser = False

          ' Modules not in concurrent mode only get their flags cleared.
          If curcon.Item(VSI).Serial.Modules.Item(VMI).UserConcurrentMode Then
            '
            'Checking number of users concurrent
            '
            Fentenomodule = TranslateMesPlus(curcon.Item(VSI).ProductDesc)
            If curcon.Item(VSI).Serial.Modules.Item(VMI).Description <> "" Then
              Fentenomodule = Fentenomodule & " / " & TranslateMesPlus(curcon.Item(VSI).Serial.Modules.Item(VMI).Description)
            End If

            If ec.Logging Then LogMessage("", "Checking concurrent Fenteno " & Fentenomodule)

            ' A module already denied by allocation is marked denied-to-user without counting. No
            ' message is added, and the return value is not set to True.
            If curcon.Item(VSI).Serial.Modules.Item(VMI).AccessDenied Then
              '
              'Already access denied to this Fenteno module
              '
              If ec.Logging Then LogMessage("", "Already access denied to this module")
              curcon.Item(VSI).Serial.AccessDeniedToUser = True
              curcon.Item(VSI).Serial.Modules.Item(VMI).AccessDeniedToUser = True
              '
              'Get max concurrent users for application/module
              '
            ElseIf curcon.Item(VSI).ProductFlags(4) Then
              serCon = LS_APPLICATION.IS_SERIAL_POOLED
              QUse = ProductModuleOperatorLimit 'Could be current count (minus our count) for pooling but not per application
              '
              'Get number of concurrent users allocated currently (excluding this user)
              '
              If concProductModuleUserCount = -1 Then
                ' Builds the pooled key and counts matching rows with LIKE. The count is read back
                ' from curServerReg.Dlong.
                key = Me.UserServerRegLogonConcurrentKey(CType(99, LS_APPLICATION), 0, -1, 10)
                ServerRegisterFind("", False, "SELECT COUNT(*) AS KEY_ID FROM lasAG_SYSTEM WHERE KEY_ID LIKE ( '" & Scp(key) & "' )", True, Nothing, False)
                concProductModuleUserCount = curServerReg.Dlong
              End If
              QUest = concProductModuleUserCount
              concProductModuleUserCount = concProductModuleUserCount + 1

              If ec.Logging Then LogMessage("", "Max=" & CStr(QUse) & " Current=" & CStr(QUest))

              ' A pooled limit of zero is treated as unlimited, and the module's AccessDenied flag
              ' is cleared.
              If QUse = 0 Then
                curcon.Item(VSI).Serial.Modules.Item(VMI).AccessDenied = False
              ElseIf QUest >= QUse Then
                ' On this pooled path the separator is two line feeds. The per-application path
                ' below uses one.
                If bFirstMessage Then
                  If DisplayMessage <> "" Then DisplayMessage = DisplayMessage & vbLf & vbLf
                End If
                bFirstMessage = False
                DisplayMessage = DisplayMessage & TranslateMes("@LOGON_USR_SDMX", QUse, Fentenomodule) & vbLf
                If ec.Logging Then LogMessage("", "Max user limit hit, access is now denied to this module")
                curcon.Item(VSI).Serial.Modules.Item(VMI).AccessDeniedToUser = True
                curcon.Item(VSI).Serial.AccessDeniedToUser = True
                denied = True
              End If

            Else
              '
              'Special handling for XL wanting concurrent users
              '
              If curcon.Item(VSI).Serial.Modules.Item(VMI).UserMax(18) > 0 Then
                ' If UserMax(18) is positive, the pooled application code is used for the key, the
                ' limit and UserCurrent. Otherwise the current application's code is used.
                serCon = LS_APPLICATION.IS_SERIAL_POOLED
              Else
                serCon = ec.Application
              End If
              '
              'Get max concurrent users allowed for application
              '
              key = Me.UserServerRegLogonConcurrentKey(serCon, 0, curcon.Item(VSI).Serial.Id, curcon.Item(VSI).Serial.Modules.Item(VMI).ModuleId)

              ' The limit comes from the module's own UserMax entry for the chosen application
              ' code.
              QUse = curcon.Item(VSI).Serial.Modules.Item(VMI).UserMax(serCon)
              ' percent is the length of the key's literal text before its first "%". Example: a
              ' key "ABC-%" gives InStr 5 and percent 4, so the prefix is "ABC-".
              Dim percent As Integer = InStr(key, "%") - 1
              ' On MSSQL and Oracle, the count also requires an exact match on the prefix, using
              ' each engine's substring function. Other engines use LIKE alone.
              Select Case Me.ConnectGetEnginePrimary
                Case LS_CONNECTION.IS_MSSQL
                  KeyForCount = "SELECT COUNT(*) AS KEY_ID FROM lasAG_SYSTEM WHERE SUBSTRING(KEY_ID,1," & CStr(percent) & ")='" & (Me.Scp(Left(key, percent))) & "' AND KEY_ID LIKE '" & (Scp(key)) & "'"
                Case LS_CONNECTION.IS_ORACLE
                  KeyForCount = "SELECT COUNT(*) AS KEY_ID FROM lasAG_SYSTEM WHERE SUBSTR(KEY_ID,1," & CStr(percent) & ")='" & (Me.Scp(Left(key, percent))) & "' AND KEY_ID LIKE '" & (Scp(key)) & "'"
                Case Else
                  KeyForCount = "SELECT COUNT(*) AS KEY_ID FROM lasAG_SYSTEM WHERE KEY_ID LIKE '" & Scp(key) & "'"
              End Select
              '
              'Get number of concurrent users allocated currently (excluding this user)
              '
              ServerRegisterFind("", False, KeyForCount, True, Nothing, False)
              QUest = curServerReg.Dlong

              If ec.Logging Then LogMessage("", "Max=" & CStr(QUse) & " Current=" & CStr(QUest) & " Key=" & key)

              ' There is no zero-means-unlimited case here. A limit of 0 with a count of 0 gives 0
              ' >= 0, so the module is denied.
              If QUest >= QUse Then
                If bFirstMessage Then
                  If DisplayMessage <> "" Then DisplayMessage = DisplayMessage & vbLf
                End If
                bFirstMessage = False
                DisplayMessage = DisplayMessage & TranslateMes("@LOGON_USR_SDMX", QUse, Fentenomodule) & vbLf
                If ec.Logging Then LogMessage("", "Max user limit hit, access is now denied to this module")
                curcon.Item(VSI).Serial.Modules.Item(VMI).AccessDeniedToUser = True
                curcon.Item(VSI).Serial.AccessDeniedToUser = True
                denied = True
              End If

              ' The count found is stored for this application code whether or not the limit was
              ' hit.
              curcon.Item(VSI).Serial.Modules.Item(VMI).UserCurrent(serCon) = QUest

            End If

          End If

        Next VMI
      End If
    Next VSI

    ' This second pass covers every connection, including primary and disabled ones. It looks only
    ' at AccessDenied, so limit hits recorded in AccessDeniedToUser do not affect it. A connection
    ' with no modules is marked denied.
    For VSI = 1 To curcon.Count 'careful
      bAnyModuleAllowed = False
      For VMI = 1 To curcon.Item(VSI).Serial.Modules.Count
        If Not curcon.Item(VSI).Serial.Modules.Item(VMI).AccessDenied Then
          bAnyModuleAllowed = True
          Exit For
        End If
      Next VMI
      If (Not bAnyModuleAllowed) And (Not curcon.Item(VSI).Serial.AccessDenied) Then
        curcon.Item(VSI).Serial.AccessDenied = True
      End If
    Next VSI

    If ec.Logging Then LogMessage("SerialUserDeniedAccessToProductModuleConcurrentMaxCheck", "End")

    ' True only when at least one concurrent module reached its limit in this call.
    Return denied

  End Function

  '******************************************************************************************
  '* Name         : SerialClearAll
  '******************************************************************************************
  Friend Sub SerialClearAll()

    If ec.Logging Then LogMessage("SerialClearAll", "")

    ' Deletes every register entry matching the pattern. The audit entry that follows records the
    ' current user's code.
    ServerRegisterDelete("AGSXM-*", False)
    UserSystemLoggingStateAdd("SCR", 0, CurUser.Code, "", TranslateMes("@CLEAR_ALL"))

  End Sub

  '******************************************************************************************
  '* Name         :SerialModuleDetailsKey
  '******************************************************************************************
  Friend Function SerialModuleDetailsKey(ByRef ConIndex As Short, ByRef ModuleIndex As Short, ByRef Segment As Short) As String
    With curcon.Item(ConIndex)
      ' Example: Serial.Id 12, ModuleId 5 and Segment 3 give the tag followed by "0012-005-003".
      ' The fixed-width fields keep keys for the same module together.
      SerialModuleDetailsKey = LE_SERIAL_REG_MODULE_TAG & Format(.Serial.Id, "0000") & "-" & Format(.Serial.Modules.Item(ModuleIndex).ModuleId, "000") & "-" & Format(Segment, "000")
    End With
  End Function

  '******************************************************************************************
  '* Name         : SerialModuleDetailsSave
  '******************************************************************************************
  '*
  '* Description  : Store/save/commit Fenteno module license details
  '*
  '******************************************************************************************
  Friend Function SerialModuleDetailsSave(ByRef ConIndex As Short, ByRef ModuleIndex As Short) As Boolean

    Dim vDates() As String
    Dim vAPR As String
    Dim bAPRTooLong As Boolean
    Dim i As Short
    Dim vUserMax As String
    Dim vSubModules As String = ""

    vUserMax = ""
    ' Only indexes 1 to 4 are used, one per date group.
    ReDim vDates(4)
    vAPR = ""

    If ec.Logging Then LogMessage("SerialModuleDetailsSave", "ConIndex=" & CStr(ConIndex) & " ModuleIndex=" & CStr(ModuleIndex))

    With curcon.Item(ConIndex).Serial.Modules.Item(ModuleIndex)
      '
      'Sub modules enabled
      '
      For i = 1 To 40
        vSubModules = vSubModules & xif(.SubModuleEnabled(i), "Y", "N")
      Next i
      '
      'User maximums and application expiry dates
      '
      For i = 1 To 20
        ' Each of the 20 user maximums is written as a 5-digit field, one after another, in
        ' vUserMax.
        vUserMax = vUserMax & Format(.UserMax(i), "00000")
        ' Expiry dates 1–10 go into vDates(1), 11–15 into vDates(2), and 16–20 into vDates(3).
        ' Each date takes 8 characters, and a date on or before 1900-01-01 is written as eight
        ' zeros. Example: 2025-03-31 becomes "20250331".
        Select Case i
          Case 1 To 10
            If .AppExpiryDate(i) <= CDate("1900-01-01") Then
              vDates(1) = vDates(1) & "00000000"
            Else
              vDates(1) = vDates(1) & Format(.AppExpiryDate(i), "yyyyMMdd")
            End If
          Case 11 To 15
            If .AppExpiryDate(i) <= CDate("1900-01-01") Then
              vDates(2) = vDates(2) & "00000000"
            Else
              vDates(2) = vDates(2) & Format(.AppExpiryDate(i), "yyyyMMdd")
            End If
          Case 16 To 20
            If .AppExpiryDate(i) <= CDate("1900-01-01") Then
              vDates(3) = vDates(3) & "00000000"
            Else
              vDates(3) = vDates(3) & Format(.AppExpiryDate(i), "yyyyMMdd")
            End If
          Case 21 To 25
            If .AppExpiryDate(i) <= CDate("1900-01-01") Then
              vDates(4) = vDates(4) & "00000000"
            Else
              vDates(4) = vDates(4) & Format(.AppExpiryDate(i), "yyyyMMdd")
            End If
        End Select
      Next i
      '
      'Author product registration
      '
      If UniCodeStringLen(.AuthorProductRegistration) >= 38 Then
        bAPRTooLong = True
        vAPR = LS_SERIAL_AUTHOR_PRODUCT_REG_TOO_LONG_TAG
      Else
        bAPRTooLong = False
        vAPR = .AuthorProductRegistration
      End If

      ' Segment 1 holds the serial Id, licensee, expiry date as yyyy-MM-dd, serial key, and the
      ' registration or its marker.
      ServerRegisterCommit(SerialModuleDetailsKey(ConIndex, ModuleIndex, 1), curcon.Item(ConIndex).Serial.Id, .Licensee, Format(.ExpiryDate, "yyyy-MM-dd"), .SerialKey, vAPR, False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
      ' Segment 2 holds the warning days, supplier and sub-module flags, followed by fixed
      ' 40-character N and Y strings.
      ServerRegisterCommit(SerialModuleDetailsKey(ConIndex, ModuleIndex, 2), .WarningNoOfDays, .SoftwareSupplier, vSubModules, New String("N"c, 40), New String("Y"c, 40), False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
      ' Segment 3 holds today's date as a yyyyMMdd integer, the packed user maximums, the computer
      ' and server names cut to 40 characters, and a unique id.
      ServerRegisterCommit(SerialModuleDetailsKey(ConIndex, ModuleIndex, 3), CInt(Format(Now, "yyyyMMdd")), vUserMax, Left(GetComputerName(), 40), Left(GetServerName(), 40), CStr(UniqueIDCurrency(True)), False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
      ' Segment 4 holds the brand and licensee number, and includes "{CC}" when the module is in
      ' concurrent mode.
      ServerRegisterCommit(SerialModuleDetailsKey(ConIndex, ModuleIndex, 4), .BrandID, "", .LicenseeNo, "", xif(.UserConcurrentMode, "{CC}", ""), False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
      ' Segment 5 holds the grouped expiry-date strings.
      ServerRegisterCommit(SerialModuleDetailsKey(ConIndex, ModuleIndex, 5), 0, vDates(1), vDates(2), vDates(3), vDates(4), False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
      ' Segment 6 is written only for a long registration. This method never removes a segment 6
      ' written earlier.
      If bAPRTooLong Then
        ServerRegisterCommit(SerialModuleDetailsKey(ConIndex, ModuleIndex, 6), 0, .AuthorProductRegistration, "", "", "", False, LS_SERVER_REG_COMMIT.IS_AUTO, False)
      End If

      ' Logs an audit entry carrying the module's serial key.
      UserSystemLoggingStateAdd("SEL", 0, CurUser.Code, "", .SerialKey)
    End With

  End Function


End Class
