' Exposes the engine's list of configured connections, held in EngineBase.curcon with 1-based
' positions, through two styles of access. The first style is indexed members that take an
' explicit connection Index. The second is a cursor: ListFind, GetIndexByProduct, ListIndex or
' ListMoveNext set mConnectionCurrentIndex, and the List* properties then read that connection and
' its serial modules. Initialize must run first, because every member reads through EngineBase.
' SQL execution, readers, date conversion and serial key work are all forwarded to EngineBase
' methods. Invalid indexes are reported through EngineBase.SystemWarning, and a fallback value is
' returned instead of an exception being thrown.
Option Strict On
Option Explicit On

Public Class csConnection

    ' EngineBase holds various Agora Enterprise settings
    Private EngineBase As csEngineBase
    ''' <summary>
    ''' Stores the engine reference that every other member depends on. Until this runs, EngineBase
    ''' is Nothing, and any property or method call would throw a NullReferenceException.
    ''' </summary>
    Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
        EngineBase = pEngineBase

    End Sub
    ReadOnly Property AlchemyDirectory(Optional ByVal MergeDirectory As Boolean = False) As String
        Get
            ' Not tied to a connection index. It forwards MergeDirectory and a fixed False second
            ' argument to AlchemyDirectoryGet, so the result depends only on engine state.
            Return EngineBase.AlchemyDirectoryGet(MergeDirectory, False)
        End Get
    End Property

    ReadOnly Property AlchemyNeedsRecompiling As Boolean
        Get
            ' Reads a flag held on the connection collection as a whole, not on any single
            ' connection or on the cursor.
            Return EngineBase.curcon.NeedsAlchemyRecompile
        End Get
    End Property

    Public ReadOnly Property GetTransLimit(ByVal Index As Short, ByVal no As csEngineConstants.LS_CONNECTION_TRANS_LIMIT) As Integer
        Get
            ' In demo mode every connection and every limit number reports 99, whatever is stored.
            ' Otherwise the stored limit is returned, and Index should be in 1..Count because no
            ' range check is made here.
            If EngineBase.curSerialisation.DemoMode Then Return 99

            Return EngineBase.curcon.Item(Index).TransactionLimit(no)
        End Get
    End Property

    Public WriteOnly Property SetTransLimit(ByVal Index As Short, ByVal no As csEngineConstants.LS_CONNECTION_TRANS_LIMIT) As Integer
        Set(ByVal Value As Integer)
            Dim ConnectionName As String
            Dim KeyName As String

            ' Index is 1-based. Zero or a value above Count logs a warning naming this property
            ' and leaves the stored limit untouched.
            If Index < 1 Or Index > EngineBase.curcon.Count Then Call EngineBase.SystemWarning("oConnection.SetTransLimit", "Invalid Index =" & CStr(Index)) : Exit Property

            With EngineBase
                With .curcon.Item(Index)
                    ' A Value below 1 stores the default of 20000 in memory. For example, Value 0
                    ' or -5 both store 20000, while Value 500 stores 500.
                    If Value < 1 Then
                        .TransactionLimit(no) = 20000
                    Else
                        .TransactionLimit(no) = Value
                    End If
                    ' The setting is written under the fixed key "AL_CON". Its name combines the
                    ' product code and the numeric limit number, so product "ABC" with limit
                    ' number 2 gives "ABC:TransLimit2".
                    KeyName = "AL_CON"
                    ConnectionName = .ProductCode & ":TransLimit" & CStr(no)
                    EngineBase.ClientSetData(KeyName, ConnectionName, CStr(Value))
                End With
            End With

        End Set
    End Property

    ReadOnly Property GetDirectory(ByVal Index As Short) As String
        Get
            ' Same 1-based check as SetTransLimit. An invalid Index logs a warning and returns an
            ' empty string instead of throwing.
            If Index < 1 Or Index > EngineBase.curcon.Count Then Call EngineBase.SystemWarning("oConnection.GetDirectory", "Invalid Index =" & CStr(Index)) : Return "" : Exit Property

            Return EngineBase.curcon.Item(Index).Directory
        End Get
    End Property

    ''' <summary>
    ''' Returns the data directory for the current connection (From the Data/Manager.Xml file)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>The default property is the Alchemy directory</remarks>
    ReadOnly Property GetDataDirectory(ByVal Index As Short) As String
        Get
            ' Same 1-based check as GetDirectory. An invalid Index gives an empty string after the
            ' warning.
            If Index < 1 Or Index > EngineBase.curcon.Count Then Call EngineBase.SystemWarning("oConnection.GetDataDirectory", "Invalid Index =" & CStr(Index)) : Return "" : Exit Property

            Return EngineBase.curcon.Item(Index).ConnectionDataDirectory
        End Get
    End Property


    Public ReadOnly Property GetDatabase(ByVal Index As Short) As String
        Get
            ' Same range check as the other Get* properties, with an empty string returned for an
            ' invalid Index.
            If Index < 1 Or Index > EngineBase.curcon.Count Then Call EngineBase.SystemWarning("oConnection.GetDatabase", "Invalid Index =" & CStr(Index)) : Return "" : Exit Property

            Return EngineBase.curcon.Item(Index).Database
        End Get
    End Property


    ReadOnly Property Count() As Short
        Get
            ' Valid Index arguments and valid cursor positions both run from 1 to this value, and
            ' ListEof uses it as the upper bound.
            Return EngineBase.curcon.Count
        End Get
    End Property

    ''' <summary>
    ''' Reads the connection at the cursor. The composite "Product:Sub" form is produced only when
    ''' the connection has a sub-connection (Id above 0) and IncludeSubCode is True. For example,
    ''' product "ABC" with sub code "X" gives "ABC:X" or just "ABC". This is the same composite form
    ''' that GetIndex, GetIndexByProduct and ListFind match against.
    ''' </summary>
    ReadOnly Property ListProductCode(Optional ByVal IncludeSubCode As Boolean = False) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If .SubConnection.Id > 0 And IncludeSubCode = True Then
                        Return .ProductCode & ":" & .SubConnection.Code
                    Else
                        Return .ProductCode
                    End If
                End With
            End With
        End Get
    End Property

    ReadOnly Property ListProductSubCode() As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' A positive SubConnection.Id is the test used throughout this class for "is a
                    ' sub-connection". Otherwise the sub code is reported as empty.
                    If .SubConnection.Id > 0 Then
                        Return .SubConnection.Code
                    Else
                        Return ""
                    End If
                End With
            End With
        End Get
    End Property

    ReadOnly Property ListProductSubAlias() As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Unlike the sub code, the alias is returned without checking
                    ' SubConnection.Id, so it is read even for connections with no sub-connection.
                    Return .SubConnection.SubAlias
                End With
            End With

        End Get
    End Property


    ReadOnly Property ListProductDescription() As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Sub-connections get their sub code appended in brackets, so a description
                    ' "Desc" with sub code "X" reads "Desc (X)". Master connections return the
                    ' plain description.
                    If .SubConnection.Id > 0 Then
                        Return EngineBase.curcon.Item(mConnectionCurrentIndex).ProductDesc & " (" & .SubConnection.Code & ")"
                    Else
                        Return EngineBase.curcon.Item(mConnectionCurrentIndex).ProductDesc
                    End If
                End With
            End With
        End Get
    End Property


    ReadOnly Property ListEnabled() As Boolean
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Enabled
        End Get
    End Property

    ReadOnly Property ListIsSubConnection() As Boolean
        Get
            ' Same positive-Id rule as ListProductSubCode, returned as a Boolean.
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).SubConnection.Id > 0
        End Get
    End Property

    ReadOnly Property ListIsSubConnectionParent() As Boolean
        Get
            ' Reads the IsParent flag directly. It is independent of the Id test used by
            ' ListIsSubConnection.
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).SubConnection.IsParent
        End Get
    End Property

    ReadOnly Property ListVisible() As Boolean
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Visible
        End Get
    End Property

    ReadOnly Property ListAuthor() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Author
        End Get
    End Property

    ReadOnly Property ListVersion() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Version
        End Get
    End Property

    ReadOnly Property ListPlatforms() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Platforms
        End Get
    End Property

    ReadOnly Property ListMaxTreeLevel() As Short
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).MaxTreeLevel
        End Get
    End Property

    ReadOnly Property ListStatus() As csEngineConstants.LS_CONNECTION_STATUS
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Status
        End Get
    End Property

    ReadOnly Property ListEngine() As csEngineConstants.LS_CONNECTION
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Engine
        End Get
    End Property

    ReadOnly Property ListUserID() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).UserID
        End Get
    End Property


    ReadOnly Property ListPassword() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Password
        End Get
    End Property

    ''' <summary>
    ''' Cursor shared by every List* member and by the serial module helpers at the end of the
    ''' class. Zero means no current connection, which is what ListFind leaves when nothing is
    ''' found. Valid positions are 1..Count.
    ''' </summary>
    Private mConnectionCurrentIndex As Short
    ''' <summary>
    ''' Lets callers position the cursor directly. The value is stored without validation, so
    ''' ListEof is the way to test whether it points at a connection.
    ''' </summary>
    Public Property ListIndex() As Short

        Get
            Return mConnectionCurrentIndex
        End Get
        Set(ByVal Value As Short)
            mConnectionCurrentIndex = Value
        End Set
    End Property

    ReadOnly Property ListEngineName() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).EngineName
        End Get
    End Property


    ReadOnly Property ListConnectionString() As String
        Get
            ' Both connection string values come from the connection's db object; this one and
            ' ListConnectionStringDisplay read two separate fields.
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).db.ConnectionString
        End Get
    End Property

    ReadOnly Property ListConnectionStringDisplay() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).db.ConnectionDisplay
        End Get
    End Property

    ''' <summary>
    ''' Returns the data directory for the current connection (From the Data/Manager.Xml file)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>The default property is the Alchemy directory</remarks>
    ReadOnly Property ListConnectionDataDirectory() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).ConnectionDataDirectory
        End Get
    End Property


    ReadOnly Property ListUseAsPrimary() As Boolean
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).UseAsPrimary
        End Get
    End Property

    ''' <summary>
    ''' A serial Id of 0 makes ListModuleUserMax report 9999 and ListModuleAppExpiryDate report the
    ''' zero OLE date, whatever the module stores.
    ''' </summary>
    ReadOnly Property ListSerialId() As Integer
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Serial.Id
        End Get
    End Property

    ReadOnly Property ListDatabase() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Database
        End Get
    End Property

    ReadOnly Property ListQueryTimeOut() As Integer
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).QueryTimeOut
        End Get
    End Property


    ReadOnly Property ListDSN() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).DSN
        End Get
    End Property

    ReadOnly Property ListDemoMode() As Boolean
        Get
            ' The demo and access-denied answers are computed by EngineBase from the cursor
            ' position, not read from a stored field here.
            Return EngineBase.ConnectSerialListDemoMode(mConnectionCurrentIndex)
        End Get
    End Property

    ReadOnly Property ListAccessDenied() As Boolean
        Get
            Return EngineBase.ConnectSerialAccessDenied(mConnectionCurrentIndex)
        End Get
    End Property

    ReadOnly Property ListAccessDeniedToUser() As Boolean
        Get
            Return EngineBase.ConnectSerialListAccessDeniedToUser(mConnectionCurrentIndex)
        End Get
    End Property

    ReadOnly Property ListExpiresSoonDays() As Integer
        Get
            ' This is the connection-level value. Each module also has its own ExpiresSoonDays,
            ' read through ListModuleExpiresSoonDays.
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Serial.ExpiresSoonDays
        End Get
    End Property

    ReadOnly Property ListMergePresent() As Boolean
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).MergePresent
        End Get
    End Property

    ReadOnly Property ListIsExtensionFenteno() As Boolean
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Extension.Active
        End Get
    End Property

    ReadOnly Property ListExtensionMasterFenteno() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Extension.MasterFenteno
        End Get
    End Property

    ReadOnly Property ListExtensionDependences() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Extension.Dependences
        End Get
    End Property

    ''' <summary>
    ''' ListCompiled, ListCompiled2, ListCompiledMerge and ListCompiledMerge2 each read a separate
    ''' date field of the current connection.
    ''' </summary>
    ReadOnly Property ListCompiled() As Date
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Compiled
        End Get
    End Property

    ''' <summary>
    ''' The second date when the connection is complied and that alchemy has been brought up-to-date
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property ListCompiled2() As Date
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Compiled2

        End Get
    End Property

    ReadOnly Property ListCompiledMerge() As Date
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).CompiledMerge
        End Get
    End Property


    ReadOnly Property ListCompiledMerge2() As Date
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).CompiledMerge2

        End Get
    End Property
    ReadOnly Property ListSqlInitialisation() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).SQL.Initialisation
        End Get
    End Property

    ReadOnly Property ListSqlTerminate() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).SQL.Terminate
        End Get
    End Property

    ReadOnly Property ListSqlControlTags() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).SQL.ControlTags
        End Get
    End Property

    ReadOnly Property ListSqlUserLookup() As String
        Get
            ' The user-related SQL texts are passed through StripCRLF with True before being
            ' returned. The other SQL texts (Initialisation, Terminate, ControlTags, TableCheck)
            ' are returned exactly as stored.
            Return EngineBase.StripCRLF(EngineBase.curcon.Item(mConnectionCurrentIndex).SQL.UserLookup, True)
        End Get
    End Property

    ReadOnly Property ListSqlUserGroups() As String
        Get
            Return EngineBase.StripCRLF(EngineBase.curcon.Item(mConnectionCurrentIndex).SQL.UserGroups, True)
        End Get
    End Property

    ReadOnly Property ListSqlUserMappingValidate() As String
        Get
            Return EngineBase.StripCRLF(EngineBase.curcon.Item(mConnectionCurrentIndex).SQL.UserMappingValidate, True)
        End Get
    End Property

    ReadOnly Property ListSqlUserLogon() As String
        Get
            Return EngineBase.StripCRLF(EngineBase.curcon.Item(mConnectionCurrentIndex).SQL.UserLogon, True)
        End Get
    End Property

    ReadOnly Property ListSqlUserLogoff() As String
        Get
            Return EngineBase.StripCRLF(EngineBase.curcon.Item(mConnectionCurrentIndex).SQL.UserLogoff, True)
        End Get
    End Property

    ReadOnly Property ListSqlTableCheck() As String
        Get
            ' Returned raw, without the StripCRLF treatment applied to the user SQL properties
            ' above.
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).SQL.TableCheck
        End Get
    End Property

    ReadOnly Property ListInstallScript() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Scripting.InstallScript
        End Get
    End Property

    ReadOnly Property ListCodePathUpdate() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Scripting.CodePathUpdate
        End Get
    End Property

    ReadOnly Property ListQueryEditProcess() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Scripting.QueryEditProcess
        End Get
    End Property

    ReadOnly Property ListQueryEditPostProcess() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Scripting.QueryEditPostProcess
        End Get
    End Property

    ReadOnly Property ListBaseVersion() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).BaseVersion
        End Get
    End Property

    ReadOnly Property ListHelpFile() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).HelpFile
        End Get
    End Property

    ReadOnly Property ListFlags(ByVal FlagEnum As csEngineConstants.LS_CONNECTION_FLAGS) As Boolean
        Get
            ' FlagEnum indexes the connection's ProductFlags directly. ListModuleExpired reads
            ' flag 4 from the same array.
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).ProductFlags(FlagEnum)
        End Get
    End Property

    ReadOnly Property ListDirectory() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Directory
        End Get
    End Property

    ReadOnly Property ListDirectoryMerge() As String
        Get
            ' The merge directory is derived by AlchemyMergeDirectory from the current
            ' connection's Directory, not stored on the connection.
            Return EngineBase.AlchemyMergeDirectory(EngineBase.curcon.Item(mConnectionCurrentIndex).Directory)
        End Get
    End Property

    ReadOnly Property ListGraphicsIconFileName(Optional ByVal Index As Short = 1) As String
        Get
            ' Index defaults to 1, so calling without an argument gives the first icon file name.
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).GraphicsIconFileName(Index)
        End Get
    End Property


    ReadOnly Property ListGraphicsLogoFileName() As String
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).GraphicsLogoFileName
        End Get
    End Property

    ReadOnly Property ListConvertOEMtoANSI() As Boolean
        Get
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).ConvertOEMtoANSI
        End Get
    End Property


    ReadOnly Property ListModuleCount() As Short
        Get
            ' Module numbers accepted by the ListModule* members below run from 1 to this count.
            Return EngineBase.curcon.Item(mConnectionCurrentIndex).Serial.Modules.Count
        End Get
    End Property

    ReadOnly Property ListModuleDescription(ByVal no As Short) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Module numbers are 1-based. Zero or a number above Serial.Modules.Count logs
                    ' a warning and returns "??" as a visible placeholder.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleDescription", "Invalid No " & CStr(no)) : Return "??" : Exit Property

                    Return .Serial.Modules.Item(no).Description
                End With
            End With
        End Get
    End Property
    ReadOnly Property ListModuleId(ByVal no As Short) As Integer
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with 0 returned for an invalid module number.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleId", "Invalid No " & CStr(no)) : Return 0 : Exit Property

                    Return .Serial.Modules.Item(no).ModuleId
                End With
            End With
        End Get
    End Property
    ReadOnly Property ListModuleAccessDenied(ByVal no As Short) As Boolean
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check. An invalid number reports False (not denied).
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleAccessDenied", "Invalid No " & CStr(no)) : Return False : Exit Property

                    Return .Serial.Modules.Item(no).AccessDenied
                End With
            End With
        End Get
    End Property
    ReadOnly Property ListModuleExpired(ByVal no As Short) As Boolean
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with an invalid module number reporting False (not
                    ' expired).
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleExpired", "Invalid No " & CStr(no)) : Return False : Exit Property

                    ' When product flag 4 is set, expiry comes from the engine-wide custom
                    ' fenteno check rather than from this module's own Expired value. This
                    ' applies to every module number on the connection.
                    If EngineBase.curcon.Item(mConnectionCurrentIndex).ProductFlags(4) = True Then
                        Return EngineBase.ConnectionCustomAlrivikExpired
                    Else
                        Return .Serial.Modules.Item(no).Expired
                    End If
                End With
            End With
        End Get
    End Property
    ReadOnly Property ListModuleExpiresSoon(ByVal no As Short) As Boolean
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with False returned for an invalid module number.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleExpiresSoon", "Invalid No " & CStr(no)) : Return False : Exit Property

                    Return .Serial.Modules.Item(no).ExpiresSoon
                End With
            End With
        End Get
    End Property
    ReadOnly Property ListModuleExpiresSoonDays(ByVal no As Short) As Integer
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' An invalid module number returns -1, which a caller can tell apart from a
                    ' real day count of 0 or more.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleExpiresSoonDays", "Invalid No " & CStr(no)) : Return -1 : Exit Property

                    Return .Serial.Modules.Item(no).ExpiresSoonDays

                End With
            End With
        End Get
    End Property
    ReadOnly Property ListModuleControlTag(ByVal no As Short) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with "??" returned for an invalid module number.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleControlTag", "Invalid No " & CStr(no)) : Return "??" : Exit Property

                    Return .Serial.Modules.Item(no).ControlTag
                End With
            End With
        End Get
    End Property

    ''' <summary>
    ''' Both directions keep the warning period at 1 day or more. Anything below 1 is replaced by
    ''' 15.
    ''' </summary>
    Public Property ListModuleWarningNoOfDays(ByVal no As Short) As Integer
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' An invalid module number also returns the default of 15, so the getter never
                    ' returns a value under 1.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleWarningNoOfDays", "Invalid No " & CStr(no)) : Return 15 : Exit Property

                    ' xif picks 15 when the stored value is below 1. For example, a stored 0 reads
                    ' back as 15, and a stored 30 reads as 30. CInt is needed because Option
                    ' Strict is on.
                    Return CInt(EngineBase.xif(.Serial.Modules.Item(no).WarningNoOfDays < 1, 15, .Serial.Modules.Item(no).WarningNoOfDays))

                End With
            End With

        End Get
        Set(ByVal Value As Integer)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleWarningNoOfDays", "Invalid No " & CStr(no)) : Exit Property

                    ' The same rule on write: setting -3 or 0 stores 15, and setting 7 stores 7.
                    .Serial.Modules.Item(no).WarningNoOfDays = CInt(EngineBase.xif(Value < 1, 15, Value))

                End With
            End With
        End Set

    End Property


    Public Property ListModuleLicensee(ByVal no As Short) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with an empty string for an invalid number. The
                    ' setter below applies the same check and then writes nothing.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleLicensee", "Invalid No " & CStr(no)) : Return "" : Exit Property

                    Return .Serial.Modules.Item(no).Licensee
                End With
            End With
        End Get
        Set(ByVal Value As String)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' The setter only assigns the field in memory. ListModuleSerialSave is the
                    ' member here that passes the module on to the engine's save routine.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleLicensee", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).Licensee = Value
                End With
            End With
        End Set
    End Property

    Public Property ListModuleLicenseeNo(ByVal no As Short) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check in both directions. Reads give an empty string and
                    ' writes are skipped for an invalid number.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleLicenseeNo", "Invalid No " & CStr(no)) : Return "" : Exit Property

                    Return .Serial.Modules.Item(no).LicenseeNo
                End With
            End With
        End Get
        Set(ByVal Value As String)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleLicenseeNo", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).LicenseeNo = Value
                End With
            End With
        End Set
    End Property

    Public Property ListModuleBrandID(ByVal no As Short) As Integer
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check. An invalid number reads as 0, and a write to it is
                    ' ignored.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleBrandID", "Invalid No " & CStr(no)) : Return 0 : Exit Property

                    Return .Serial.Modules.Item(no).BrandID
                End With
            End With
        End Get
        Set(ByVal Value As Integer)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleBrandID", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).BrandID = Value
                End With
            End With
        End Set
    End Property

    Public Property ListModuleExpiryDate(ByVal no As Short) As Date
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' An invalid module number reads as an expiry date one year after the current
                    ' moment, not as an empty or minimum date.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleExpiryDate", "Invalid No " & CStr(no)) : Return DateAdd(DateInterval.Year, 1, Now) : Exit Property

                    Return .Serial.Modules.Item(no).ExpiryDate
                End With
            End With
        End Get
        Set(ByVal Value As Date)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' An invalid module number leaves every module's expiry date unchanged.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleExpiryDate", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).ExpiryDate = Value
                End With
            End With
        End Set
    End Property

    Public Property ListModuleSoftwareSupplier(ByVal no As Short) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with "??" returned for an invalid number.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleSoftwareSupplier", "Invalid No " & CStr(no)) : Return "??" : Exit Property

                    Return .Serial.Modules.Item(no).SoftwareSupplier
                End With
            End With
        End Get
        Set(ByVal Value As String)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleSoftwareSupplier", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).SoftwareSupplier = Value
                End With
            End With
        End Set
    End Property

    Public Property ListModuleAuthorProductRegistration(ByVal no As Short) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check in both directions, with an empty string for an
                    ' invalid number on read.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleAuthorProductRegistration", "Invalid No " & CStr(no)) : Return "" : Exit Property

                    Return .Serial.Modules.Item(no).AuthorProductRegistration
                End With
            End With
        End Get
        Set(ByVal Value As String)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleAuthorProductRegistration", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).AuthorProductRegistration = Value
                End With
            End With
        End Set
    End Property

    ReadOnly Property ListModuleUniqueProductScript(ByVal no As Short) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleUniqueProductScript", "Invalid No " & CStr(no)) : Return "" : Exit Property

                    ' The property name and the module field it reads (ProductIDScript) differ.
                    Return .Serial.Modules.Item(no).ProductIDScript
                End With
            End With
        End Get
    End Property

    Public Property ListModuleSubModuleEnabled(ByVal no As Short, ByVal SubModuleIndex As csEngineConstants.LS_SERIAL_SUBMODULE) As Boolean
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Two ranges are checked together. no must be within 1..Serial.Modules.Count,
                    ' and SubModuleIndex must be 1 up to
                    ' SERIAL_SUBMODULE_INDUSTRY_SECTOR_GROUPS_16. Either failing logs both values
                    ' and returns False.
                    If no = 0 Or no > .Serial.Modules.Count Or SubModuleIndex = 0 Or SubModuleIndex > csEngineConstants.LS_SERIAL_SUBMODULE.SERIAL_SUBMODULE_INDUSTRY_SECTOR_GROUPS_16 Then Call EngineBase.SystemWarning("oConnection.ListModuleSubModuleEnabled", "Invalid No " & CStr(no) & " SubModuleIndex=" & CStr(SubModuleIndex)) : Return False : Exit Property

                    Return .Serial.Modules.Item(no).SubModuleEnabled(SubModuleIndex)
                End With
            End With
        End Get
        Set(ByVal Value As Boolean)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' The setter rejects the same out-of-range combinations and then writes
                    ' nothing.
                    If no = 0 Or no > .Serial.Modules.Count Or SubModuleIndex = 0 Or SubModuleIndex > csEngineConstants.LS_SERIAL_SUBMODULE.SERIAL_SUBMODULE_INDUSTRY_SECTOR_GROUPS_16 Then Call EngineBase.SystemWarning("oConnection.ListModuleSubModuleEnabled", "Invalid No " & CStr(no) & " SubModuleIndex=" & CStr(SubModuleIndex)) : Exit Property

                    .Serial.Modules.Item(no).SubModuleEnabled(SubModuleIndex) = Value

                End With
            End With
        End Set

    End Property

    ReadOnly Property ListModuleAttributes(ByVal no As Short) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with an empty string for an invalid number.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleAttributes", "Invalid No " & CStr(no)) : Return "" : Exit Property

                    Return .Serial.Modules.Item(no).Attributes
                End With
            End With
        End Get
    End Property

    ReadOnly Property ListModuleMapsToApplication(ByVal no As Short) As csEngineConstants.LS_APPLICATION
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' An invalid module number reports IS_NONE, meaning the module maps to no
                    ' application.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleMapsToApplication", "Invalid No " & CStr(no)) : Return csEngineConstants.LS_APPLICATION.IS_NONE : Exit Property

                    Return .Serial.Modules.Item(no).MapsToApplication
                End With
            End With
        End Get
    End Property

    Public Property ListModuleUserConcurrentMode(ByVal no As Short) As Boolean
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check in both directions. An invalid number reads False,
                    ' and a write to it is ignored.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleUserConcurrentMode", "Invalid No " & CStr(no)) : Return False : Exit Property

                    Return .Serial.Modules.Item(no).UserConcurrentMode
                End With
            End With

        End Get
        Set(ByVal Value As Boolean)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleUserConcurrentMode", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).UserConcurrentMode = Value
                End With
            End With
        End Set

    End Property
    ReadOnly Property ListModuleUserAllocSuppress(ByVal no As Short) As Boolean
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with False for an invalid number.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleUserAllocSuppress", "Invalid No " & CStr(no)) : Return False : Exit Property

                    Return .Serial.Modules.Item(no).UserAllocSuppress
                End With
            End With
        End Get
    End Property
    ReadOnly Property ListModuleUserAllocUnlimited(ByVal no As Short) As Boolean
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with False for an invalid number.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleUserAllocUnlimited", "Invalid No " & CStr(no)) : Return False : Exit Property

                    Return .Serial.Modules.Item(no).UserAllocUnlimited
                End With
            End With
        End Get
    End Property
    ''' <summary>
    ''' The limit is kept per module and per application.
    ''' </summary>
    Public Property ListModuleUserMax(ByVal no As Short, ByVal Application As csEngineConstants.LS_APPLICATION) As Integer
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleUserMax", "Invalid No " & CStr(no)) : Return 0 : Exit Property

                    ' A connection whose serial Id is 0 reports 9999 users for every module and
                    ' application. The setter below still stores the given Value, but the getter
                    ' keeps reporting 9999 while the Id stays 0.
                    If EngineBase.curcon.Item(mConnectionCurrentIndex).Serial.Id = 0 Then
                        Return 9999
                    Else
                        Return .Serial.Modules.Item(no).UserMax(Application)
                    End If
                End With
            End With
        End Get
        Set(ByVal Value As Integer)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleUserMax", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).UserMax(Application) = Value
                End With
            End With
        End Set
    End Property
    Public Property ListModuleAppExpiryDate(ByVal no As Short, ByVal Application As csEngineConstants.LS_APPLICATION) As Date
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' An invalid module number and a serial Id of 0 both return the zero OLE
                    ' Automation date, so callers cannot tell these two cases apart from the value
                    ' alone.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleAppExpiryDate", "Invalid No " & CStr(no)) : Return Date.FromOADate(0) : Exit Property

                    If EngineBase.curcon.Item(mConnectionCurrentIndex).Serial.Id = 0 Then
                        Return Date.FromOADate(0)
                    Else
                        Return .Serial.Modules.Item(no).AppExpiryDate(Application)
                    End If
                End With
            End With
        End Get
        Set(ByVal Value As Date)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleAppExpiryDate", "Invalid No " & CStr(no)) : Exit Property

                    ' Formatting to "yyyy-MM-dd" and converting back drops the time of day. For
                    ' example, a Value at 14:30 is stored as midnight of the same day.
                    .Serial.Modules.Item(no).AppExpiryDate(Application) = CDate(Format(Value, "yyyy-MM-dd"))
                End With
            End With
        End Set
    End Property
    ReadOnly Property ListModuleUserCurrent(ByVal no As Short, ByVal Application As csEngineConstants.LS_APPLICATION) As Integer
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Read-only: the current user count is kept per application and is only
                    ' reported here.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleUserCurrent", "Invalid No " & CStr(no)) : Return 0 : Exit Property

                    Return .Serial.Modules.Item(no).UserCurrent(Application)
                End With
            End With
        End Get
    End Property
    Public Property ListModuleSerialKey(ByVal no As Short) As String
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check, with "??" returned for an invalid number.
                    ' PrimaryModuleDemoMode treats an empty stored key as demo mode.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleSerialKey", "Invalid No " & CStr(no)) : Return "??" : Exit Property

                    Return .Serial.Modules.Item(no).SerialKey
                End With
            End With
        End Get
        Set(ByVal Value As String)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleSerialKey", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).SerialKey = Value
                End With
            End With
        End Set
    End Property

    Public Property ListModuleSerialKeyIsInvalid(ByVal no As Short) As Boolean
        Get
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    ' Same module range check in both directions. The flag is read from and
                    ' written to the module's SerialKeyInvalid field.
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleSerialKeyIsInvalid", "Invalid No " & CStr(no)) : Return False : Exit Property

                    Return .Serial.Modules.Item(no).SerialKeyInvalid
                End With
            End With
        End Get
        Set(ByVal Value As Boolean)
            With EngineBase
                With .curcon.Item(mConnectionCurrentIndex)
                    If no = 0 Or no > .Serial.Modules.Count Then Call EngineBase.SystemWarning("oConnection.ListModuleSerialKeyIsInvalid", "Invalid No " & CStr(no)) : Exit Property

                    .Serial.Modules.Item(no).SerialKeyInvalid = Value

                End With
            End With
        End Set

    End Property

    ''' <summary>
    ''' Single snapshot slot used by ListModuleSerialSettings. It holds one module record at a time,
    ''' so a second capture overwrites the first. A restore must use the same cursor position and
    ''' module number as the capture.
    ''' </summary>
    Private _ListModuleSerial_Preserve_Details As csEngineBaseGlobals.RENVEREX_CONNECTION_MANAGER_ITEM_SERIAL_MODULES_ITEM_STRUCT

    ''' <summary>
    ''' Connection Function: uses the Index parameter
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <param name="SQLtext"></param>
    ''' <param name="PutQuotesAroundIt"></param>
    ''' <returns></returns>
    Public Function Quote(ByRef Index As Short, ByRef SQLtext As String, Optional ByRef PutQuotesAroundIt As Boolean = False) As String
        ' PutQuotesAroundIt only wraps the text returned by Sc for this Index in single quotes.
        ' For example, a result abc becomes 'abc'. Without the flag, Sc's result is returned
        ' unchanged.
        If PutQuotesAroundIt Then
            Return "'" & EngineBase.Sc(Index, SQLtext) & "'"
        End If
        Return EngineBase.Sc(Index, SQLtext)
    End Function

    ''' <summary>
    ''' Connection Function
    ''' </summary>
    ''' <param name="ErrNumber"></param>
    ''' <param name="ErrorMessage"></param>
    ''' <param name="CritialSQL"></param>
    ''' <param name="SQLcmd"></param>
    ''' <param name="CommitRequired"></param>
    ''' <returns></returns>
    Public Function SqlConnectionFailureCheck(ByVal ErrNumber As Integer, ByVal ErrorMessage As String, ByVal CritialSQL As Boolean, ByVal SQLcmd As String, Optional ByRef CommitRequired As Boolean = False) As Boolean
        ' Forwards the error number, message, critical flag and SQL text to ConnectionFailureCheck
        ' and returns its answer.
        Return EngineBase.ConnectionFailureCheck(ErrNumber, ErrorMessage, CritialSQL, SQLcmd)
    End Function


    ''' <summary>
    ''' MyDataReader is filled by ConnectOpenIDataReader. On an invalid Index the SQL text is logged
    ''' as a warning and the reader argument is left as it was.
    ''' </summary>
    Public Sub OpenIDataReader(ByVal Index As Short, ByRef MyDataReader As System.Data.IDataReader, ByRef SQLcmd As String, Optional ByRef CommitRequired As Boolean = False)

        ' SQLcmd: the SQL statement for reading the recordset


        If EngineBase.ConnectIndexErrorCheck(Index, "oConnection.OpenOpenIDataReader") Then Call EngineBase.SystemWarning("oConnection.OpenOpenIDataReader", SQLcmd) : Exit Sub

        EngineBase.ConnectOpenIDataReader(Index, MyDataReader, SQLcmd)

    End Sub

    Public Sub OpenIDataReaderPrimary(ByRef MyDataReader As IDataReader, ByRef SQLcmd As String)
        ' Uses the primary connection's index with no range check, unlike OpenIDataReader.
        EngineBase.ConnectOpenIDataReader(EngineBase.curcon.PrimaryIndex, MyDataReader, SQLcmd)
    End Sub

    Public Sub OpenIDataReaderWithConObject(ByRef MyConnectionObject As IDbConnection, ByRef MyDataReader As System.Data.IDataReader, ByRef SQLcmd As String)
        ' Runs on a caller-supplied connection object, so no index lookup or check is involved.
        EngineBase.ConnectOpenIDataReaderWithConObject(MyConnectionObject, MyDataReader, SQLcmd)

    End Sub


    Public Function ConnectionObject(ByVal Index As Short) As csCompatibleComAdoDbConnection
        ' Builds a new wrapper around a fresh details object from GetConnectionDetails, so each
        ' call produces a separate instance.
        Return New csCompatibleComAdoDbConnection(GetConnectionDetails(Index))
    End Function

    Public Function IDbConnectionObject(ByVal Index As Short) As IDbConnection
        With EngineBase
            With .curcon.Item(Index)
                ' Returns the db object's connection for Index directly. There is no range check,
                ' so Index must be within 1..Count.
                Return .db.IdbConnection
            End With
        End With
    End Function

    Public Function IDbCommandObject(ByVal Index As Short) As IDbCommand
        With EngineBase
            With .curcon.Item(Index)
                ' Like IDbConnectionObject, this returns the command object held by the connection
                ' at Index, with no range check.
                Return .db.IdbCommand
            End With
        End With
    End Function

    Public Sub TableSchemaFilter(ByVal SQLcmd As String)
        ' Forwards the SQL text to sql_TableSchemaResolve. Nothing is returned to the caller.
        EngineBase.sql_TableSchemaResolve(SQLcmd)
    End Sub

    ''' <summary>
    ''' Executes the transaction on the parsed connection
    ''' </summary>
    ''' <param name="SQLcmd">SQL Command</param>
    ''' <param name="CommitRequired">True if the transaction requires a commit (automatically made after</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecutePrimary(ByVal SQLcmd As String, Optional ByRef CommitRequired As Boolean = False) As Integer
        ' The primary connection is chosen inside EngineBase. CommitRequired is passed ByRef so
        ' the engine's value reaches the caller.
        Return EngineBase.ConnectExecuteIDbCommandPrimary(SQLcmd, CommitRequired)
    End Function

    ''' <summary>
    ''' </summary>
    ''' <param name="Index">Index of the Connection Datas</param>
    ''' <param name="SQLcmd">SQL Command</param>
    ''' <param name="CommitRequired">True if the transaction requires a commit (automatically made after</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Execute(ByVal Index As Short, ByRef SQLcmd As String, Optional ByRef CommitRequired As Boolean = False) As Integer
        ' On an invalid Index the SQL is logged and the function ends without a Return, so it
        ' yields the Integer default of 0.
        If EngineBase.ConnectIndexErrorCheck(Index, "oConnection.Execute") Then
            EngineBase.SystemWarning("oConnection.Execute", SQLcmd)
        Else
            ' Plain Execute always passes False for ExecuteStoredProcedure, and ExecuteIDbCommand
            ' exposes that choice to callers.
            Return EngineBase.ConnectExecuteIDbCommand(Index, SQLcmd, CommitRequired, False)
        End If

    End Function

    ''' <summary>
    ''' </summary>
    ''' <param name="Index">Index of the Connection Datas</param>
    ''' <param name="SQLcmd">SQL Command</param>
    ''' <param name="CommitRequired">True to flag that a commit is required (commit is automatically made)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecuteIDbCommand(ByVal Index As Short, ByRef SQLcmd As String, Optional ByVal CommitRequired As Boolean = False, Optional ByVal ExecuteStoredProcedure As Boolean = False) As Integer
        ' Same invalid-Index behaviour as Execute: the SQL is logged as a warning and the result
        ' is 0.
        If EngineBase.ConnectIndexErrorCheck(Index, "oConnection.ExecuteIDbCommand") Then
            EngineBase.SystemWarning("oConnection.ExecuteIDbCommand", SQLcmd)
        Else
            Return EngineBase.ConnectExecuteIDbCommand(Index, SQLcmd, CommitRequired, ExecuteStoredProcedure)
        End If

    End Function

    ''' <summary>
    ''' </summary>
    ''' <param name="CommandObject"></param>
    ''' <param name="SQLcmd">SQL Command</param>
    ''' <param name="CommitRequired">True to flag that a commit is required (commit is automatically made)</param>
    ''' <returns></returns>
    ''' <remarks>Use ConnectExecuteIDbCommandWithObject in replacement if required to set the CommandObject parameter as a string</remarks>
    Public Function ExecuteIDbCommandWithObject(ByRef CommandObject As Object, ByRef SQLcmd As String, Optional ByVal CommitRequired As Boolean = False) As Integer
        ' CType throws an InvalidCastException if CommandObject does not implement IDbCommand.
        Dim cmd As IDbCommand = CType(CommandObject, IDbCommand)

        ExecuteIDbCommandWithObject = EngineBase.ConnectExecuteIDbCommandWithObject(cmd, SQLcmd, CommitRequired)
        ' The command reference held after execution is written back through the ByRef
        ' CommandObject parameter.
        CommandObject = cmd
    End Function

    Public Function Filter(ByVal Index As Short, ByRef SQLcmd As String) As String
        ' Index is forwarded as sql_Filter's second argument, after the SQL text.
        Return EngineBase.sql_Filter(SQLcmd, Index)

    End Function

    ''' <summary>
    ''' On an invalid Index the result is the current date as "yyyyMMdd", not a conversion of Value.
    ''' Otherwise sql_Date produces the form for that connection type.
    ''' </summary>
    Public Function ConvDate(ByVal Index As Short, ByRef Value As Date) As String
        ' Convert a date value into a connection type sql specific date

        If EngineBase.ConnectIndexErrorCheck(Index, "oConnection.ConvDate") Then Return Format(Now, "yyyyMMdd") : Exit Function

        Return EngineBase.sql_Date(Index, Value)

    End Function

    ''' <summary>
    ''' Checks the primary index first. If it is invalid, the same "yyyyMMdd" current-date fallback
    ''' as ConvDate is used.
    ''' </summary>
    Public Function ConvDatePrimary(ByRef Value As Date) As String
        ' Convert a date value into a connection type sql specific date
        If EngineBase.ConnectIndexErrorCheck(EngineBase.curcon.PrimaryIndex, "oConnection.ConvDatePrimary") Then Return Format(Now, "yyyyMMdd") : Exit Function

        Return EngineBase.sql_DatePrimary(Value)

    End Function

    Public Function ProductIsValid(ByVal ProductCode As String) As Boolean

        ' The check is made entirely by ConnectProductIsValid on the given code.
        Return EngineBase.ConnectProductIsValid(ProductCode)

    End Function

    ''' <summary>
    ''' Function returns Connection Manager's Engine type.  Use EngineBase.xif(EngineBase.ConnectGetEngine(IndexErrorCheck) = csEngineConstants.LS_CONNECTION.CN_SQL, x, y)
    ''' </summary>
    ''' <param name="Index">Index of the connection based on the list of the connection</param>
    ''' <returns>Engine type of the current Engine</returns>
    ''' <remarks></remarks>
    Public Function GetEngine(ByVal Index As Short) As csEngineConstants.LS_CONNECTION

        ' There is no range check here, so Index must be within 1..Count.
        Return EngineBase.curcon.Item(Index).Engine

    End Function
    Public Function GetConnectionDetails(ByVal Index As Short) As csConnectionDetails

        ' A new details object receives a copy of the connection's db settings through Clone, and
        ' Clone's second argument is passed as True.
        Dim oDetails As New csConnectionDetails

        oDetails.Clone(EngineBase.curcon.Item(Index).db, True)

        Return oDetails

    End Function
    Public Function GetEnginePrimary() As csEngineConstants.LS_CONNECTION
        ' Delegates to ConnectGetEnginePrimary instead of reading curcon directly.
        Return EngineBase.ConnectGetEnginePrimary()
    End Function

    Public Function GetIsEnabled(ByVal Index As Short) As Boolean

        ' An invalid Index logs a warning, and Exit Function returns the Boolean default False.
        If Index < 1 Or Index > EngineBase.curcon.Count Then Call EngineBase.SystemWarning("oConnection.GetIsEnabled", "Invalid Index =" & CStr(Index)) : Exit Function

        Return EngineBase.curcon.Item(Index).Enabled

    End Function

    Public Function GetIsVisible(ByVal Index As Short) As Boolean

        ' Same check as GetIsEnabled, with an invalid Index reporting False.
        If Index < 1 Or Index > EngineBase.curcon.Count Then Call EngineBase.SystemWarning("oConnection.GetIsVisible", "Invalid Index =" & CStr(Index)) : Exit Function

        Return EngineBase.curcon.Item(Index).Visible

    End Function


    Public Sub GetPlugInObject(ByVal Index As Short, ByRef Value As Object)

        ' An invalid Index logs a warning and leaves Value as the caller passed it.
        If Index < 1 Or Index > EngineBase.curcon.Count Then Call EngineBase.SystemWarning("oConnection.GetPlugInObject", "Invalid Index =" & CStr(Index)) : Exit Sub

        Value = EngineBase.curcon.Item(Index).PlugInObject

    End Sub

    Public Function GetIndexPrimary() As Short
        ' Reads the primary position from the collection. GetIndexByProduct also falls back to
        ' this value.
        Return EngineBase.curcon.PrimaryIndex
    End Function

    ''' <summary>
    ''' Comparisons ignore case. The cursor is not moved, and 0 is returned when nothing matches.
    ''' </summary>
    Public Function GetIndex(ByVal ProductCode As String) As Short
        ' Find the index of the connection manager for a particular fenteno code
        Dim ProductCodeMasterOnly As String
        Dim pc As Short    'Used for Sub Connection selector
        Dim i As Short
        Dim icolon As Integer

        ' Nothing for a Short is 0, which is the not-found result.
        GetIndex = Nothing

        pc = 0

        ' A colon marks a "Product:Sub" request, which gets an exact composite match first and a
        ' master fallback second.
        icolon = InStr(ProductCode, ":")
        If icolon <> 0 Then
            For i = 1 To EngineBase.curcon.Count
                ' The first pass compares the full composite code. For example, "abc:x" matches
                ' the connection with product "ABC" and sub code "X".
                If UCase(EngineBase.curcon.Item(i).ProductCode & ":" & EngineBase.curcon.Item(i).SubConnection.Code) = UCase(ProductCode) Then Return i

            Next
            ' The fallback keeps only the text before the first colon. With "ABC:Y" and no sub
            ' code Y, the first connection whose product code is "ABC" is chosen.
            ProductCodeMasterOnly = Left(ProductCode, icolon - 1)
            For i = 1 To EngineBase.curcon.Count
                If UCase(EngineBase.curcon.Item(i).ProductCode) = UCase(ProductCodeMasterOnly) Then pc = i : GoTo Fin

            Next

        Else
            For i = 1 To EngineBase.curcon.Count

                ' Without a colon only the master product code is compared, so the first
                ' connection with that code wins even if it has a sub-connection.
                If UCase(EngineBase.curcon.Item(i).ProductCode) = UCase(ProductCode) Then Return i

            Next

            Return Nothing

        End If

' Reached after a master fallback match (pc holds its position) or after both composite passes
' fail (pc is still 0).
Fin:
        Return pc

    End Function


    ''' <summary>
    ''' Uses the same matching order as GetIndex, but on success it also moves the cursor to the
    ''' match. Failure never returns 0: the primary index is returned instead and the cursor is left
    ''' where it was.
    ''' </summary>
    Public Function GetIndexByProduct(ByVal ProductCode As String) As Short

        Dim icolon As Integer

        ' A blank or all-space code is reported through SystemError, not SystemWarning, and
        ' resolves to the primary connection.
        If Trim(ProductCode) = "" Then Call EngineBase.SystemError("oConnection.GetIndexByProduct", "product code is blank") : Return EngineBase.curcon.PrimaryIndex

        icolon = InStr(ProductCode, ":")
        If icolon <> 0 Then

            For i As Short = 1 To EngineBase.curcon.Count
                ' The composite match is tried first. For example, "ABC:X" selects the connection
                ' with product ABC and sub code X.
                If UCase(EngineBase.curcon.Item(i).ProductCode & ":" & EngineBase.curcon.Item(i).SubConnection.Code) = UCase(ProductCode) Then mConnectionCurrentIndex = i : Return i

            Next


            Dim ProductCodeMasterOnly As String

            ProductCodeMasterOnly = Left(ProductCode, icolon - 1)

            For i As Short = 1 To EngineBase.curcon.Count
                ' If no composite match exists, the first connection whose master code equals the
                ' text before the colon is chosen.
                If UCase(EngineBase.curcon.Item(i).ProductCode) = UCase(ProductCodeMasterOnly) Then mConnectionCurrentIndex = i : Return i

            Next

        Else

            For i As Short = 1 To EngineBase.curcon.Count

                If UCase(EngineBase.curcon.Item(i).ProductCode) = UCase(ProductCode) Then mConnectionCurrentIndex = i : Return i

            Next

        End If

        ' Logged as an ERROR message, and the primary index is returned so callers still get a
        ' usable connection.
        EngineBase.LogMessage("ERROR", "oConnection.GetIndexByProduct ProductCode not found " & ProductCode)

        Return EngineBase.curcon.PrimaryIndex

    End Function

    Public Function TableExistsCheck(ByRef Index As Short, ByRef TableName As String) As Boolean

        ' An invalid Index makes this report True, as if the table existed, without querying
        ' anything.
        If EngineBase.ConnectIndexErrorCheck(Index, "oConnection.TableExistsCheck " & TableName) Then Return True

        Return EngineBase.InstallDoesTableExist(Index, TableName)

    End Function

    'This function returns true if module is expired AND the software house uses demo mode 
    ' ONLY For the primary connection
    Public Function PrimaryModuleDemoMode(ByRef ModuleId As csEngineConstants.LS_SERIAL_SUBMODULE) As Boolean
        ' rtn starts as False. It stays False when no primary connection has a module with this
        ' ModuleId, so that case reports False.
        Dim i As Short
        Dim p As Short    'Module pointer
        Dim rtn As Boolean

        PrimaryModuleDemoMode = False

        ' Find the primary connection
        For i = 1 To EngineBase.curcon.Count

            With EngineBase.curcon.Item(i)

                ' Every connection flagged UseAsPrimary is searched in order. The first matching
                ' module found on any of them decides the answer.
                If .UseAsPrimary Then

                    ' Find the module
                    For p = 1 To .Serial.Modules.Count

                        If .Serial.Modules.Item(p).ModuleId = ModuleId Then
                            ' An empty serial key counts as demo mode. Otherwise the module's own
                            ' Expired value is the answer.
                            If .Serial.Modules.Item(p).SerialKey = "" Then
                                rtn = True
                            Else
                                rtn = .Serial.Modules.Item(p).Expired
                            End If
                            Return rtn
                        End If

                    Next

                End If

            End With

        Next

        PrimaryModuleDemoMode = rtn

    End Function


    ''' <summary>
    ''' Return index to the Connection Manager Product.  If SearchByIndex = 0 (default argument) then search via ProductCode.  NOTE: Do not specify SearchTypeID AND SearchByIndex
    ''' </summary>
    ''' <param name="ProductCode">Can be ByRef</param>
    ''' <param name="SearchByIndex">Can be ByRef and ByVal</param>
    ''' <returns>Returns False if Found, True if Failed.</returns>
    ''' <remarks></remarks>
    Public Function ListFind(ByRef ProductCode As String, Optional ByRef SearchByIndex As Short = Nothing) As Boolean
        Dim CheckProduct As String
        Dim i As Short

        mConnectionCurrentIndex = Nothing

        ' A nonzero SearchByIndex takes priority and ProductCode is ignored. Above Count, a
        ' warning is logged and the cursor stays at 0, so True is returned.
        If SearchByIndex <> Nothing Then
            If SearchByIndex > EngineBase.curcon.Count Then
                Call EngineBase.SystemWarning("oConnection.ListFind", "SearchByIndex > EngineBase.curcon.Count " & CStr(SearchByIndex))
            Else
                mConnectionCurrentIndex = SearchByIndex
            End If
        Else

            CheckProduct = Trim(ProductCode)

            ' A blank code or "<ALL>" positions at 1 for iteration: call ListFind, then read List*
            ' while ListEof is False, calling ListMoveNext each time.
            If CheckProduct = "" OrElse CheckProduct = "<ALL>" Then
                mConnectionCurrentIndex = 1
            Else
                For i = 1 To EngineBase.curcon.Count

                    ' Either the plain product code or the "Product:Sub" composite may match,
                    ' ignoring case, and the first match stops the loop. There is no master-only
                    ' fallback like the one in GetIndex.
                    If EngineBase.curcon.Item(i).ProductCode.ToUpper = ProductCode.ToUpper Or UCase(EngineBase.curcon.Item(i).ProductCode & ":" & EngineBase.curcon.Item(i).SubConnection.Code) = ProductCode.ToUpper Then mConnectionCurrentIndex = i : Exit For

                Next
            End If

        End If

        ListFind = (mConnectionCurrentIndex = 0)
    End Function

    Public Function ListEof() As Boolean

        ' True when the cursor is outside 1..Count. For example, with 3 connections, moving past
        ' position 3 to 4 makes this True.
        ListEof = (mConnectionCurrentIndex < 1 Or mConnectionCurrentIndex > EngineBase.curcon.Count)

    End Function

    Public Sub ListMoveNext()

        ' The position is not capped, so a loop must test ListEof before reading List* members.
        mConnectionCurrentIndex = mConnectionCurrentIndex + 1S

    End Sub

    Public Sub ListPlugInObject(ByRef Value As Object)
        ' Reads at the cursor position, while GetPlugInObject uses an explicit Index with a range
        ' check.
        Value = EngineBase.curcon.Item(mConnectionCurrentIndex).PlugInObject
    End Sub

    Public Function ListModuleSerialKeyCal(ByRef OpenGate As String, ByRef no As Short) As String
        'Generate the new serial number

        If OpenGate = EngineBase.SecretOpenGateLevel1 Or OpenGate = EngineBase.SecretOpenGateLevel2 Then
            ' A key is generated for module no of the cursor's connection only when OpenGate
            ' equals one of the engine's two gate values. Any other value gives the literal
            ' "<INVALID>".
            Return EngineBase.SerialModuleGenerateKey(mConnectionCurrentIndex, no)
        Else
            Return "<INVALID>"
        End If

    End Function


    Public Function ListModuleSerialSave(ByRef no As Short) As Boolean

        ' Passes the cursor position and module number to SerialModuleDetailsSave and returns its
        ' result. This is how in-memory module edits made through the ListModule* setters are
        ' handed on.
        ListModuleSerialSave = EngineBase.SerialModuleDetailsSave(mConnectionCurrentIndex, no)

    End Function

    ''' <summary>
    ''' Backup restore point for a revert to the SerialModuleDetailsSave Function. NOTE: Engine ALWAYS does the save.
    ''' </summary>
    ''' <param name="no"></param>
    ''' <param name="RestoreState"></param>
    ''' <remarks>If RestoreStates = True then copy _preserve_data_entry over, otherwise capture pertinent data</remarks>
    Public Sub ListModuleSerialSettings(ByVal no As Short, ByVal RestoreState As Boolean)
        ' RestoreState True copies the snapshot back over module no, undoing setter changes made
        ' since the capture. RestoreState False captures module no into the single snapshot slot.
        If RestoreState Then
            EngineBase.curcon.Item(mConnectionCurrentIndex).Serial.Modules.Item(no) = _ListModuleSerial_Preserve_Details
        Else
            _ListModuleSerial_Preserve_Details = EngineBase.curcon.Item(mConnectionCurrentIndex).Serial.Modules.Item(no)
        End If
    End Sub

    ''' <summary>
    ''' Saves the allocated users to memory for a given serial module (index) and application type
    ''' </summary>
    ''' <param name="no">Index of serial module by Index NOT ModuleId</param>
    ''' <param name="AppID">Current application selected</param>
    ''' <param name="UserList">List of current users already allocated</param>
    ''' <param name="UserCount">Number of users already allocated</param>
    ''' <remarks></remarks>
    Public Sub ListModuleSerialUsersAllocatedSave(ByRef no As Short, ByRef AppID As csEngineConstants.LS_APPLICATION, ByRef UserList() As String, ByRef UserCount As Integer)
        ' Uses the cursor position as the connection, so ListFind or ListIndex must select the
        ' connection first.
        EngineBase.SerialModuleUserAllocationSave(mConnectionCurrentIndex, no, AppID, UserList, UserCount)
    End Sub

    ''' <summary>
    ''' Selects the allocated users to memory for a given serial module (index) and application type
    ''' </summary>
    ''' <param name="no">Index of serial module by Index NOT ModuleId</param>
    ''' <param name="AppID">Current application selected</param>
    ''' <param name="UserList">List of current users already allocated</param>
    ''' <param name="UserCount">Number of users already allocated</param>
    ''' <remarks></remarks>
    Public Sub ListModuleSerialUsersAllocatedLoad(ByRef no As Short, ByRef AppID As csEngineConstants.LS_APPLICATION, ByRef UserList() As String, ByRef UserCount As Integer)
        ' UserList and UserCount are ByRef so the engine can fill them for the cursor's connection
        ' and module no.
        EngineBase.SerialModuleUserAllocationLoad(mConnectionCurrentIndex, no, AppID, UserList, UserCount)
    End Sub

    ''' <summary>
    ''' Automatically reduces the numbers of users from the allocation list when the maximum allowed number of users is reduced (assumes that the save has already been done)
    ''' </summary>
    ''' <param name="no"></param>
    ''' <param name="AppID"></param>
    ''' <param name="NewMaxUserCount"></param>
    ''' <remarks></remarks>
    Public Sub ListModuleSerialUsersAllocatedAdjust(ByRef no As Short, ByRef AppID As csEngineConstants.LS_APPLICATION, ByRef NewMaxUserCount As Integer)
        ' Works on the cursor's connection, like the other allocation helpers, with
        ' NewMaxUserCount passed through to the engine.
        EngineBase.SerialModuleUserAllocationAdjust(mConnectionCurrentIndex, no, AppID, NewMaxUserCount)

    End Sub

End Class
