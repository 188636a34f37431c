Option Explicit On

''' <summary>
''' Product selection lives in AlchemyBase.gProductCurrent and the shared curAlchemyDef, so
''' every instance sees the same current product. Only the walk state below is per instance.
''' </summary>
Public Class csAlchemyProduct
    Dim AlchemyBase As csAlchemyBase

    ''' <summary>
    ''' This must run before any other member. Until then AlchemyBase is Nothing and every call
    ''' through it throws.
    ''' </summary>
    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        AlchemyBase = pAlchemyBase
    End Sub

    ''' <summary>
    ''' A value of 0 means no "&lt;ALL&gt;" walk; from 1 up it is the 1-based position in
    ''' curAlchemyDef.Product.
    ''' </summary>
    Private mProductListIndex As Short    'Index into ProductList
    Private mProductListAll As Boolean    'Find <ALL> in progress.

    Public Property Code() As String
        Get
            'Returns the short code (can never be blank) of the current OR any product if ProductCode is a memeber of objPans
            Return AlchemyBase.AlchemyProductCode()
        End Get
        Set(ByVal Codes As String)
            ' AlchemyProductFind returns True when the code is not found, so the warning fires
            ' on failure. The current product is then whatever the find left it as.
            If AlchemyBase.AlchemyProductFind(Codes) Then AlchemyBase.Engine.Debug.WarningWindow("oAlchemyProduct.Code Set", "Code does not exist '" & Codes & "'")
        End Set
    End Property


    ReadOnly Property CodeBase() As String
        Get
            'Returns the base short code (can never be blank) of the current OR any product if ProductCode is a memeber of objPans
            Return AlchemyBase.AlchemyProductCodeBase()
        End Get
    End Property


    ReadOnly Property Description() As String
        Get
            'Returns the short code description  of the current OR any product if ProductCode is a memeber of objPans
            Return AlchemyBase.AlchemyProductDescription()
        End Get
    End Property

    ReadOnly Property ToolTip() As String
        Get
            Return AlchemyBase.AlchemyProductToolTip
        End Get
    End Property

    ReadOnly Property SubCode() As String
        Get
            'Returns the unique key that is made up of Code and MRMN.
            If AlchemyBase.AlchemyProductCodeIndexCheck("oAlchemyProduct.SubCode") Then Return ""
            ' This is guarded like the other per-product reads. With no valid current product
            ' it returns "" instead of indexing Product().
            Return curAlchemyDef.Product(AlchemyBase.gProductCurrent).SubCode
        End Get
    End Property

    ''' <summary>
    ''' Returns the same value as CodeBase.
    ''' </summary>
    ReadOnly Property FentenoCode() As String
        Get
            'Returns the unique section name as used in ARM5.DAT. MR allows this to be different to OEM Product Code.
            Return AlchemyBase.AlchemyProductCodeBase()
        End Get
    End Property

    ReadOnly Property IsSet() As Boolean
        Get
            'Returns true if set and a valid alchemy database
            Return AlchemyBase.AlchemyProductIsSet()
        End Get
    End Property


    ReadOnly Property IsEnabled() As Boolean
        Get
            If AlchemyBase.AlchemyProductCodeIndexCheck("oAlchemyProduct.IsEnabled") Then Return False
            Return curAlchemyDef.Product(AlchemyBase.gProductCurrent).Enabled
        End Get
    End Property

    ReadOnly Property IsDemoMode() As Boolean
        Get
            'Returns true if Lite Version.
            Return AlchemyBase.AlchemyProductIsDemoMode()
        End Get
    End Property

    ReadOnly Property IsTerminated() As Boolean
        Get
            'If true all access to this product has to be terminated as soon as posible.
            If AlchemyBase.AlchemyProductCodeIndexCheck() Then Return False
            Return curAlchemyDef.Product(AlchemyBase.gProductCurrent).ForceTermination
        End Get
    End Property

    ReadOnly Property IsTerminatedMessage() As String
        Get
            'If true all access to this product has to be terminated as soon as posible.
            If AlchemyBase.AlchemyProductCodeIndexCheck() Then Return ""
            Return curAlchemyDef.Product(AlchemyBase.gProductCurrent).ForceTerminationMessage
        End Get
    End Property

    ReadOnly Property IsMultipleConnection() As Boolean
        Get
            'Returns true if multiple connection and needs extended connection object information.
            If AlchemyBase.AlchemyProductCodeIndexCheck() Then Return False
            ' A product counts as a multiple connection when it has at least one
            ' sub-connection.
            Return (curAlchemyDef.Product(AlchemyBase.gProductCurrent).Connection.SubConnections.Count > 0)
        End Get
    End Property


    ReadOnly Property SupportsReportWizard() As Boolean
        Get
            If AlchemyBase.AlchemyProductCodeIndexCheck("oAlchemyProduct.SupportsReportWizard") Then Return False
            Return curAlchemyDef.Product(AlchemyBase.gProductCurrent).Connection.ReportWizard
        End Get
    End Property

    ReadOnly Property LogicSegmentSupported() As Boolean
        Get
            Return AlchemyBase.AlchemyIsSqlSegmentPossible
        End Get
    End Property

    ReadOnly Property LogicTopRowsSupported() As Boolean
        Get
            Return AlchemyBase.AlchemyIsTopRowsPossible
        End Get
    End Property

    ReadOnly Property LogicTopRowsEmulationSupported() As Boolean
        Get
            Return AlchemyBase.AlchemyIsTopRowsEmulationPossible
        End Get
    End Property

    ReadOnly Property LogicTopPercentSupported() As Boolean
        Get
            Return AlchemyBase.AlchemyIsTopPercentPossible
        End Get
    End Property

    ReadOnly Property LogicCaseInsensitiveSupported() As Boolean
        Get
            Return AlchemyBase.AlchemyIsSqlCaseInsensitivePossible
        End Get
    End Property

    ReadOnly Property LogicLikeSupported() As Boolean
        Get
            Return AlchemyBase.AlchemyIsSqlLikePossible
        End Get
    End Property

    ReadOnly Property LogicIsNullSupported() As Boolean
        Get
            Return AlchemyBase.AlchemyIsSqlIsNullPossible
        End Get
    End Property

    Function ExtensionsCount() As Integer 'Used to loop through and open/close extensions and select another extension product

        ' There is no index check here either; a valid current product is required. Without a
        ' merge section the count is 0.
        With curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            If .Merge.Present Then Return .Merge.Extensions.Count
        End With

        Return 0

    End Function

    Function ExtensionProductCode(ByVal Index As Integer) As String 'Once selection is made use find to select a extension product

        With curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            If .Merge.Present Then Return .Merge.Extensions.Item(Index).ProductCode
        End With

        Return ""

    End Function

    Function ExtensionDirectory(ByVal Index As Integer) As String

        With curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            If .Merge.Present Then Return .Merge.Extensions.Item(Index).Directory
        End With

        Return ""

    End Function

    ''' <summary>
    ''' The extension is matched to a connection module by ExtensionFentenoCode, and the first
    ''' match wins. It returns False when there is no merge section or no matching module.
    ''' </summary>
    Function ExtensionIsDemoMode(ByVal Index As Integer) As Boolean
        Dim i As Integer, Code As String

        With curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            If .Merge.Present Then
                Code = .Merge.Extensions.Item(Index).ProductCode
                For i = 1 To .Connection.Modules.Count
                    If .Connection.Modules.Item(i).ExtensionFentenoCode = Code Then
                        Return .Connection.Modules.Item(i).ExtensionIsDemoMode
                    End If
                Next
            End If
        End With

        Return False

    End Function

    ''' <summary>
    ''' Uses the same lookup as ExtensionIsDemoMode. Without a merge section or a matching
    ''' module the result stays at its default of False.
    ''' </summary>
    Function ExtensionAccessDenied(ByVal Index As Integer) As Boolean
        Dim i As Integer, Code As String

        With curAlchemyDef.Product(AlchemyBase.gProductCurrent)
            If .Merge.Present Then
                Code = .Merge.Extensions.Item(Index).ProductCode
                For i = 1 To .Connection.Modules.Count
                    If .Connection.Modules.Item(i).ExtensionFentenoCode = Code Then
                        ExtensionAccessDenied = .Connection.Modules.Item(i).AccessDenied
                        Exit For
                    End If
                Next
            End If
        End With

    End Function

    ReadOnly Property ConvertOEMtoANSI() As Boolean
        Get
            'Use to determine if characters and diacritics need translating to ansi for propper screen displays..only useful in translate mode
            Return AlchemyBase.AlchemyProductConvertOEMtoANSI
        End Get
    End Property

    Function ConvertStrANSItoOEM(ByVal AnsiStr As String) As String
        'Use to translate characters and diacritics from ansi to oem for data comparisons..only useful in translate mode
        Return AlchemyBase.AlchemyANSItoOEM(AnsiStr)
    End Function

    Function ConvertStrOEMtoANSI(ByVal OEMStr As String) As String
        'Use to translate characters and diacritics from oem to ansi before displaying on screen..only useful in translate mode
        Return AlchemyBase.AlchemyOEMtoANSI(OEMStr)
    End Function

    ''' <summary>
    ''' There is no index check here, so a valid current product must be selected first.
    ''' </summary>
    Function AlchemyDirectory() As String
        'Returns the directory string of the alchemy v5 database
        Return curAlchemyDef.Product(AlchemyBase.gProductCurrent).Connection.Directory
    End Function

    Function AccessDenied() As Boolean
        Return AlchemyBase.AlchemyProductAccessDenied()
    End Function

    Function HasSuperFields() As Boolean
        Return AlchemyBase.AlchemyProductHasSuperFields()
    End Function

    Function Version() As String
        Return AlchemyBase.AlchemyProductVersion()
    End Function

    ''' <summary>
    ''' With a ProductCode, the first product whose code matches ignoring case and outer spaces
    ''' is used, else the connection of that product. An unknown code returns False rather than
    ''' raising an error.
    ''' </summary>
    Function Flags(ByVal Category As csEngineConstants.LS_CONNECTION_FLAGS, Optional ByVal ProductCode As String = "") As Boolean
        Dim i As Integer
        Flags = False
        If ProductCode <> "" Then
            For i = 1 To curAlchemyDef.ProductCount
                If Trim(UCase(ProductCode)) = Trim(UCase(curAlchemyDef.Product(i).Code)) Then
                    Flags = curAlchemyDef.Product(i).Connection.Flags(Category)
                    Exit Function
                End If
            Next
            ' A product whose definition is not read yet (it is read on first use) has its
            ' connection's flags.
            Flags = AlchemyBase.AlchemyConnectionFlag(ProductCode, Category)
        Else                                                            'Find current
            ' The index check returns True when the current product index is not usable. The
            ' flag is then reported as False.
            If AlchemyBase.AlchemyProductCodeIndexCheck("oAlchemyProduct.Flags") Then
                Flags = False
            Else
                Flags = curAlchemyDef.Product(AlchemyBase.gProductCurrent).Connection.Flags(Category)
            End If
        End If

    End Function

    Function CompileDateStamp() As Date          'Returns the compiled date for this product
        Return AlchemyBase.AlchemyProductCompileDateStamp
    End Function

    Function SetFirstAvailable() As Boolean 'OEM part of INI, MR part of MRMINI for Agora, not currently needed as MR does not switch databases during runtime.

        Return AlchemyBase.AlchemyProductSetFirstAvailable()

    End Function

    Function IconFileName(Optional ByRef Index As Short = 1) As String
        Return AlchemyBase.AlchemyProductIconFileName(Index)
    End Function

    Function Check(ByRef ProductCode As String) As Boolean

        'Returns true if the product can be accessed, if no subcode then will return query result, if subcode then returns the security option
        Return AlchemyBase.AlchemyProductFind(ProductCode, True)

    End Function
    ''' <summary>
    ''' Returns True when nothing is selected. For "&lt;ALL&gt;" that means there are no
    ''' products; otherwise it passes on AlchemyProductFind's result, which Code Set also treats
    ''' as "not found" when True. A successful "&lt;ALL&gt;" selects product 1 and returns
    ''' False.
    ''' </summary>
    Function Find(ByRef ProductCode As String) As Boolean

        ' Any plain Find ends a walk that is in progress, so the Eof/MoveNext state cannot
        ' leak into a single-product lookup.
        mProductListAll = False  'force off find all mode

        If ProductCode = "<ALL>" Then
            AlchemyBase.gProductCurrent = 0
            mProductListIndex = 0
            If curAlchemyDef.ProductCount <= 0 Then
                Return True
            Else
                AlchemyBase.gProductCurrent = 1
                mProductListIndex = 1
                mProductListAll = True
            End If
        Else
            ' Index 0 means no walk is active. Eof and MoveNext then warn until "<ALL>" is
            ' found again.
            mProductListIndex = 0
            Return AlchemyBase.AlchemyProductFind(ProductCode)
        End If

    End Function

    ''' <summary>
    ''' Fills ProductListCode from index 1 up to Count; element 0 is never written. The array is
    ''' only resized when at least one product qualifies, so on an empty result it is left as
    ''' passed in and Count is 0.
    ''' </summary>
    Function ListCodesGet(ByRef ProductListCode() As Object, ByRef Count As Short, Optional ByRef MustBeInitialised As Object = False, Optional ByRef HasSessionStateScript As Boolean = False) As Boolean
        Dim i As Short

        Count = 0
        Dim desc As String
        For i = 1 To curAlchemyDef.ProductCount
            ' When MustBeInitialised is set, products whose connection is already initialised
            ' are left out.
            If CBool(MustBeInitialised) Then If curAlchemyDef.Product(i).Connection.Initialised Then GoTo NextProduct
            ' With HasSessionStateScript set, only products with a non-empty session override
            ' script are listed.
            If HasSessionStateScript Then If curAlchemyDef.Product(i).ControlTags.SessionOverride.ScriptBuffer = "" Then GoTo NextProduct
            Count += 1
            ReDim Preserve ProductListCode(Count)

            ' Entries use the same key format as MakeProductSubCodeKey, e.g. code "X1" with
            ' subcode "7" gives "X1:7", and "X1" alone when there is no subcode.
            desc = curAlchemyDef.Product(i).Code
            If curAlchemyDef.Product(i).SubCode <> "" Then
                desc &= ":" & curAlchemyDef.Product(i).SubCode
            End If
            ProductListCode(Count) = desc

NextProduct:
        Next
        Return Count = 0 'Return True if no products meet the condition

    End Function
    ''' <summary>
    ''' A walk with 3 products runs like this: Find "&lt;ALL&gt;" sets the index to 1, three
    ''' MoveNext calls take it to 4, and 4 &gt; 3 makes Eof True. With no walk active it returns
    ''' True, so a calling loop still ends.
    ''' </summary>
    Function Eof() As Boolean           'True if no more products in the list to read, otherwise use  Movenext to loop the next
        'if you don't Find <ALL> first then debug warning and end processing
        If mProductListIndex = 0 Then AlchemyBase.Engine.Debug.WarningWindow("oAlchemyProduct.Eof", " must have Find '<ALL>' before calling Eof") : Return True
        Return (mProductListIndex > curAlchemyDef.ProductCount)
    End Function
    Sub MoveNext() 'Eof will be set if no more products in the list

        Dim Code As String

        'if you don't Find <ALL> first then debug warning and end processing
        If mProductListIndex = 0 Then AlchemyBase.Engine.Debug.WarningWindow("oAlchemyProduct.Movenext", " must have Find '<ALL>' before calling Movenext") : Exit Sub
        ' The index is raised even past the last product so that Eof turns True. It is a
        ' Short, so a list longer than 32767 would overflow here.
        mProductListIndex = CShort(mProductListIndex + 1) 'force condition Eof if no more products
        ' Returns before indexing Product() with a position past the end, so the current
        ' product stays on the last one.
        If mProductListIndex > curAlchemyDef.ProductCount Then Exit Sub
        If mProductListAll Then
            ' During an "<ALL>" walk the current product is set by position, with no lookup by
            ' code.
            AlchemyBase.gProductCurrent = mProductListIndex
        Else
            'recover subcode (to be safe in multi threaded apps)
            Code = curAlchemyDef.Product(mProductListIndex).Code
            If curAlchemyDef.Product(mProductListIndex).SubCode <> "" Then
                Code = Code & ":" & curAlchemyDef.Product(mProductListIndex).SubCode
            End If
            AlchemyBase.AlchemyProductFind(Code)
        End If

    End Sub

    Function Window(Optional ByVal GetIcons As Boolean = True) As csDtoLookup
        Return AlchemyBase.AlchemyProductWindow(GetIcons)
    End Function

    Sub WindowLanguages()
        On Error GoTo L0

        Exit Sub
L0:
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyProduct.WindowLanguages", "Error " & Err.Number & " " & ErrorToString())

    End Sub

    ''' <summary>
    ''' Only strings that start with "@" go to the translator. Anything else, including an empty
    ''' string, is returned unchanged, so callers can pass plain text through.
    ''' </summary>
    Function TransMes(ByVal Buffer As String, Optional ByVal p1 As String = "~", Optional ByVal p2 As String = "~", Optional ByVal P3 As String = "~", Optional ByVal P4 As String = "~") As String

        'Translates a Alchemy product string into the current language, also replaces %filed% with current field information after segments

        If Left$(Buffer, 1) <> "@" Then Return Buffer

        TransMes = AlchemyBase.AlchemyProductTransMes(Buffer, False, p1, p2, P3, P4)


    End Function

    Function CompareProductCodesAreSame(ByRef ProductCode1 As String, ByRef ProductCode2 As String) As Boolean

        'Returns true if ProductCode1 is the same as ProductCode2

        CompareProductCodesAreSame = AlchemyBase.AlchemyProductCompareAreSame(ProductCode1, ProductCode2)

    End Function

    ''' <summary>
    ''' This produces the same "Code:SubCode" form that ListCodesGet builds. An empty subcode
    ''' gives the bare code, so both sides must build keys the same way for lookups to match.
    ''' </summary>
    Function MakeProductSubCodeKey(ByRef ProductCode As String, ByRef ProductSubCode As String) As String

        'Massages the ProductCode & ProductSubCode into a unique key for collections.
        'Generally ProductSubCodes would only apply to the Single Database type engines.

        If ProductSubCode = "" Then
            MakeProductSubCodeKey = ProductCode
        Else
            MakeProductSubCodeKey = ProductCode & ":" & ProductSubCode
        End If

    End Function

    Function ProductBaseKeyGet(ByRef ProductCode As String) As String

        'Returns the product base key, that is the Fenteno if the ProductCode was a Fenteno or extension

        ProductBaseKeyGet = AlchemyBase.AlchemyProductCodeBaseGet(ProductCode)

    End Function

    Function ConnectionIndex() As Integer
        Return AlchemyBase.AlchemyConnectionIndex()
    End Function

    Sub SessionStateRefresh()                       'Forces a refresh of the session state

        AlchemyBase.AlchemyProductSessionStatesRefresh()

    End Sub

    Function ConnectionEngine() As csEngineConstants.LS_CONNECTION        'Returns engine type 1=alchemy, 2=ado
        Return AlchemyBase.AlchemyConnectionEngine
    End Function

    Function ConnectionActive() As Boolean          'True if ado object oConnection returned in getobject is active (open)
        Return AlchemyBase.AlchemyConnectionPoolActive
    End Function

    Sub ConnectionOpenRecordSet(ByRef rs As csCompatibleComAdoDbRecordSet, ByRef SQLcmd As String, Optional ByRef CommitRequired As Boolean = False, Optional ByRef CursorType As Integer = 0, Optional ByRef MaxRecords As Integer = 0, Optional ByRef LockType As Integer = 0, Optional ByRef CursorLocation As Integer = 0, Optional ByRef ForceDisconnectedRecordSet As Boolean = True)

        Dim rs_Reader As System.Data.IDataReader = Nothing

        ' With an active pool the reader runs on the pool's current ADO.NET connection (-1
        ' selects the current entry). The pool slot is released right after the reader is
        ' opened.
        If AlchemyBase.AlchemyConnectionPoolActive Then
            AlchemyBase.Engine.Connection.OpenIDataReaderWithConObject(CType(AlchemyBase.AlchemyConnectionPoolObjectCurrent(-1, csAlchemyBase.LS_CONNECTION_POOL_OBJECT.IS_ADO_NET_CONNECTION), IDbConnection), rs_Reader, SQLcmd)
            AlchemyBase.AlchemyConnectionPoolAutoRelease()
        Else
            ' Without an active pool the query runs on the product's own connection index.
            AlchemyBase.Engine.Connection.OpenIDataReader(AlchemyBase.AlchemyConnectionIndex(), rs_Reader, SQLcmd)
        End If
        ' Both paths end here, so rs always wraps whatever reader the connection call left in
        ' rs_Reader.
        rs = New csCompatibleComAdoDbRecordSet(rs_Reader)

    End Sub



    Sub ConnectionExecute(ByVal SQLcmd As String, Optional ByRef CommitRequired As Boolean = False, Optional ByRef Options As Integer = -1)

        If AlchemyBase.AlchemyConnectionPoolActive Then
            ' Mirrors ConnectionOpenRecordSet. The pool's current command entry is used and
            ' then released, and otherwise the product's connection index is used.
            AlchemyBase.Engine.Connection.ExecuteIDbCommandWithObject(AlchemyBase.AlchemyConnectionPoolObjectCurrent(-1, csAlchemyBase.LS_CONNECTION_POOL_OBJECT.IS_ADO_NET_COMMAND), SQLcmd)
            AlchemyBase.AlchemyConnectionPoolAutoRelease()
        Else
            AlchemyBase.Engine.Connection.ExecuteIDbCommand(AlchemyBase.AlchemyConnectionIndex(), SQLcmd)
        End If

    End Sub

    ''' <summary>
    ''' Returns Nothing if getting the pool details fails, after showing a warning, so callers
    ''' must test the result.
    ''' </summary>
    Function ConnectionGetObject() As csCompatibleComAdoDbConnection        'oAdoOpen() moved here >get native oconn from here, required by AL5 and 2 out of CS5

        Try
            ConnectionGetObject = New csCompatibleComAdoDbConnection(AlchemyBase.AlchemyConnectionPoolGetDetails())
        Catch ex As Exception
            AlchemyBase.Engine.Debug.WarningWindow(Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try

    End Function

    Function ConnectionPoolCount() As Integer 'Return the current connection pool count.

        Return curSubConnectionPool.Count

    End Function

    ''' <summary>
    ''' The result comes back through FindIDbyIndex's ByRef argument. The position is narrowed
    ''' to Short, so values above 32767 throw an overflow error.
    ''' </summary>
    Function ConnectionPoolIndexGet(ByVal no As Integer) As Integer

        curSubConnectionPool.FindIDbyIndex(CType(no, Short), ConnectionPoolIndexGet)

    End Function


    ''' <summary>
    ''' This overload lets late-bound callers pass any value. It is converted with CInt and then
    ''' behaves like the Integer overload; non-numeric input throws.
    ''' </summary>
    Function ConnectionPoolIndexSet(ByVal ConnectionID As Object, Optional ByVal AutoRelease As Boolean = True) As Boolean

        'Funtion returns true if ConnectionID is not available. AutoRelease defaults to true, if set to false the ConnectionID currently
        'in the pool must be managed outside this object (ie by forcing a delete query before each use with connection break on before
        'executing it). The idea of AutoRelease is to allow the object to release resources immediately after execution (repeat, execution)
        'while returning a passed reference. Not all objects support autorelease, if it fails, call GetObject (without a ConnectionID)
        'to obtain the next available connection in the pool and work with it until autorelease has aquisition. Set Autorelease to false
        'to turn the auto release functionality off in the current connection, such as using in 4GL with automatic forcing by the IDE
        'and ConnectionID is the same as that obtained using GetObject() or a previous GetObject(ConnectionID).

        Return AlchemyBase.AlchemyConnectionPoolIndexSet(CInt(ConnectionID), AutoRelease)

    End Function

    Function ConnectionPoolIndexSet(ByVal ConnectionID As Integer, Optional ByVal AutoRelease As Boolean = True) As Boolean

        'Funtion returns true if ConnectionID is not available. AutoRelease defaults to true, if set to false the ConnectionID currently
        'in the pool must be managed outside this object (ie by forcing a delete query before each use with connection break on before
        'executing it). The idea of AutoRelease is to allow the object to release resources immediately after execution (repeat, execution)
        'while returning a passed reference. Not all objects support autorelease, if it fails, call GetObject (without a ConnectionID)
        'to obtain the next available connection in the pool and work with it until autorelease has aquisition. Set Autorelease to false
        'to turn the auto release functionality off in the current connection, such as using in 4GL with automatic forcing by the IDE
        'and ConnectionID is the same as that obtained using GetObject() or a previous GetObject(ConnectionID).

        Return AlchemyBase.AlchemyConnectionPoolIndexSet(ConnectionID, AutoRelease)

    End Function

    Function ConnectionPoolActiveID() As Short 'True if alchemy subconnection allocated and ado object pending (could be auto or manual release enabled).

        Return AlchemyBase.AlchemyConnectionPoolActiveID()

    End Function


    '*****************************************************
    'LS_ALCHEMY_EXTRACT_MODE **** this replaces old functions
    Function LogicSegmentGet(ByRef ExtractMode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE, _
                      ByRef Offset As Short, _
                      ByRef Length As Short) As Boolean

        ' Returns True only when the base call returns True; otherwise the default False is
        ' kept.
        If AlchemyBase.AlchemyOutputExtractTypeSegmentGet(ExtractMode, Offset, Length) = True Then LogicSegmentGet = True

    End Function

    Function LogicSegmentSet(ByRef ExtractMode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE, _
                      ByRef Offset As Short, _
                      ByRef Length As Short) As Boolean

        ' Returns True only when the base call returns True; otherwise the default False is
        ' kept.
        If AlchemyBase.AlchemyOutputExtractTypeSegmentSet(ExtractMode, Offset, Length) = True Then LogicSegmentSet = True

    End Function

End Class
