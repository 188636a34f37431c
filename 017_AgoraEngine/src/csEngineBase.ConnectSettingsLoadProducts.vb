' Loads the stored settings for every entry in the curcon connection list and fills in its
' product, connection, SQL, scripting, flag, branding and graphics details. Each entry is first
' initialised, then takes one of two paths: a sub-connection copies most fields from its parent
' entry and reads only its own connection keys from the AL_CON_SUB group, while any other entry
' reads the full product definition from the AL_CON group. Both paths then share the branding,
' icon and logo steps. Finally, each entry hands its index to ConnectSettingsLoadModuleDetails and
' ConnectMakeConnectionString, so those routines see the fields set here.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Math

#End Region


Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals

#Region "Database Constants csCON References"

    ''' <summary>
    ''' ClientFind appears to return True when a key is missing. The code reads it that way
    ''' throughout: a True result leads to a default or a warning, and a False result means strValue
    ''' or the target field holds the stored text.
    ''' </summary>
    Sub ConnectSettinsLoadProducts()
        ' Any runtime error, such as a CShort overflow on MaxTreeLevel, jumps to LogError. That
        ' logs one warning and leaves the sub, so the entries after the failing one stay unloaded
        ' and the "End" log line is skipped.
        On Error GoTo LogError

        'Product Flags - PF used to speed up code PF("VBM") versus InStr(ProFlag, "{VBM}")
        Const PF_VBM As Short = 2
        Const PF_SYTAREL As Short = 3
        Const PF_DATAPUMP As Short = 1
        Const PF_SUBS_ATTACH As Short = 4

        Dim strGroup As String = ""
        Dim strValue As String = ""
        Dim strImagePath As String = ""
        Dim x As RENVEREX_CONNECTION_MANAGER_ITEM_SUB_CONNECTION_STRUCT
        Dim intPos As Short
        Dim i, k, lenKeyName As Short

        ' The start message records how many entries are about to be loaded.
        If ec.Logging Then LogMessage("ConnectSettinsLoadProducts", "Start " & curcon.Count)
        For i = 1 To curcon.Count
            ' Each entry is re-initialised before its settings are read, so the loop can be run
            ' again over the same list.
            Call curcon.Item(i).Initialize()
            If ec.Logging Then LogMessage("", "Index=" & i & " Product Code=" & curcon.Item(i).ProductCode)
            ' An entry is treated as a sub-connection only when both its sub-connection Id and its
            ' parent index are positive; any other entry is loaded as a full product.
            If curcon.Item(i).SubConnection.Id > 0 And curcon.Item(i).SubConnection.ParentConnectionIndex > 0 Then
                ' This keeps a copy of the sub-connection details before the parent fields and
                ' database object are copied over this entry.
                x = curcon.Item(i).SubConnection

                ' The parent is read at whatever state it has now. A parent with a lower index has
                ' already been loaded earlier in this loop.
                intPos = x.ParentConnectionIndex
                curcon.Item(i).ProductCode = curcon.Item(intPos).ProductCode
                curcon.Item(i).ProductDesc = curcon.Item(intPos).ProductDesc
                curcon.Item(i).Directory = curcon.Item(intPos).Directory
                curcon.Item(i).ConnectionDataDirectory = curcon.Item(intPos).ConnectionDataDirectory
                ' The icon array is cloned rather than assigned, so that filling in this entry's
                ' icon paths further down does not write into the parent's array.
                curcon.Item(i).GraphicsIconFileName = CType(curcon.Item(intPos).GraphicsIconFileName.Clone(), String())
                curcon.Item(i).GraphicsLogoFileName = curcon.Item(intPos).GraphicsLogoFileName

                'copy parent elements as these rarely change
                curcon.Item(i).Serial = curcon.Item(intPos).Serial
                curcon.Item(i).Version = curcon.Item(intPos).Version
                curcon.Item(i).Platforms = curcon.Item(intPos).Platforms
                curcon.Item(i).Author = curcon.Item(intPos).Author
                curcon.Item(i).BaseVersion = curcon.Item(intPos).BaseVersion
                curcon.Item(i).Compiled = curcon.Item(intPos).Compiled
                curcon.Item(i).Compiled2 = curcon.Item(intPos).Compiled2
                curcon.Item(i).CompiledMerge = curcon.Item(intPos).CompiledMerge
                curcon.Item(i).CompiledMerge2 = curcon.Item(intPos).CompiledMerge2
                curcon.Item(i).MaxTreeLevel = curcon.Item(intPos).MaxTreeLevel
                curcon.Item(i).SQL = curcon.Item(intPos).SQL
                curcon.Item(i).Scripting = curcon.Item(intPos).Scripting
                curcon.Item(i).TransactionLimit = curcon.Item(intPos).TransactionLimit
                curcon.Item(i).ProductFlags = curcon.Item(intPos).ProductFlags

                ' The database object is cloned from the parent's, passing False as the second
                ' argument.
                Call curcon.Item(i).db.Clone(curcon.Item(intPos).db, False)
                ' This restores the sub-connection details saved earlier, so the entry keeps its
                ' own Id and parent index after the copying above.
                curcon.Item(i).SubConnection = x

                ' The key prefix is built from the product code and the sub-connection Id. Every
                ' lookup in this branch then searches the AL_CON_SUB group with this prefix.
                strGroup = ConnectSettingsGroupSubConnectionKey(curcon.Item(i).ProductCode, curcon.Item(i).SubConnection.Id, "")

                ClientFind("AL_CON_SUB", strGroup & "Status", strValue)
                ' Val gives 0 for a missing or non-numeric value, so Status defaults to 0.
                curcon.Item(i).Status = CInt(Val(strValue))
                ClientFind("AL_CON_SUB", strGroup & "DSN", curcon.Item(i).DSN)
                ClientFind("AL_CON_SUB", strGroup & "Database", curcon.Item(i).Database)
                ClientFind("AL_CON_SUB", strGroup & "UserID", curcon.Item(i).UserID)
                ClientFind("AL_CON_SUB", strGroup & "Password", curcon.Item(i).Password)
                ' The stored password is passed through SecretDecode before it is kept on the
                ' entry.
                curcon.Item(i).Password = SecretDecode(curcon.Item(i).Password)

                Rem We have decided that Alias's can only be found in the Parent Entry to avoid assuming one the next
                Rem connection is a sub entry of the same project.
                ClientFind("AL_CON_SUB", strGroup & "SubAlias", curcon.Item(i).SubConnection.SubAlias)

                ClientFind("AL_CON_SUB", strGroup & "QueryTimeOut", strValue)
                ' If the QueryTimeOut key is missing or not a number, Val yields 0.
                curcon.Item(i).QueryTimeOut = CInt(Val(strValue))
                ' OEM-to-ANSI conversion is off unless the key is present and IsYes accepts its
                ' value.
                If ClientFind("AL_CON_SUB", strGroup & "OEMtoANSI", strValue) Then
                    curcon.Item(i).ConvertOEMtoANSI = False
                Else
                    curcon.Item(i).ConvertOEMtoANSI = IsYes(strValue)
                End If

                ClientFind("AL_CON_SUB", strGroup & "Engine", strValue)
                ' The engine text is upper-cased and trimmed, then matched against the platform
                ' names. Text that matches none of them is read as a number, and non-numeric text
                ' becomes 0. Unlike the product branch, this branch stores the value without
                ' checking it against the known engines.
                Select Case Trim(UCase(strValue))
                    Case LS_CONNECTION_PLATFORM_MSSQL : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MSSQL
                    Case LS_CONNECTION_PLATFORM_MSOLAP : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MSOLAP
                    Case LS_CONNECTION_PLATFORM_DB2 : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_DB2
                    Case LS_CONNECTION_PLATFORM_ORACLE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_ORACLE
                    Case LS_CONNECTION_PLATFORM_ACCESS : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_ACCESS
                    Case LS_CONNECTION_PLATFORM_DBASE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_DBASE
                    Case LS_CONNECTION_PLATFORM_FOXPRO : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_FOXPRO
                    Case LS_CONNECTION_PLATFORM_SYBASE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_SYBASE
                    Case LS_CONNECTION_PLATFORM_CACHE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_CACHE
                    Case LS_CONNECTION_PLATFORM_CONCORDE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_CONCORDE
                    Case LS_CONNECTION_PLATFORM_BTRIEVE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_BTRIEVE
                    Case LS_CONNECTION_PLATFORM_RETRIEVE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_RETRIEVE
                    Case LS_CONNECTION_PLATFORM_MICROFOCUS : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MICROFOCUS
                    Case LS_CONNECTION_PLATFORM_XL : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_XL
                    Case LS_CONNECTION_PLATFORM_TEXT : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_TEXT
                    Case LS_CONNECTION_PLATFORM_PLUGIN : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_PLUGIN
                    Case LS_CONNECTION_PLATFORM_MISAG : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MISAG
                    Case LS_CONNECTION_PLATFORM_MYSQL : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MYSQL
                    Case LS_CONNECTION_PLATFORM_OTHER : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_OTHER
                    Case LS_CONNECTION_PLATFORM_VISION_CACHE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_VISION_CACHE
                    Case Else : curcon.Item(i).Engine = CInt(Val(strValue))
                End Select
                ' A sub-connection with no Enabled key is enabled by default.
                If ClientFind("AL_CON_SUB", strGroup & "Enabled", strValue) Then
                    curcon.Item(i).Enabled = True
                Else
                    curcon.Item(i).Enabled = IsYes(strValue)
                End If

            Else

                ' For products, keys are the product code plus a colon followed by the setting
                ' name. For example, code "Vision" looks up "Vision:DSN" in the AL_CON group.
                strGroup = curcon.Item(i).ProductCode & ":"

                ' The comparison ignores case, so only a product code equal to "Vision" in any
                ' case is marked as the primary entry.
                If UCase(curcon.Item(i).ProductCode) = UCase("Vision") Then
                    curcon.Item(i).UseAsPrimary = True
                Else
                    curcon.Item(i).UseAsPrimary = False
                End If

                ' Without a ProductCode key the entry is disabled and skips everything else in
                ' this pass. That includes branding, graphics, module details and connection
                ' string building.
                If ClientFind("AL_CON", strGroup & "ProductCode", strValue) Then
                    curcon.Item(i).Enabled = False
                    SystemWarning("ConnectSettinsLoadProducts", "Register is invalid no ProductCode entry found " & strGroup & "ProductCode")
                    GoTo NextProduct
                End If
                ' A missing description becomes "!!" plus the product code, for example
                ' "!!Vision". A found description is passed through TranslateMesPlus.
                If ClientFind("AL_CON", strGroup & "ProductDesc", curcon.Item(i).ProductDesc) Then
                    curcon.Item(i).ProductDesc = "!!" & curcon.Item(i).ProductCode
                Else
                    curcon.Item(i).ProductDesc = TranslateMesPlus(curcon.Item(i).ProductDesc)
                End If
                ' A missing Alias key clears the alias, so a value left from an earlier load does
                ' not survive.
                If ClientFind("AL_CON", strGroup & "Alias", curcon.Item(i).SubConnection.SubAlias) Then
                    curcon.Item(i).SubConnection.SubAlias = ""      'Clear incase previously set
                End If

                ClientFind("AL_CON", strGroup & "Version", curcon.Item(i).Version)
                ' A missing author is shown as "??"; a found author is translated like the
                ' description.
                If ClientFind("AL_CON", strGroup & "Author", curcon.Item(i).Author) Then
                    curcon.Item(i).Author = "??"
                Else
                    curcon.Item(i).Author = TranslateMesPlus(curcon.Item(i).Author)
                End If
                ClientFind("AL_CON", strGroup & "Compiled", strValue)
                ' Both compile dates are parsed by ConvDateAllLanguages from whatever text was
                ' found.
                curcon.Item(i).Compiled = ConvDateAllLanguages(strValue)
                ClientFind("AL_CON", strGroup & "Compiled2", strValue)
                curcon.Item(i).Compiled2 = ConvDateAllLanguages(strValue)
                ' Enabled and Visible both default to True when their keys are missing; otherwise
                ' IsYes decides.
                If ClientFind("AL_CON", strGroup & "Enabled", strValue) Then
                    curcon.Item(i).Enabled = True
                Else
                    curcon.Item(i).Enabled = IsYes(strValue)
                End If
                If ClientFind("AL_CON", strGroup & "Visible", strValue) Then
                    curcon.Item(i).Visible = True
                Else
                    curcon.Item(i).Visible = IsYes(strValue)
                End If

                ClientFind("AL_CON", strGroup & "Status", strValue)
                curcon.Item(i).Status = CInt(Val(strValue))


                ClientFind("AL_CON", strGroup & "Engine", strValue)
                ' This uses the same name-to-engine mapping as the sub-connection branch. Text
                ' that is not a known platform name is taken as a numeric engine code.
                Select Case Trim(UCase(strValue))
                    Case LS_CONNECTION_PLATFORM_MSSQL : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MSSQL
                    Case LS_CONNECTION_PLATFORM_MSOLAP : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MSOLAP
                    Case LS_CONNECTION_PLATFORM_DB2 : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_DB2
                    Case LS_CONNECTION_PLATFORM_ORACLE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_ORACLE
                    Case LS_CONNECTION_PLATFORM_ACCESS : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_ACCESS
                    Case LS_CONNECTION_PLATFORM_DBASE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_DBASE
                    Case LS_CONNECTION_PLATFORM_FOXPRO : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_FOXPRO
                    Case LS_CONNECTION_PLATFORM_SYBASE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_SYBASE
                    Case LS_CONNECTION_PLATFORM_CACHE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_CACHE
                    Case LS_CONNECTION_PLATFORM_CONCORDE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_CONCORDE
                    Case LS_CONNECTION_PLATFORM_BTRIEVE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_BTRIEVE
                    Case LS_CONNECTION_PLATFORM_RETRIEVE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_RETRIEVE
                    Case LS_CONNECTION_PLATFORM_MICROFOCUS : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MICROFOCUS
                    Case LS_CONNECTION_PLATFORM_XL : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_XL
                    Case LS_CONNECTION_PLATFORM_TEXT : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_TEXT
                    Case LS_CONNECTION_PLATFORM_PLUGIN : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_PLUGIN
                    Case LS_CONNECTION_PLATFORM_MISAG : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MISAG
                    Case LS_CONNECTION_PLATFORM_MYSQL : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MYSQL
                    Case LS_CONNECTION_PLATFORM_OTHER : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_OTHER
                    Case LS_CONNECTION_PLATFORM_VISION_CACHE : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_VISION_CACHE
                    Case Else : curcon.Item(i).Engine = CInt(Val(strValue))
                End Select

                ' Every known engine value passes through untouched. Any other value, for example
                ' text like "abc" that Val turns into 0 when 0 is not a listed engine, raises a
                ' warning and falls back to MSSQL.
                Select Case curcon.Item(i).Engine
                    Case csEngineConstants.LS_CONNECTION.IS_MSSQL
                    Case csEngineConstants.LS_CONNECTION.IS_MSOLAP
                    Case csEngineConstants.LS_CONNECTION.IS_ORACLE
                    Case csEngineConstants.LS_CONNECTION.IS_ACCESS
                    Case csEngineConstants.LS_CONNECTION.IS_FOXPRO
                    Case csEngineConstants.LS_CONNECTION.IS_DBASE
                    Case csEngineConstants.LS_CONNECTION.IS_CONCORDE
                    Case csEngineConstants.LS_CONNECTION.IS_DB2
                    Case csEngineConstants.LS_CONNECTION.IS_BTRIEVE
                    Case csEngineConstants.LS_CONNECTION.IS_RETRIEVE
                    Case csEngineConstants.LS_CONNECTION.IS_MICROFOCUS
                    Case csEngineConstants.LS_CONNECTION.IS_XL
                    Case csEngineConstants.LS_CONNECTION.IS_TEXT
                    Case csEngineConstants.LS_CONNECTION.IS_MISAG
                    Case csEngineConstants.LS_CONNECTION.IS_MYSQL
                    Case csEngineConstants.LS_CONNECTION.IS_OTHER
                    Case csEngineConstants.LS_CONNECTION.IS_PLUGIN
                    Case csEngineConstants.LS_CONNECTION.IS_SYBASE
                    Case csEngineConstants.LS_CONNECTION.IS_VISION_CACHE
                    Case csEngineConstants.LS_CONNECTION.IS_CACHE
                    Case Else : SystemWarning("ConnectSettinsLoadProducts", "Invalid connection Engine value " & strValue) : curcon.Item(i).Engine = csEngineConstants.LS_CONNECTION.IS_MSSQL

                End Select
                ClientFind("AL_CON", strGroup & "MaxTreeLevel", strValue)
                ' Val returns a Double, and CShort raises an overflow for values outside the Short
                ' range. Through On Error, that would stop the whole load.
                curcon.Item(i).MaxTreeLevel = CShort(Val(strValue))

                ClientFind("AL_CON", strGroup & "SIndex", strValue)
                ' The SIndex key fills only the Id of the Serial field.
                curcon.Item(i).Serial.Id = CInt(Val(strValue))

                ClientFind("AL_CON", strGroup & "DSN", curcon.Item(i).DSN)
                ClientFind("AL_CON", strGroup & "Database", curcon.Item(i).Database)
                ClientFind("AL_CON", strGroup & "UserID", curcon.Item(i).UserID)
                ClientFind("AL_CON", strGroup & "Password", curcon.Item(i).Password)
                curcon.Item(i).Password = SecretDecode(curcon.Item(i).Password)
                ClientFind("AL_CON", strGroup & "QueryTimeOut", strValue)
                curcon.Item(i).QueryTimeOut = CInt(Val(strValue))
                If ClientFind("AL_CON", strGroup & "OEMtoANSI", strValue) Then
                    curcon.Item(i).ConvertOEMtoANSI = False
                Else
                    curcon.Item(i).ConvertOEMtoANSI = IsYes(strValue)
                End If

                ClientFind("AL_CON", strGroup & "Platforms", curcon.Item(i).Platforms)
                ' The SQL and scripting text entries are read straight into the entry's fields;
                ' ClientFind writes the found text into each one directly.
                ClientFind("AL_CON", strGroup & "SqlInitialise", curcon.Item(i).SQL.Initialisation)
                ClientFind("AL_CON", strGroup & "SqlTerminate", curcon.Item(i).SQL.Terminate)
                ClientFind("AL_CON", strGroup & "SqlControlTags", curcon.Item(i).SQL.ControlTags)
                ClientFind("AL_CON", strGroup & "SqlUserLookup", curcon.Item(i).SQL.UserLookup)
                ClientFind("AL_CON", strGroup & "SqlUserGroups", curcon.Item(i).SQL.UserGroups)
                ClientFind("AL_CON", strGroup & "SqlTableCheck", curcon.Item(i).SQL.TableCheck)
                ClientFind("AL_CON", strGroup & "UserMappingValidate", curcon.Item(i).SQL.UserMappingValidate)
                ClientFind("AL_CON", strGroup & "UserLogon", curcon.Item(i).SQL.UserLogon)
                ClientFind("AL_CON", strGroup & "UserLogoff", curcon.Item(i).SQL.UserLogoff)
                ClientFind("AL_CON", strGroup & "InstallScript", curcon.Item(i).Scripting.InstallScript)
                ClientFind("AL_CON", strGroup & "CodePathUpdate", curcon.Item(i).Scripting.CodePathUpdate)
                ClientFind("AL_CON", strGroup & "QueryEditProcess", curcon.Item(i).Scripting.QueryEditProcess)
                ClientFind("AL_CON", strGroup & "QueryEditPostPro", curcon.Item(i).Scripting.QueryEditPostProcess)
                ClientFind("AL_CON", strGroup & "BaseVersion", curcon.Item(i).BaseVersion)
                ClientFind("AL_CON", strGroup & "HelpFile", curcon.Item(i).HelpFile)
                ' All ten flags are cleared first, because the parsing below only ever sets flags
                ' to True. Only flags named in this entry's keys end up set.
                For k = 1 To 10
                    curcon.Item(i).ProductFlags(k) = False
                Next

                ClientFind("AL_CON", strGroup & "SAttr", strValue)
                ' The subscription-attach flag comes from its own SAttr key, through IsYes, rather
                ' than from the ProFlags text.
                curcon.Item(i).ProductFlags(PF_SUBS_ATTACH) = IsYes(strValue)

                ' If the ProFlags key is missing, no flags are parsed and the Extension fields are
                ' left as they are.
                If ClientFind("AL_CON", strGroup & "ProFlags", strValue) Then
                    'Do nothing no product flags entry found
                Else
                    ' These three tokens are matched with a case-sensitive InStr, so for example
                    ' "{vbm}" does not set the VBM flag.
                    If InStr(strValue, "{DataPump}") <> 0 Then
                        curcon.Item(i).ProductFlags(PF_DATAPUMP) = True
                    End If
                    If InStr(strValue, "{VBM}") <> 0 Then
                        curcon.Item(i).ProductFlags(PF_VBM) = True
                    End If
                    If InStr(strValue, "{SYTAREL}") <> 0 Then
                        curcon.Item(i).ProductFlags(PF_SYTAREL) = True
                    End If
                    ' The search ignores case and looks for the key without "#", but the skip
                    ' length includes it, so one character after the key is always skipped. For
                    ' example, "{VBM}{ExtensionMaster#ABC}" is found at position 6. Reading then
                    ' starts at 6+17=23, giving "ABC}", which is cut at the "}" to "ABC".
                    lenKeyName = Len("{ExtensionMaster#")
                    k = InStr(UCase(strValue), UCase("{ExtensionMaster"))
                    If k <> 0 Then
                        curcon.Item(i).Extension.MasterFenteno = Trim(Mid(strValue, k + lenKeyName))
                        k = InStr(curcon.Item(i).Extension.MasterFenteno, "}")
                        If k <> 0 Then
                            curcon.Item(i).Extension.MasterFenteno = Trim(Left(curcon.Item(i).Extension.MasterFenteno, k - 1))
                        Else
                            ' When no closing bracket is found, the master value keeps everything
                            ' after the key and a warning is raised.
                            SystemWarning("ConnectSettinsLoadProducts", "Invalid format in ProFlag buffer not closing bracket '}' found" & vbLf & strValue)
                        End If
                    End If
                    ' This skip length covers only the key itself. For "{ExtensionDependencies A,
                    ' B}", the text after the key trims to "A, B}", is cut before "}" to "A, B",
                    ' and has its spaces removed to give "A,B".
                    lenKeyName = Len("{ExtensionDependencies")
                    k = InStr(UCase(strValue), UCase("{ExtensionDependencies"))
                    If k <> 0 Then
                        curcon.Item(i).Extension.Dependences = Trim(Mid(strValue, k + lenKeyName))
                        k = InStr(curcon.Item(i).Extension.Dependences, "}")
                        If k <> 0 Then
                            curcon.Item(i).Extension.Dependences = Replace(Left(curcon.Item(i).Extension.Dependences, k - 1), " ", "")
                        Else
                            SystemWarning("ConnectSettinsLoadProducts", "Invalid format in ProFlag buffer not closing bracket '}' found" & vbLf & strValue)
                        End If

                    End If
                    ' A product is an active extension exactly when a non-blank master was parsed.
                    ' Such products are then hidden and disabled.
                    curcon.Item(i).Extension.Active = Not Trim(curcon.Item(i).Extension.MasterFenteno) = ""
                    If curcon.Item(i).Extension.Active Then
                        curcon.Item(i).Visible = False
                        curcon.Item(i).Enabled = False
                    End If
                End If
                ' Five transaction limits are read. A missing key or a value below 1 gives the
                ' default: 100000 for limit 3 and 20000 for the others. For example, "0" in
                ' TransLimit2 becomes 20000.
                For k = 1 To 5
                    If ClientFind("AL_CON", strGroup & "TransLimit" & k, strValue) Then
                        If k = 3 Then
                            curcon.Item(i).TransactionLimit(k) = 100000
                        Else
                            curcon.Item(i).TransactionLimit(k) = 20000
                        End If
                    Else
                        curcon.Item(i).TransactionLimit(k) = CInt(Val(strValue))
                        If curcon.Item(i).TransactionLimit(k) < 1 Then
                            If k = 3 Then
                                curcon.Item(i).TransactionLimit(k) = 100000
                            Else
                                curcon.Item(i).TransactionLimit(k) = 20000
                            End If
                        End If
                    End If
                Next
            End If

            'Branding Bits
            If ec.Branding.Enabled And ec.Branding.Name <> "" Then
                ' Branding applies to both branches. The Vision product's description is replaced
                ' outright, while any other description has each "Vision" substring swapped for
                ' the brand name using a case-sensitive Replace.
                If UCase(curcon.Item(i).ProductCode) = UCase("Vision") Then
                    curcon.Item(i).ProductDesc = ec.Branding.Name
                Else
                    curcon.Item(i).ProductDesc = Replace(curcon.Item(i).ProductDesc, "Vision", ec.Branding.Name)
                End If
            End If

            ' Only a primary entry under branding with icon remapping takes its graphics from a
            ' product-named folder under the directory returned by AlchemyDirectoryGet. Every
            ' other entry uses its own Directory.
            If ec.Branding.Enabled And ec.Branding.IconRemapping And curcon.Item(i).UseAsPrimary Then
                strImagePath = AlchemyDirectoryGet(False, True)
                strImagePath = strImagePath & curcon.Item(i).ProductCode & "\"
            Else
                strImagePath = curcon.Item(i).Directory
            End If

            ' The image path is used as a prefix with no separator added, so it is expected to end
            ' with a backslash.
            curcon.Item(i).GraphicsIconFileName(1) = strImagePath & "Graphics\Icon.ico"
            ' An icon path is cleared when FileExistsCheck does not report the file as existing.
            If FileExistsCheck(curcon.Item(i).GraphicsIconFileName(1)) <> csEngineConstants.LS_LIBRARY.FILE_EXISTS Then curcon.Item(i).GraphicsIconFileName(1) = ""

            curcon.Item(i).GraphicsIconFileName(2) = strImagePath & "Graphics\Icon2.ico"
            If FileExistsCheck(curcon.Item(i).GraphicsIconFileName(2)) <> csEngineConstants.LS_LIBRARY.FILE_EXISTS Then curcon.Item(i).GraphicsIconFileName(2) = ""

            ' When only one of the two icons exists, its path is copied into the other slot.
            ' Afterwards both slots are either set or both empty.
            If curcon.Item(i).GraphicsIconFileName(1) = "" And curcon.Item(i).GraphicsIconFileName(2) <> "" Then curcon.Item(i).GraphicsIconFileName(1) = curcon.Item(i).GraphicsIconFileName(2)
            If curcon.Item(i).GraphicsIconFileName(2) = "" And curcon.Item(i).GraphicsIconFileName(1) <> "" Then curcon.Item(i).GraphicsIconFileName(2) = curcon.Item(i).GraphicsIconFileName(1)

            ' The logo is looked for as gif, then jpg, then bmp. The first file found is kept, and
            ' the path is empty if none exists.
            curcon.Item(i).GraphicsLogoFileName = strImagePath & "Graphics\Logo.gif"
            If FileExistsCheck(curcon.Item(i).GraphicsLogoFileName) <> csEngineConstants.LS_LIBRARY.FILE_EXISTS Then
                curcon.Item(i).GraphicsLogoFileName = strImagePath & "Graphics\Logo.jpg"
                If FileExistsCheck(curcon.Item(i).GraphicsLogoFileName) <> csEngineConstants.LS_LIBRARY.FILE_EXISTS Then
                    curcon.Item(i).GraphicsLogoFileName = strImagePath & "Graphics\Logo.bmp"
                    If FileExistsCheck(curcon.Item(i).GraphicsLogoFileName) <> csEngineConstants.LS_LIBRARY.FILE_EXISTS Then curcon.Item(i).GraphicsLogoFileName = ""
                End If
            End If

            ' Module details and then the connection string are built only after all of the
            ' entry's fields above are set, and both receive the entry's index.
            Call ConnectSettingsLoadModuleDetails(i)

            Call ConnectMakeConnectionString(i)

' This label is reached when an entry with no ProductCode skips its remaining steps.
NextProduct:
        Next

NormalReturn:
        If ec.Logging Then LogMessage("ConnectSettinsLoadProducts", "End")
        Exit Sub
LogError:
        ' The warning carries the error number and description. Control then leaves the sub with
        ' the remaining entries unprocessed.
        SystemWarning("ConnectSettinsLoadProducts", "Error=" & Err.Number & " " & Err.Description)

    End Sub
#End Region
End Class
