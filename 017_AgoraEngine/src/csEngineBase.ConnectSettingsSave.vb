' Writes every connection held in curcon into the client settings store through ClientSetData, one
' key per property. Each connection goes one of two ways: sub-connections get their keys in
' section AL_CON_SUB under a prefix from ConnectSettingsGroupSubConnectionKey, and all others go
' to section AL_CON under a prefix of ProductCode followed by a colon. Both paths store the
' password only after passing it through SecretCode, write booleans as "Yes"/"No", and turn the
' Engine enum into a platform constant through the same Select Case table.
Imports Agora.Services.General
Imports Agora.Engine.modEngine
Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

#Region " Client Connections "

    Public Function ConnectSettingsSave() As Boolean

        Dim i As Short, ii As Short, iPlatform As String, sKeyCon As String

        ' curcon is walked with 1-based indexes from 1 to Count; when it is empty the body never
        ' runs, so not even ConnectionCount is written.
        For i = 1 To curcon.Count

            ' The same count is written again on every pass, so the stored value is curcon.Count
            ' whichever pass writes last.
            ClientSetData("AL_CON", "ConnectionCount", curcon.Count)

            With curcon.Item(i)

                ' A connection counts as a sub-connection only when both its sub Id and its parent
                ' index are positive; if either is zero it falls to the top-level branch. And
                ' evaluates both sides, not short-circuiting.
                If .SubConnection.Id > 0 And .SubConnection.ParentConnectionIndex > 0 Then

                    ' The empty third argument is passed to the key builder as is; every property
                    ' key below is this prefix plus a fixed suffix.
                    sKeyCon = ConnectSettingsGroupSubConnectionKey(.ProductCode, .SubConnection.Id, "")
                    ' Booleans are stored as text, e.g. Enabled True becomes "Yes".
                    ClientSetData("AL_CON_SUB", sKeyCon & "Enabled", xif(.Enabled, "Yes", "No"))
                    ClientSetData("AL_CON_SUB", sKeyCon & "Status", .Status)
                    ClientSetData("AL_CON_SUB", sKeyCon & "DSN", .DSN)
                    ClientSetData("AL_CON_SUB", sKeyCon & "Database", .Database)
                    ClientSetData("AL_CON_SUB", sKeyCon & "UserID", .UserID)
                    ' The value stored is whatever SecretCode returns for the password, not the
                    ' password itself.
                    ClientSetData("AL_CON_SUB", sKeyCon & "Password", SecretCode(.Password))
                    ClientSetData("AL_CON_SUB", sKeyCon & "SubAlias", .SubConnection.SubAlias)

                    ' The engine enum is turned into a platform constant so the stored value is
                    ' the platform form rather than the raw enum member.
                    Select Case .Engine
                        Case LS_CONNECTION.IS_MSSQL : iPlatform = LS_CONNECTION_PLATFORM_MSSQL
                        Case LS_CONNECTION.IS_MSOLAP : iPlatform = LS_CONNECTION_PLATFORM_MSOLAP
                        Case LS_CONNECTION.IS_DB2 : iPlatform = LS_CONNECTION_PLATFORM_DB2
                        Case LS_CONNECTION.IS_ORACLE : iPlatform = LS_CONNECTION_PLATFORM_ORACLE
                        Case LS_CONNECTION.IS_ACCESS : iPlatform = LS_CONNECTION_PLATFORM_ACCESS
                        Case LS_CONNECTION.IS_DBASE : iPlatform = LS_CONNECTION_PLATFORM_DBASE
                        Case LS_CONNECTION.IS_FOXPRO : iPlatform = LS_CONNECTION_PLATFORM_FOXPRO
                        Case LS_CONNECTION.IS_SYBASE : iPlatform = LS_CONNECTION_PLATFORM_SYBASE
                        Case LS_CONNECTION.IS_CACHE : iPlatform = LS_CONNECTION_PLATFORM_CACHE
                        Case LS_CONNECTION.IS_CONCORDE : iPlatform = LS_CONNECTION_PLATFORM_CONCORDE
                        Case LS_CONNECTION.IS_BTRIEVE : iPlatform = LS_CONNECTION_PLATFORM_BTRIEVE
                        Case LS_CONNECTION.IS_RETRIEVE : iPlatform = LS_CONNECTION_PLATFORM_RETRIEVE
                        Case LS_CONNECTION.IS_MICROFOCUS : iPlatform = LS_CONNECTION_PLATFORM_MICROFOCUS
                        Case LS_CONNECTION.IS_XL : iPlatform = LS_CONNECTION_PLATFORM_XL
                        Case LS_CONNECTION.IS_TEXT : iPlatform = LS_CONNECTION_PLATFORM_TEXT
                        Case LS_CONNECTION.IS_PLUGIN : iPlatform = LS_CONNECTION_PLATFORM_PLUGIN
                        Case LS_CONNECTION.IS_MISAG : iPlatform = LS_CONNECTION_PLATFORM_MISAG
                        Case LS_CONNECTION.IS_MYSQL : iPlatform = LS_CONNECTION_PLATFORM_MYSQL
                        Case LS_CONNECTION.IS_OTHER : iPlatform = LS_CONNECTION_PLATFORM_OTHER
                        Case LS_CONNECTION.IS_VISION_CACHE : iPlatform = LS_CONNECTION_PLATFORM_VISION_CACHE
                        ' For an engine not in the table, its numeric value is stored instead,
                        ' e.g. an engine whose value is 42 becomes "42" once Val's result is put
                        ' back into the String.
                        Case Else : iPlatform = Val(CStr(.Engine))
                    End Select
                    ' Sub-connection records carry no ProductDesc, Visible, serial or transaction
                    ' limits; those exist only for top-level connections.
                    ClientSetData("AL_CON_SUB", sKeyCon & "Engine", iPlatform)

                    ClientSetData("AL_CON_SUB", sKeyCon & "QueryTimeOut", .QueryTimeOut)
                    ClientSetData("AL_CON_SUB", sKeyCon & "OEMtoANSI", .ConvertOEMtoANSI)

                Else 'not a subconnection

                    ' For product code "ABC" the keys become "ABC:ProductCode", "ABC:Enabled" and
                    ' so on, so two top-level connections with the same code write to the same
                    ' keys.
                    sKeyCon = .ProductCode & ":"
                    ClientSetData("AL_CON", sKeyCon & "ProductCode", .ProductCode)
                    ClientSetData("AL_CON", sKeyCon & "ProductDesc", .ProductDesc)
                    ' The top-level Alias key is filled from the connection's
                    ' SubConnection.SubAlias.
                    ClientSetData("AL_CON", sKeyCon & "Alias", .SubConnection.SubAlias)
                    ClientSetData("AL_CON", sKeyCon & "Enabled", xif(.Enabled, "Yes", "No"))
                    ClientSetData("AL_CON", sKeyCon & "Visible", xif(.Visible, "Yes", "No"))
                    ClientSetData("AL_CON", sKeyCon & "DSN", .DSN)
                    ClientSetData("AL_CON", sKeyCon & "Database", .Database)
                    ClientSetData("AL_CON", sKeyCon & "UserID", .UserID)
                    ClientSetData("AL_CON", sKeyCon & "Password", SecretCode(.Password))
                    ClientSetData("AL_CON", sKeyCon & "QueryTimeOut", .QueryTimeOut)
                    ClientSetData("AL_CON", sKeyCon & "OEMtoANSI", .ConvertOEMtoANSI)
                    ' Only the serial's Id is stored, under the SerialModuleIndex key.
                    ClientSetData("AL_CON", sKeyCon & "SerialModuleIndex", .Serial.Id)

                    ' The five limits are stored as TransLimit1 through TransLimit5.
                    For ii = 1 To 5
                        ' A limit below 1 is replaced by 20000 in the connection object itself,
                        ' not just in the stored value, e.g. 0 becomes 20000 in memory as well as
                        ' on save.
                        If .TransactionLimit(ii) < 1 Then .TransactionLimit(ii) = 20000
                        ClientSetData("AL_CON", sKeyCon & "TransLimit" & ii, .TransactionLimit(ii))
                    Next ii

                    ' Same mapping as the sub-connection branch; a new engine must be added to
                    ' both tables to be stored as a platform constant in each.
                    Select Case .Engine
                        Case LS_CONNECTION.IS_MSSQL : iPlatform = LS_CONNECTION_PLATFORM_MSSQL
                        Case LS_CONNECTION.IS_MSOLAP : iPlatform = LS_CONNECTION_PLATFORM_MSOLAP
                        Case LS_CONNECTION.IS_DB2 : iPlatform = LS_CONNECTION_PLATFORM_DB2
                        Case LS_CONNECTION.IS_ORACLE : iPlatform = LS_CONNECTION_PLATFORM_ORACLE
                        Case LS_CONNECTION.IS_ACCESS : iPlatform = LS_CONNECTION_PLATFORM_ACCESS
                        Case LS_CONNECTION.IS_DBASE : iPlatform = LS_CONNECTION_PLATFORM_DBASE
                        Case LS_CONNECTION.IS_FOXPRO : iPlatform = LS_CONNECTION_PLATFORM_FOXPRO
                        Case LS_CONNECTION.IS_SYBASE : iPlatform = LS_CONNECTION_PLATFORM_SYBASE
                        Case LS_CONNECTION.IS_CACHE : iPlatform = LS_CONNECTION_PLATFORM_CACHE
                        Case LS_CONNECTION.IS_CONCORDE : iPlatform = LS_CONNECTION_PLATFORM_CONCORDE
                        Case LS_CONNECTION.IS_BTRIEVE : iPlatform = LS_CONNECTION_PLATFORM_BTRIEVE
                        Case LS_CONNECTION.IS_RETRIEVE : iPlatform = LS_CONNECTION_PLATFORM_RETRIEVE
                        Case LS_CONNECTION.IS_MICROFOCUS : iPlatform = LS_CONNECTION_PLATFORM_MICROFOCUS
                        Case LS_CONNECTION.IS_XL : iPlatform = LS_CONNECTION_PLATFORM_XL
                        Case LS_CONNECTION.IS_TEXT : iPlatform = LS_CONNECTION_PLATFORM_TEXT
                        Case LS_CONNECTION.IS_PLUGIN : iPlatform = LS_CONNECTION_PLATFORM_PLUGIN
                        Case LS_CONNECTION.IS_MISAG : iPlatform = LS_CONNECTION_PLATFORM_MISAG
                        Case LS_CONNECTION.IS_MYSQL : iPlatform = LS_CONNECTION_PLATFORM_MYSQL
                        Case LS_CONNECTION.IS_OTHER : iPlatform = LS_CONNECTION_PLATFORM_OTHER
                        Case LS_CONNECTION.IS_VISION_CACHE : iPlatform = LS_CONNECTION_PLATFORM_VISION_CACHE
                        Case Else : iPlatform = Val(CStr(.Engine))
                    End Select
                    ClientSetData("AL_CON", sKeyCon & "Engine", iPlatform)
                    ' Status is written last here, while the sub-connection branch writes it just
                    ' after Enabled.
                    ClientSetData("AL_CON", sKeyCon & "Status", .Status)

                End If

            End With

        Next i

    End Function

#End Region

End Class
