' Decodes a legacy binary data file made of a header record, product records, module tables and
' language tables, read field by field in a fixed order. Each record class has a GetFromFile that
' pulls its fields straight from a shared IO.BinaryReader through one csAlchemyDataLinkBinaryFile
' helper, which decodes VB6-style length-prefixed strings, OLE Automation dates, type-tagged
' variants and array headers. Container classes read an array header, then create item objects,
' give each the same helper and call their GetFromFile in sequence. Nothing seeks back, so every
' read must consume exactly the bytes the writer produced or all later fields are misread.
#Region "A L C H E M Y   F I L E   F O R M A T   D E S C R I P T I O N "

''' <summary>
''' One language setting record; its public _lib must be assigned by the owning container before
''' GetFromFile, since every read goes through it.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_LANG_SETTING_ITEM_STRUCT
    Public Name As String = ""
    Public FontNormal As String = ""
    Public FontFixed As String = ""
    Public Updated As Date
    Public Reserved1 As Object
    Public Reserved2 As Object
    Public _lib As csAlchemyDataLinkBinaryFile

    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)


    End Sub

    ''' <summary>
    ''' On-disk order is three strings, one 8-byte date, then two tagged variants.
    ''' </summary>
    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)
        Name = _lib.ReadString(binrd)
        FontNormal = _lib.ReadString(binrd)
        FontFixed = _lib.ReadString(binrd)
        Updated = _lib.ReadDate(binrd)
        _lib.ReadObject(binrd, Reserved1)
        _lib.ReadObject(binrd, Reserved2)
    End Sub

End Class

''' <summary>
''' One language entry; like the setting record it relies on the container filling in _lib before
''' reading.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_LANG_ITEM_STRUCT
    Public Code As String = ""
    Public Comment As String = ""
    Public Category As Short
    ''' <summary>
    ''' Declared with upper bound 15, so it holds 16 strings, indices 0 to 15.
    ''' </summary>
    Public Description(15) As String
    Public Reserved1 As Object
    Public _lib As csAlchemyDataLinkBinaryFile

    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Code)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Comment)
        Dim c As Integer
        For c = 0 To 15
            _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Description(c))
        Next
    End Sub

    ''' <summary>
    ''' On-disk order is Code, Comment, a raw Int16 Category, 16 description strings, then one
    ''' tagged variant.
    ''' </summary>
    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)
        Code = _lib.ReadString(binrd)
        Comment = _lib.ReadString(binrd)
        Category = binrd.ReadInt16()
        Dim c As Integer
        For c = 0 To 15
            Description(c) = _lib.ReadString(binrd)
        Next
        _lib.ReadObject(binrd, Reserved1)
    End Sub

End Class

''' <summary>
''' Language table: an array of language items followed by exactly 16 setting records.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_LANG_STRUCT
    Public Count As Integer
    Public Item() As csAlchemyDataLinkBinaryFile_LANG_ITEM_STRUCT
    Public Settings(15) As csAlchemyDataLinkBinaryFile_LANG_SETTING_ITEM_STRUCT
    Public Reserved1 As Date
    Public Reserved2 As String
    Public Reserved3 As Object
    Public Reserved4 As Object
    Public Reserved5 As Object
    Private _lib As csAlchemyDataLinkBinaryFile

    Public Sub New(ByRef xLib As csAlchemyDataLinkBinaryFile)
        _lib = xLib
    End Sub

    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)
        _lib.WriteSingleDimensionArrayHeader(binrd, 1, Count)
        Dim cwrite As Integer

        ' Slots left as Nothing are skipped, so a sparse Item array writes only its filled
        ' entries.
        If Item IsNot Nothing Then
            For cwrite = Item.GetLowerBound(0) To Item.GetUpperBound(0)
                If (Item(cwrite) Is Nothing) Then Continue For
                Item(cwrite).WriteToFile(binrd)
            Next
        End If
        Dim cc As Integer

        For cc = 0 To 15
            ' An empty slot gets a blank setting wired to the shared helper, so all 16 positions
            ' are always written and later slots keep their index.
            If Settings(cc) Is Nothing Then
                Settings(cc) = New csAlchemyDataLinkBinaryFile_LANG_SETTING_ITEM_STRUCT
                Settings(cc)._lib = _lib
            End If
            Settings(cc).WriteToFile(binrd)
        Next
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Reserved2)
    End Sub

    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)

        Count = binrd.ReadInt32
        Dim lb, ub, c As Integer
        ' A zero Count ends the read before the array header and the settings, so Item and
        ' Settings keep whatever they held before.
        If Count = 0 Then Exit Sub
        _lib.GetSingleDimensionArrayHeader(binrd, lb, ub)
        ' The array is sized 0 to ub whatever lb is; with lb = 1 and ub = 3 it gets four slots and
        ' Item(0) stays Nothing.
        ReDim Item(ub)
        For c = lb To ub
            Item(c) = New csAlchemyDataLinkBinaryFile_LANG_ITEM_STRUCT
            Item(c)._lib = _lib
            Item(c).GetFromFile(binrd)
        Next
        Dim cc As Integer
        ' The 16 settings always follow the items and are replaced with fresh objects rather than
        ' filled in place.
        For cc = 0 To 15
            Settings(cc) = New csAlchemyDataLinkBinaryFile_LANG_SETTING_ITEM_STRUCT
            Settings(cc)._lib = _lib
            Settings(cc).GetFromFile(binrd)
        Next


    End Sub
End Class

''' <summary>
''' One module record; Id is read from the file as an Int32 ahead of the strings.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_MODULE_ITEM_STRUCT
    Public Id As Integer
    Public Description As String
    Public ControlTag As String
    Public ProductIDScript As String
    Public Password As String
    Public Attributes As String
    Public Comments As String
    Public Reserved1 As Object
    Public Reserved2 As Object
    Public Reserved3 As Date
    Public _lib As csAlchemyDataLinkBinaryFile
    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Me.Description)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Me.ControlTag)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Me.ProductIDScript)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Me.Password)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Me.Attributes)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Me.Comments)

    End Sub
    ''' <summary>
    ''' On-disk order is Int32 Id, six strings, two tagged variants, then a date.
    ''' </summary>
    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)
        Id = binrd.ReadInt32
        Description = _lib.ReadString(binrd)
        ControlTag = _lib.ReadString(binrd)
        ProductIDScript = _lib.ReadString(binrd)
        Password = _lib.ReadString(binrd)
        Attributes = _lib.ReadString(binrd)
        Comments = _lib.ReadString(binrd)
        _lib.ReadObject(binrd, Reserved1)
        _lib.ReadObject(binrd, Reserved2)
        Reserved3 = _lib.ReadDate(binrd)

    End Sub

End Class

''' <summary>
''' Module table: an array header, the module items, then six variants, two dates and a string.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_MODULE_STRUCT
    Public Count As Integer
    Public Item() As csAlchemyDataLinkBinaryFile_MODULE_ITEM_STRUCT
    Public Reserved1 As Object
    Public Reserved2 As Object
    Public Reserved3 As Object
    Public Reserved4 As Object
    Public Reserved5 As Object
    Public Reserved6 As Object
    Public Reserved7 As Date
    Public Reserved8 As Date
    Public Reserved9 As String
    Private _lib As csAlchemyDataLinkBinaryFile
    Public Sub New(ByRef xLib As csAlchemyDataLinkBinaryFile)
        _lib = xLib
    End Sub
    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)
        Dim c As Integer
        _lib.WriteSingleDimensionArrayHeader(binrd, 1, Count)
        ' Expects Item to hold non-Nothing entries at indices 1 to Count; each gets the shared
        ' helper here in case it was created without one.
        For c = 1 To Count
            Item(c)._lib = _lib
            Item(c).WriteToFile(binrd)
        Next
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Me.Reserved9)


    End Sub

    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)
        Dim c As Integer
        ' Count is stored but the loop below is driven by the header bounds, not by Count.
        Count = binrd.ReadInt32

        Dim lb As Integer
        Dim ub As Integer
        _lib.GetSingleDimensionArrayHeader(binrd, lb, ub)

        ReDim Item(ub)
        ' A zero-dimension header gives lb = ub = -1 and ReDim Item(-1) yields an empty array;
        ' moving lb to 0 makes the loop run from 0 to -1, zero times.
        If ub < 0 Then lb = 0
        For c = lb To ub

            Item(c) = New csAlchemyDataLinkBinaryFile_MODULE_ITEM_STRUCT
            Item(c)._lib = _lib
            Item(c).GetFromFile(binrd)
        Next
        ' These trailing fields come after the last item, so the item count must be exact for them
        ' to line up.
        _lib.ReadObject(binrd, Reserved1)
        _lib.ReadObject(binrd, Reserved2)
        _lib.ReadObject(binrd, Reserved3)
        _lib.ReadObject(binrd, Reserved4)
        _lib.ReadObject(binrd, Reserved5)
        _lib.ReadObject(binrd, Reserved6)
        Reserved7 = _lib.ReadDate(binrd)
        Reserved8 = _lib.ReadDate(binrd)
        Reserved9 = _lib.ReadString(binrd)
    End Sub
End Class
''' <summary>
''' Product header: two strings and one tagged variant.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_PRODUCT_HEADER_STRUCT
    Public HeaderTag As String = ""
    Public Version As String = ""
    Public Reserved As Object

    Private _lib As csAlchemyDataLinkBinaryFile
    Public Sub New(ByRef xLib As csAlchemyDataLinkBinaryFile)
        _lib = xLib
    End Sub
    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, HeaderTag)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Version)
    End Sub

    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)
        HeaderTag = _lib.ReadString(binrd)
        Version = _lib.ReadString(binrd)
        _lib.ReadObject(binrd, Reserved)

    End Sub
End Class
''' <summary>
''' One reserve entry: three strings, two Int16 flags, a date and ten tagged variants.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_PRODUCT_RESERVE_ITEM_STRUCT
    Public Code As String
    Public Description As String
    Public Buffer As String
    Public Reserve1 As Boolean
    Public Reserve2 As Boolean
    Public Reserve3 As Date
    ''' <summary>
    ''' Upper bound 10 gives 11 slots; GetFromFile fills 1 to 10 and slot 0 stays Nothing.
    ''' </summary>
    Public Reserve4(10) As Object
    Private _lib As csAlchemyDataLinkBinaryFile
    Public Sub New(ByRef xLib As csAlchemyDataLinkBinaryFile)
        _lib = xLib
    End Sub
    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Code)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Description)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Buffer)
        Dim c As Integer
        For c = 1 To 10
        Next
    End Sub

    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)
        Code = _lib.ReadString(binrd)
        Description = _lib.ReadString(binrd)
        Buffer = _lib.ReadString(binrd)
        ' Each flag is a two-byte Int16 where any non-zero value counts as True.
        Reserve1 = (binrd.ReadInt16 <> 0)
        Reserve2 = (binrd.ReadInt16 <> 0)
        Reserve3 = _lib.ReadDate(binrd)
        Dim c As Integer
        ' Starts at 1, so the ten variants land in Reserve4(1) to Reserve4(10).
        For c = 1 To 10
            _lib.ReadObject(binrd, Me.Reserve4(c))
        Next
    End Sub
End Class

''' <summary>
''' Reserve block: Count, Max, an Int16 presence flag, then Max + 1 reserve entries when the flag is
''' non-zero.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_PRODUCT_RESERVE_STRUCT
    Public Count As Integer
    Public Max As Integer
    Public Item() As csAlchemyDataLinkBinaryFile_PRODUCT_RESERVE_ITEM_STRUCT
    Private _lib As csAlchemyDataLinkBinaryFile
    Public Sub New(ByRef xLib As csAlchemyDataLinkBinaryFile)
        _lib = xLib
    End Sub
    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)
        Dim c As Short
        c = 0
    End Sub

    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)
        Count = binrd.ReadInt32
        Max = binrd.ReadInt32
        ' A zero flag ends the read right after the two Int32 values, leaving Item unchanged.
        Dim c As Short = binrd.ReadInt16()
        If c = 0 Then Exit Sub
        ' Every entry takes more than one byte, so a Max at or above the remaining byte count
        ' cannot fit and is rejected before allocating; on a non-seekable stream the check is
        ' skipped.
        If binrd.BaseStream.CanSeek AndAlso Max >= binrd.BaseStream.Length - binrd.BaseStream.Position Then
            Throw New IO.EndOfStreamException()
        End If
        ' Max is an upper bound, so Max = 2 reads three entries into Item(0) to Item(2); Count
        ' plays no part in the loop.
        ReDim Item(Max)
        Dim cc As Integer
        For cc = 0 To Max
            Item(cc) = New csAlchemyDataLinkBinaryFile_PRODUCT_RESERVE_ITEM_STRUCT(_lib)
            Item(cc).GetFromFile(binrd)
        Next
    End Sub
End Class

''' <summary>
''' Main product record with connection, SQL and help settings, followed by a nested reserve block
''' and 20 tagged variants.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_PRODUCT_STRUCT
    Public Code As String = ""
    Public Description As String = ""
    Public Version As String = ""
    Public Platforms As String = ""
    Public SerialIndex As Integer
    Public Author As String
    Public TreeLevel As Integer
    Public DSN As String
    Public Database As String
    Public User As String
    Public Password As String
    Public Timeout As Integer
    Public Comments As String
    Public Compiled As Date
    Public ProtectPassword As String
    Public SqlInitialisation As String
    Public SqlTerminate As String
    Public SqlControlTags As String
    Public SqlUserLookup As String
    Public SqlTableCheck As String
    Public HelpFile As String
    Public BaseVersion As String
    Public Reserve3 As Date
    Public Reserve4 As Integer
    ''' <summary>
    ''' Field initializers run before the constructor body assigns _lib, so this instance is created
    ''' with a Nothing helper.
    ''' </summary>
    Public Reserve5 As New csAlchemyDataLinkBinaryFile_PRODUCT_RESERVE_STRUCT(_lib)
    Public Reserve6(19) As Object
    Private _lib As csAlchemyDataLinkBinaryFile
    Public Sub New(ByRef xLib As csAlchemyDataLinkBinaryFile)
        _lib = xLib
    End Sub
    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Code)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Description)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Version)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Platforms)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Author)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, DSN)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Database)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, User)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Password)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Comments)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, ProtectPassword)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, SqlInitialisation)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, SqlTerminate)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, SqlControlTags)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, SqlUserLookup)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, SqlTableCheck)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, HelpFile)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, BaseVersion)
        Reserve5.WriteToFile(binrd)
        Dim c As Integer
        For c = 0 To 19

        Next
    End Sub
    ''' <summary>
    ''' Three Int32 values (SerialIndex, TreeLevel, Timeout) and two dates sit between the strings,
    ''' so this order must match the writer exactly.
    ''' </summary>
    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)
        Code = _lib.ReadString(binrd)
        Description = _lib.ReadString(binrd)
        Version = _lib.ReadString(binrd)
        Platforms = _lib.ReadString(binrd)
        SerialIndex = binrd.ReadInt32
        Author = _lib.ReadString(binrd)
        TreeLevel = binrd.ReadInt32
        DSN = _lib.ReadString(binrd)
        Database = _lib.ReadString(binrd)
        User = _lib.ReadString(binrd)
        Password = _lib.ReadString(binrd)
        Timeout = binrd.ReadInt32
        Comments = _lib.ReadString(binrd)
        Compiled = _lib.ReadDate(binrd)
        ProtectPassword = _lib.ReadString(binrd)
        SqlInitialisation = _lib.ReadString(binrd)
        SqlTerminate = _lib.ReadString(binrd)
        SqlControlTags = _lib.ReadString(binrd)
        SqlUserLookup = _lib.ReadString(binrd)
        SqlTableCheck = _lib.ReadString(binrd)
        HelpFile = _lib.ReadString(binrd)
        BaseVersion = _lib.ReadString(binrd)
        Reserve3 = _lib.ReadDate(binrd)
        Reserve4 = binrd.ReadInt32
        ' Recreated here so the nested block holds the helper assigned in the constructor rather
        ' than the Nothing one from the field initializer.
        Reserve5 = New csAlchemyDataLinkBinaryFile_PRODUCT_RESERVE_STRUCT(_lib)
        Reserve5.GetFromFile(binrd)
        Dim c As Integer
        ' Fills all 20 slots, 0 to 19, of Reserve6.
        For c = 0 To 19
            _lib.ReadObject(binrd, Reserve6(c))
        Next
    End Sub

End Class
''' <summary>
''' File header record: four strings, a date stamp, a buffer string, an Int32 record count and two
''' tagged variants.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile_STRUCT
    Public HeaderTag As String = ""
    Public FileType As String = ""
    Public ProductCode As String = ""
    Public ProductDescription As String = ""
    Public DateStamp As Date
    Public Buffer As String = ""
    Public RecordCount As Integer = 0
    Public Reserve1 As Object
    Public Reserve2 As Object

    Private _lib As csAlchemyDataLinkBinaryFile
    Public Sub New(ByRef xLib As csAlchemyDataLinkBinaryFile)
        _lib = xLib
    End Sub

    Public Sub WriteToFile(ByRef binrd As IO.BinaryReader)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, HeaderTag)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, FileType)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, ProductCode)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, ProductDescription)
        _lib.PutStringToBinaryOpenedFileVB6Style(binrd, Buffer)

    End Sub

    Public Sub GetFromFile(ByRef binrd As IO.BinaryReader)

        ' Eof reports True only for a Nothing reader, so this guards a missing reader; running
        ' past the stream end instead makes the BinaryReader calls below throw.
        If _lib.Eof(binrd) Then
            Exit Sub
        End If
        HeaderTag = _lib.ReadString(binrd)
        FileType = _lib.ReadString(binrd)
        ProductCode = _lib.ReadString(binrd)
        ProductDescription = _lib.ReadString(binrd)
        DateStamp = _lib.ReadDate(binrd)
        Buffer = _lib.ReadString(binrd)
        RecordCount = binrd.ReadInt32


        _lib.ReadObject(binrd, Reserve1)

        _lib.ReadObject(binrd, Reserve2)

    End Sub
End Class


#End Region

#Region "B I N A R Y   Q U E R Y   I M P L E M E N T A T I O N   L I B R A R Y"

''' <summary>
''' Shared decoding helpers; record classes hold one instance and route every string, date and
''' variant read through it.
''' </summary>
Friend Class csAlchemyDataLinkBinaryFile

    ''' <summary>
    ''' Returns True only when the reader is Nothing or the check throws; it does not look at the
    ''' stream position.
    ''' </summary>
    Public Function Eof(ByRef binrd As IO.BinaryReader) As Boolean
        Try

            If binrd Is Nothing Then
                Eof = True

            Else

                Eof = False

            End If

        Catch

            Eof = True

        End Try

    End Function

    ''' <summary>
    ''' Wraps ReadVariant in a ByRef parameter so callers can read straight into fields or array
    ''' elements.
    ''' </summary>
    Public Sub ReadObject(ByRef binrd As IO.BinaryReader, ByRef value As Object)
        value = ReadVariant(binrd)
    End Sub

    ''' <summary>
    ''' Stored as an OLE Automation double: the whole part counts days and the fraction is the time
    ''' of day, so x.5 is noon.
    ''' </summary>
    Public Function ReadDate(ByRef binrd As IO.BinaryReader) As Date
        Dim val As Double
        val = binrd.ReadDouble
        ReadDate = Date.FromOADate(val)
    End Function

    ''' <summary>
    ''' Reads an Int16 type tag, numbered like the classic VB VarType codes, then a payload whose
    ''' size depends on the tag. An unlisted tag such as 15 matches no case and returns Nothing
    ''' without reading anything more.
    ''' </summary>
    Public Function ReadVariant(ByRef binrd As IO.BinaryReader) As Object

        Dim [typeof] As Short = binrd.ReadInt16


        Select Case [typeof]
            Case 0
                ReadVariant = Nothing
            Case 1
                ReadVariant = Nothing
            Case 2
                ReadVariant = binrd.ReadInt16
            Case 3
                ReadVariant = binrd.ReadInt32
            Case 4
                ReadVariant = binrd.ReadSingle
            Case 5
                ReadVariant = binrd.ReadDouble
            ' Tags 9, 10, 12 to 14 and 8192 read nothing after the tag and return Nothing.
            Case 6
                ' Currency is an Int64 scaled by 10000, so a stored 12345 becomes 1.2345.
                ReadVariant = Decimal.FromOACurrency(binrd.ReadInt64)

            Case 7
                ReadVariant = ReadDate(binrd)

            Case 8
                ReadVariant = ReadString(binrd)
            Case 9, 10
            Case 11
                ' The legacy Boolean is stored as a two-byte Int16; any non-zero value is True.
                ReadVariant = (binrd.ReadInt16 <> 0)

            Case 12, 13, 14

            Case 17
                ReadVariant = binrd.ReadByte

            Case 8192


        End Select

    End Function

    Public Sub PutStringToBinaryOpenedFileVB6Style(ByRef binrd As IO.BinaryReader, ByVal strg As String)

        Dim lngLen As Short
        Dim lngOverlongString As Integer
        lngLen = 0
        lngOverlongString = 0


    End Sub

    ''' <summary>
    ''' VB6-style string: an Int16 length, or -1 followed by an Int32 length for longer strings,
    ''' then the characters.
    ''' </summary>
    Public Function ReadString(ByRef binrd As IO.BinaryReader) As String
        Dim count As Short = binrd.ReadInt16
        Dim l As Integer
        ' In the long form an Int32 of -1 means an empty string and any other negative length is
        ' taken as Int32.MaxValue, to be clamped below.
        If count = -1 Then
            l = binrd.ReadInt32
            If l = -1 Then
                l = 0
            Else
                If l < 0 Then
                    l = Int32.MaxValue
                End If
            End If
        Else
            ' Other negative Int16 values are read as unsigned, so -2 gives 65534 and -32768 gives
            ' 32768.
            If count < 0 Then
                l = 65536 + count
            Else
                l = count
            End If

        End If

        ' Clamps the length to the bytes left when the stream can seek, so a bad prefix stops at
        ' the end of the data instead of asking for more.
        Dim remaining As Long = BytesRemaining(binrd)
        If l > remaining Then
            l = CInt(remaining)
        End If

        ' ReadChars counts characters in the reader's encoding, so the clamp above is in bytes and
        ' holds exactly only for single-byte encodings.
        Return New String(binrd.ReadChars(l))
    End Function

    ''' <summary>
    ''' Never negative; a non-seekable stream reports Long.MaxValue, so checks that use it never
    ''' trip there.
    ''' </summary>
    Private Function BytesRemaining(ByVal binrd As IO.BinaryReader) As Long
        If binrd.BaseStream.CanSeek Then
            Return Math.Max(0L, binrd.BaseStream.Length - binrd.BaseStream.Position)
        End If
        Return Long.MaxValue
    End Function

    Public Sub WriteSingleDimensionArrayHeader(ByRef binrd As IO.BinaryReader, ByVal lbound As Integer, ByVal ubound As Integer)

    End Sub
    ''' <summary>
    ''' Reads an Int16 dimension count: 0 means no array and returns lbound = ubound = -1, 1 means
    ''' one dimension with bounds to follow.
    ''' </summary>
    Public Sub GetSingleDimensionArrayHeader(ByRef binrd As IO.BinaryReader, ByRef lbound As Integer, ByRef ubound As Integer)
        Dim c = binrd.ReadInt16
        If c = 0 Then
            lbound = -1
            ubound = -1
            Return

        ElseIf c = 1 Then
            'Single Dimension
            ubound = binrd.ReadInt32
            ' The upper bound is stored before the lower bound, so the two reads must stay in this
            ' order.
            lbound = binrd.ReadInt32
            ' An upper bound larger than the bytes left cannot be real, since every element needs
            ' at least one byte.
            If ubound > BytesRemaining(binrd) Then
                Throw New IO.EndOfStreamException()
            End If
            Return
        Else
            ' Any dimension count other than 0 or 1 raises a VB error, which stops the read.
            Err.Raise(394575, Description:="Array was not single dimensional")

        End If


    End Sub

End Class

#End Region
