' The query engine's product members: the current product's details (version, build date, tool
' tip, icons, access, super fields), the SQL its connection allows, its texts, the OEM/ANSI
' conversion, the product codes, the output segments, the product window and the logoff SQL.
Partial Public Class csAlchemyBase

#Region "The current product"

    ''' <summary>
    ''' True when a product is current and its connection is there (a valid product database).
    ''' </summary>
    Public Function AlchemyProductIsSet() As Boolean
        Return Not AlchemyProductCodeIndexCheck() AndAlso AlchemyConnectionIndex() <> 0
    End Function

    ''' <summary>
    ''' Makes the first enabled product of the connection list current whose definition can be
    ''' read. True when there is none.
    ''' </summary>
    Public Function AlchemyProductSetFirstAvailable() As Boolean
        With EngineBase.curcon
            For c As Short = 1 To .Count
                If .Item(c).Enabled And .Item(c).SubConnection.Id = 0 Then
                    If Not AlchemyProductFind(.Item(c).ProductCode, True) Then Return False
                End If
            Next
        End With
        Return True
    End Function

    Public Function AlchemyProductDesc() As Object
        Return AlchemyProductDescription()
    End Function

    Public Function AlchemyProductVersion() As String
        If AlchemyProductCodeIndexCheck() Then Return ""
        Return If(curAlchemyDef.Product(gProductCurrent).Version, "")
    End Function

    ''' <summary>
    ''' The tool tip the product defines, else its description.
    ''' </summary>
    Public Function AlchemyProductToolTip() As String
        If AlchemyProductCodeIndexCheck() Then Return ""
        With curAlchemyDef.Product(gProductCurrent)
            If Trim(.ToolTip) <> "" Then Return .ToolTip
            Return If(.Description, "")
        End With
    End Function

    ''' <summary>
    ''' When the current product's definition was built: the compile stamp of its definition file,
    ''' which the engine's ConnectSettingsLoad keeps for the connection (AL_CON Compiled2).
    ''' </summary>
    Public Function AlchemyProductCompileDateStamp() As Date
        If AlchemyProductCodeIndexCheck() Then Return Nothing
        If curAlchemyDef.Product(gProductCurrent).CompileDateStamp <> Nothing Then Return curAlchemyDef.Product(gProductCurrent).CompileDateStamp
        Dim ConIndex As Integer = AlchemyConnectionIndex()
        If ConIndex = 0 Then Return Nothing
        Return EngineBase.curcon.Item(ConIndex).Compiled2
    End Function

    ''' <summary>
    ''' The current product's icon file (1 the first, 2 the second) from its definition folder's
    ''' Graphics, as the connection list found it; "" when there is none.
    ''' </summary>
    Public Function AlchemyProductIconFileName(Optional ByRef Index As Short = Nothing) As String
        Dim ConIndex As Integer = AlchemyConnectionIndex()
        If ConIndex = 0 Then Return ""
        If Index < 1 Then Index = 1
        Dim Names() As String = EngineBase.curcon.Item(ConIndex).GraphicsIconFileName
        If Names Is Nothing OrElse Index > UBound(Names) Then Return ""
        Return If(Names(Index), "")
    End Function

    ''' <summary>
    ''' True when the current product (or, for the logged-on user, the user's session product) is
    ''' denied; also when no product is current.
    ''' </summary>
    Public Function AlchemyProductAccessDenied() As Boolean
        If AlchemyProductCodeIndexCheck() Then Return True
        If curAlchemyDef.Product(gProductCurrent).AccessDenied Then Return True
        If AlchemyUserIsLoggedOn() Then
            With curUserSession.Item(gUserSessionCurrent)
                For i As Integer = 1 To .Product.Count
                    If UCase(.Product.Item(i).Code) = UCase(AlchemyProductCode()) Then Return .Product.Item(i).AccessDenied
                Next
            End With
        End If
        Return False
    End Function

    Public Function AlchemyProductHasSuperFields() As Boolean
        If AlchemyProductCodeIndexCheck() Then Return False
        With curAlchemyDef.Product(gProductCurrent).SuperTable
            Return .Present And .TableNo > 0
        End With
    End Function

#End Region

#Region "The SQL the product's connection allows"

    ' The current product's connection, Nothing when no product or connection is current.
    Private Function AlchemyProductConnectionOptions(ByRef Options As LE_ALCHEMY_DEF_PRODUCT_CONNECTION_STRUCT) As Boolean
        If AlchemyProductCodeIndexCheck() OrElse AlchemyConnectionIndex() = 0 Then Return False
        Options = curAlchemyDef.Product(gProductCurrent).Connection
        Return True
    End Function

    ''' <summary>
    ''' TOP n rows in the SQL: on a product connection that does not suppress it.
    ''' </summary>
    Public Function AlchemyIsTopRowsPossible() As Boolean
        Dim Options As LE_ALCHEMY_DEF_PRODUCT_CONNECTION_STRUCT = Nothing
        Return AlchemyProductConnectionOptions(Options) AndAlso Not Options.OptionsSqlTopSuppress
    End Function

    ''' <summary>
    ''' The engine stops reading after the first n rows (the query's top): on any product connection.
    ''' </summary>
    Public Function AlchemyIsTopRowsEmulationPossible() As Boolean
        Dim Options As LE_ALCHEMY_DEF_PRODUCT_CONNECTION_STRUCT = Nothing
        Return AlchemyProductConnectionOptions(Options)
    End Function

    ''' <summary>
    ''' TOP n PERCENT: SQL Server's, where TOP is not suppressed.
    ''' </summary>
    Public Function AlchemyIsTopPercentPossible() As Boolean
        Return AlchemyIsTopRowsPossible() AndAlso AlchemyConnectionEngine() = csEngineConstants.LS_CONNECTION.IS_MSSQL
    End Function

    ''' <summary>
    ''' Case-insensitive filters (UPPER on both sides), unless the connection suppresses UCASE.
    ''' </summary>
    Public Function AlchemyIsSqlCaseInsensitivePossible() As Boolean
        Dim Options As LE_ALCHEMY_DEF_PRODUCT_CONNECTION_STRUCT = Nothing
        Return AlchemyProductConnectionOptions(Options) AndAlso Not Options.OptionsSqlUCaseSuppress
    End Function

    Public Function AlchemyIsSqlIsNullPossible() As Boolean
        Dim Options As LE_ALCHEMY_DEF_PRODUCT_CONNECTION_STRUCT = Nothing
        Return AlchemyProductConnectionOptions(Options) AndAlso Not Options.OptionsSqlIsNullSuppress
    End Function

    ''' <summary>
    ''' Runs a product's logoff SQL (ProductIndex in the product definitions) on its connection.
    ''' True when it fails.
    ''' </summary>
    Public Function AlchemyProductSqlTerminate2(ByRef ProductNo As Object, ByRef SqlText As Object) As Object
        Dim ProductIndex As Short = CShort(ProductNo)
        If ProductIndex < 1 Or ProductIndex > curAlchemyDef.ProductCount Then Return True
        Dim ConIndex As Short = AlchemyConnectionIndexOf(curAlchemyDef.Product(ProductIndex).Code)
        If ConIndex = 0 OrElse Trim(CStr(SqlText)) = "" Then Return True
        Try
            Using Cmd As IDbCommand = EngineBase.curcon.Item(ConIndex).db.IdbConnection.CreateCommand()
                Cmd.CommandText = CStr(SqlText)
                Cmd.ExecuteNonQuery()
            End Using
            Return False
        Catch ex As Exception
            EngineBase.LogMessage("AlchemyProductSqlTerminate2", "Product=" & curAlchemyDef.Product(ProductIndex).Code & " Error=" & ex.Message)
            Return True
        End Try
    End Function

#End Region

#Region "Texts and conversions"

    ''' <summary>
    ''' Translates an "@" text of the current product: its own language entry for the product's
    ''' language, else the engine's text, with %%1 to %%4 filled from p3 to p6 ("~" is none).
    ''' </summary>
    Public Function AlchemyProductTransMes(ByRef p1 As Object, ByRef p2 As Object, ByRef p3 As Object, ByRef p4 As Object, ByRef p5 As Object, ByRef p6 As Object) As String
        Dim Text As String = CStr(p1)
        If Not AlchemyProductCodeIndexCheck() Then
            With curAlchemyDef.Product(gProductCurrent)
                For i As Integer = 1 To .Languages.Count
                    Dim Entry As LE_ALCHEMY_DEF_PRODUCT_LANGUAGE_ITEM_STRUCT = .Languages.Item(i)
                    If UCase("@" & Entry.Code) = UCase(Text) Or UCase(Entry.Code) = UCase(Text) Then
                        Dim Index As Integer = .Conversions.LanguageIndex
                        If Entry.Description IsNot Nothing AndAlso Index <= UBound(Entry.Description) AndAlso Entry.Description(Index) <> "" Then
                            Text = Entry.Description(Index)
                        ElseIf Entry.Description IsNot Nothing AndAlso Entry.Description(0) <> "" Then
                            Text = Entry.Description(0)
                        End If
                        Exit For
                    End If
                Next
            End With
        End If
        Dim Parm() As String = {CStr(p3), CStr(p4), CStr(p5), CStr(p6)}
        For i As Integer = 0 To 3
            If Parm(i) = "~" Then Parm(i) = Nothing
        Next
        Return Engine.Language.TransMes(Text, Parm(0), Parm(1), Parm(2), Parm(3))
    End Function

    ''' <summary>
    ''' The current product's data is in the OEM code page (its definition or its connection says
    ''' so) and needs converting for display.
    ''' </summary>
    Public Function AlchemyProductConvertOEMtoANSI() As Boolean
        If AlchemyProductCodeIndexCheck() Then Return False
        If curAlchemyDef.Product(gProductCurrent).ConvertOEMtoANSI Then Return True
        Dim ConIndex As Integer = AlchemyConnectionIndex()
        Return ConIndex <> 0 AndAlso EngineBase.curcon.Item(ConIndex).ConvertOEMtoANSI
    End Function

    ''' <summary>
    ''' Text as the OEM code page holds it: its characters' OEM bytes read as ANSI characters.
    ''' </summary>
    Public Function AlchemyANSItoOEM(ByVal AnsiStr As String) As String
        If AnsiStr Is Nothing Then Return ""
        Dim Info As Globalization.TextInfo = Globalization.CultureInfo.CurrentCulture.TextInfo
        Return System.Text.Encoding.GetEncoding(Info.ANSICodePage).GetString(System.Text.Encoding.GetEncoding(Info.OEMCodePage).GetBytes(AnsiStr))
    End Function

    ''' <summary>
    ''' The reverse of AlchemyANSItoOEM: OEM bytes (held as ANSI characters) read in the OEM code page.
    ''' </summary>
    Public Function AlchemyOEMtoANSI(ByVal OEMStr As String) As String
        If OEMStr Is Nothing Then Return ""
        Dim Info As Globalization.TextInfo = Globalization.CultureInfo.CurrentCulture.TextInfo
        Return System.Text.Encoding.GetEncoding(Info.OEMCodePage).GetString(System.Text.Encoding.GetEncoding(Info.ANSICodePage).GetBytes(OEMStr))
    End Function

#End Region

#Region "Product codes"

    ''' <summary>
    ''' The product's base code: without its sub code ("CODE:SUB"), and for an extension of a
    ''' loaded product (its merge section) that product's code; the connection's own spelling when
    ''' it is one of the connection list's products.
    ''' </summary>
    Public Function AlchemyProductCodeBaseGet(ByRef ProductCode As String) As String
        Dim Code As String = Trim(ProductCode & "")
        If InStr(Code, ":") <> 0 Then Code = Trim(Left(Code, InStr(Code, ":") - 1))
        For p As Short = 1 To curAlchemyDef.ProductCount
            With curAlchemyDef.Product(p).Merge
                If .Present Then
                    For e As Integer = 1 To .Extensions.Count
                        If UCase(Trim(.Extensions.Item(e).ProductCode)) = UCase(Code) Then Return curAlchemyDef.Product(p).Code
                    Next
                End If
            End With
        Next
        Dim ConIndex As Short = AlchemyConnectionIndexOf(Code)
        If ConIndex <> 0 Then Return Trim(EngineBase.curcon.Item(ConIndex).ProductCode)
        Return Code
    End Function

    ''' <summary>
    ''' The two product keys ("CODE" or "CODE:SUB") name the same product, ignoring case and
    ''' outer spaces.
    ''' </summary>
    Public Function AlchemyProductCompareAreSame(ByRef ProductCode1 As String, ByRef ProductCode2 As String) As Boolean
        Return UCase(Trim(ProductCode1 & "")) = UCase(Trim(ProductCode2 & ""))
    End Function

    ''' <summary>
    ''' The enabled, visible products of the connection list as a lookup (code and description);
    ''' the code of a sub-connection is "CODE:SUB".
    ''' </summary>
    Public Function AlchemyProductWindow(Optional ByVal GetIcons As Boolean = Nothing) As csDtoLookup
        Dim Lookup As New csDtoLookup
        Dim List As New csDtoLookupDynamicList
        Dim Items As New List(Of csDtoLookupDynamicListItem)
        Lookup.Category = csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST
        Lookup.DataType = csDtoLookup.LS_LOOKUP_DATATYPE.IS_PRODUCT
        Lookup.Title = Engine.Language.TransMes("@PRODUCT")
        List.Columns.Item = {New csDtoLookupColumnItem With {.Description = "Code"}, New csDtoLookupColumnItem With {.Description = "Description"}}
        With Engine.Connection
            .ListFind("<ALL>", 0)
            While Not .ListEof
                If .ListEnabled And .ListVisible Then
                    Dim Code As String = .ListProductCode(True)
                    Dim Description As String = Engine.Language.TransMesPlus(.ListProductDescription)
                    Items.Add(New csDtoLookupDynamicListItem With {.FilterCode = Code, .Value = {Code, Description}})
                End If
                .ListMoveNext()
            End While
        End With
        List.Item = Items.ToArray()
        Lookup.Details = List
        Return Lookup
    End Function

#End Region

#Region "Output segments"

    ' A segment extract mode holds the segment's start (1 to 99) and length (0 to 99, 0 to the
    ' end) as IS_SEQMENT_START + Offset * 100 + Length.

    ''' <summary>
    ''' The start and length of a segment extract mode; True when the mode is no segment.
    ''' </summary>
    Public Function AlchemyOutputExtractTypeSegmentGet(ByRef ExtractMode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE, ByRef Offset As Short, ByRef Length As Short) As Object
        If ExtractMode < LS_ALCHEMY_EXTRACT_MODE.IS_SEQMENT_START Or ExtractMode > LS_ALCHEMY_EXTRACT_MODE.IS_SEQMENT_END Then Return True
        Dim Value As Integer = ExtractMode - LS_ALCHEMY_EXTRACT_MODE.IS_SEQMENT_START
        Offset = CShort(Value \ 100)
        Length = CShort(Value Mod 100)
        Return Offset < 1
    End Function

    ''' <summary>
    ''' The segment extract mode of a start and length; True (the mode unchanged) when they are
    ''' out of range.
    ''' </summary>
    Public Function AlchemyOutputExtractTypeSegmentSet(ByRef ExtractMode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE, ByRef Offset As Short, ByRef Length As Short) As Object
        If Offset < 1 Or Offset > 99 Or Length < 0 Or Length > 99 Then Return True
        ExtractMode = CType(LS_ALCHEMY_EXTRACT_MODE.IS_SEQMENT_START + Offset * 100 + Length, LS_ALCHEMY_EXTRACT_MODE)
        Return False
    End Function

#End Region

End Class
