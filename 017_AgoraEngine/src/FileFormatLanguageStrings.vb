' Saves and loads the records of a language-strings file and a license-key product file through a
' file number that is already open for binary access. Fixed-size values go through
' FilePut/FileGet, untyped fields go through FilePutObject/FileGetObject, and strings and array
' headers go through a shared csAlchemyMemoryFileLib. The collection classes pass that library to
' every item they create or write, because an item's WriteToFile and GetFromFile dereference _lib.
' The format has no field tags, so each GetFromFile must read fields in exactly the order its
' WriteToFile wrote them.
Option Explicit On

#Region "EXPORTER LANGUAGE STRINGS (.LS)"

''' <summary>
''' Holds one entry of the 16 font settings. It has no constructor, so its owner must assign _lib
''' before either method runs or the first string call fails.
''' </summary>
Friend Class csAlchemyMemoryLS_ALCHEMY_FILE_LANG_SETTING_ITEM_STRUCT
    Public Name As String = "" 'names = name_1, name_2.. name_16
    Public FontNormal As String = "" 'FONT-2-10-Arial
    Public FontFixed As String = "" 'FONT-1-10-Courier
    Public Updated As Date
    ''' <summary>
    ''' Reserved1 and Reserved2 are declared without a type, so they are Object and go through the
    ''' Object variants of FilePut and FileGet.
    ''' </summary>
    Public Reserved1
    Public Reserved2
    Public _lib As csAlchemyMemoryFileLib

    ''' <summary>
    ''' Writes the three strings, then the Date, then the two Object fields. GetFromFile reads them
    ''' back in that same order.
    ''' </summary>
    Public Sub WriteToFile(ByVal Filenum As Integer)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Name)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, FontNormal)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, FontFixed)
        FilePut(Filenum, Updated)
        FilePutObject(Filenum, Reserved1)
        FilePutObject(Filenum, Reserved2)
    End Sub
    Public Sub GetFromFile(ByVal Filenum As Integer)
        Name = _lib.GetStringFromBinaryOpenedFile(Filenum)
        FontNormal = _lib.GetStringFromBinaryOpenedFile(Filenum)
        FontFixed = _lib.GetStringFromBinaryOpenedFile(Filenum)
        FileGet(Filenum, Updated)
        FileGetObject(Filenum, Reserved1)
        FileGetObject(Filenum, Reserved2)
    End Sub
End Class
''' <summary>
''' Holds one message entry: a code, a comment, a Short category and 16 description strings, which
''' is the same count as the settings array of the container.
''' </summary>
Friend Class csAlchemyMemoryLS_ALCHEMY_FILE_LANG_ITEM_STRUCT
    Public Code As String = "" '000-150= messages individual code file_NNN
    Public Comment As String = "" 'patron text
    Public Category As Short 'category attribute
    ''' <summary>
    ''' The bound 15 gives indices 0 to 15, which is 16 strings. Both loops below cover all of them.
    ''' </summary>
    Public Description(15) As String 'description[0],..., [15]
    Public Reserved1
    Public _lib As csAlchemyMemoryFileLib

    Public Sub WriteToFile(ByVal Filenum As Integer)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Code)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Comment)
        ' Category is a Short, so FilePut stores it as a fixed two-byte value with no length
        ' prefix. FileGet into the same Short type reads it back.
        FilePut(Filenum, Category)
        For c = 0 To 15
            _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Description(c))
        Next c
        FilePutObject(Filenum, Reserved1)
    End Sub
    Public Sub GetFromFile(ByVal Filenum As Integer)
        Code = _lib.GetStringFromBinaryOpenedFile(Filenum)
        Comment = _lib.GetStringFromBinaryOpenedFile(Filenum)
        FileGet(Filenum, Category)
        For c = 0 To 15
            Description(c) = _lib.GetStringFromBinaryOpenedFile(Filenum)
        Next c
        FileGetObject(Filenum, Reserved1)
    End Sub
End Class
''' <summary>
''' Holds the whole language file: a Count, the message items with their array header, exactly 16
''' settings records, and some reserved trailing fields.
''' </summary>
Friend Class csAlchemyMemoryLS_ALCHEMY_FILE_LANG_STRUCT
    Public Count As Integer
    Public Item() As csAlchemyMemoryLS_ALCHEMY_FILE_LANG_ITEM_STRUCT
    ''' <summary>
    ''' Slots may be Nothing until WriteToFile fills them or GetFromFile replaces them.
    ''' </summary>
    Public Settings(15) As csAlchemyMemoryLS_ALCHEMY_FILE_LANG_SETTING_ITEM_STRUCT '16
    Public Reserved1 As Date
    Public Reserved2 As String
    Public Reserved3
    Public Reserved4
    Public Reserved5

    Private _lib As csAlchemyMemoryFileLib

    Public Sub New(ByRef xLib As csAlchemyMemoryFileLib)
        _lib = xLib
    End Sub

    Public Sub WriteToFile(ByVal Filenum As Integer)
        FilePut(Filenum, Count)
        ' The header states bounds 1 to the number of items actually written. The reader takes
        ' its loop bounds from this header, not from the Count field before it.
        Dim n As Integer = 0
        ' Only non-null items are counted and written, so gaps in the array are closed up. For
        ' example, Item(0 To 3) with Item(0) = Nothing gives n = 3, a header of 1 to 3, and three
        ' records.
        If Item IsNot Nothing Then
            For c = Item.GetLowerBound(0) To Item.GetUpperBound(0)
                If Item(c) IsNot Nothing Then n += 1
            Next c
        End If
        _lib.WriteSingleDimensionArrayHeader(Filenum, 1, n)
        If Item IsNot Nothing Then
            For c = Item.GetLowerBound(0) To Item.GetUpperBound(0)
                If Item(c) IsNot Nothing Then
                    Item(c).WriteToFile(Filenum)
                End If
            Next c
        End If
        ' Empty slots are replaced in place with blank settings that share _lib. This writes 16
        ' records every time, which matches the fixed 16 reads in GetFromFile, but it also changes
        ' Settings as a side effect of saving.
        For c = 0 To 15
            If Settings(c) Is Nothing Then
                Settings(c) = New csAlchemyMemoryLS_ALCHEMY_FILE_LANG_SETTING_ITEM_STRUCT
                Settings(c)._lib = _lib
            End If
            Settings(c).WriteToFile(Filenum)
        Next c
        FilePut(Filenum, Reserved1)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Reserved2)
        FilePutObject(Filenum, Reserved3)
        FilePutObject(Filenum, Reserved4)
        FilePutObject(Filenum, Reserved5)
    End Sub
    ''' <summary>
    ''' Reads the Count, then the array header, then one item for each index from lb to ub, then the
    ''' 16 settings. Any existing items and settings are replaced.
    ''' </summary>
    Public Sub GetFromFile(ByVal Filenum As Integer)
        FileGet(Filenum, Count)
        Dim lb As Integer
        Dim ub As Integer
        _lib.GetSingleDimensionArrayHeader(Filenum, lb, ub)
        ' A negative lb is rejected. ub = lb - 1 is allowed and means no items; for example, lb 1
        ' and ub 0 leave the loop empty. ub is also capped at the bytes left in the file, so a
        ' corrupt header cannot make ReDim allocate far more elements than the file could supply.
        If lb < 0 OrElse ub < lb - 1 OrElse ub > LOF(Filenum) - Loc(Filenum) Then
            Throw New System.IO.InvalidDataException("Invalid array bounds in file.")
        End If
        ' The array always starts at 0, so indices below lb stay Nothing. In the example above, a
        ' header of 1 to 3 gives Item(0 To 3) with Item(0) empty.
        ReDim Item(0 To ub)
        For c = lb To ub
            Item(c) = New csAlchemyMemoryLS_ALCHEMY_FILE_LANG_ITEM_STRUCT
            Item(c)._lib = _lib
            Item(c).GetFromFile(Filenum)
        Next c
        For c = 0 To 15
            Settings(c) = New csAlchemyMemoryLS_ALCHEMY_FILE_LANG_SETTING_ITEM_STRUCT
            Settings(c)._lib = _lib
            Settings(c).GetFromFile(Filenum)
        Next c
    End Sub
End Class

''' <summary>
''' Holds one module record: an Integer Id, six strings, two Object fields and a Date, stored in
''' that order.
''' </summary>
Friend Class csAlchemyMemoryLS_ALCHEMY_MODULE_ITEM_STRUCT

    Public Id As Integer
    Public Description As String
    Public ControlTag As String
    Public ProductIDScript As String
    Public Password As String
    Public Attributes As String
    Public Comments As String
    Public Reserved1
    Public Reserved2
    Public Reserved3 As Date

    Public _lib As csAlchemyMemoryFileLib

    Public Sub WriteToFile(ByVal Filenum As Integer)
        FilePut(Filenum, Id)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Description)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, ControlTag)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, ProductIDScript)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Password)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Attributes)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Comments)
        FilePutObject(Filenum, Reserved1)
        FilePutObject(Filenum, Reserved2)
        FilePut(Filenum, Reserved3)
    End Sub
    Public Sub GetFromFile(ByVal Filenum As Integer)
        FileGet(Filenum, Id)
        Description = _lib.GetStringFromBinaryOpenedFile(Filenum)
        ControlTag = _lib.GetStringFromBinaryOpenedFile(Filenum)
        ProductIDScript = _lib.GetStringFromBinaryOpenedFile(Filenum)
        Password = _lib.GetStringFromBinaryOpenedFile(Filenum)
        Attributes = _lib.GetStringFromBinaryOpenedFile(Filenum)
        Comments = _lib.GetStringFromBinaryOpenedFile(Filenum)
        FileGetObject(Filenum, Reserved1)
        FileGetObject(Filenum, Reserved2)
        FileGet(Filenum, Reserved3)
    End Sub
End Class
''' <summary>
''' Holds the module list together with nine reserved trailing fields. Here, unlike the language
''' container, the header is built from Count itself.
''' </summary>
Friend Class csAlchemyMemoryLS_ALCHEMY_MODULE_STRUCT
    Public Count As Integer
    Public Item() As csAlchemyMemoryLS_ALCHEMY_MODULE_ITEM_STRUCT
    Public Reserved1
    Public Reserved2
    Public Reserved3
    Public Reserved4
    Public Reserved5
    Public Reserved6
    Public Reserved7 As Date
    Public Reserved8 As Date
    Public Reserved9 As String

    Private _lib As csAlchemyMemoryFileLib
    Public Sub New(ByRef xLib As csAlchemyMemoryFileLib)
        _lib = xLib
    End Sub

    Public Sub WriteToFile(ByVal Filenum As Integer)
        FilePut(Filenum, Count)
        ' The header says 1 to Count, and the loop indexes Item(1) to Item(Count) directly. Item
        ' must therefore have at least Count + 1 elements, with every one from 1 to Count set;
        ' Item(0) is never written.
        _lib.WriteSingleDimensionArrayHeader(Filenum, 1, Count)
        For c = 1 To Count
            ' _lib is assigned just before writing, because module items have no constructor that
            ' sets it.
            Item(c)._lib = _lib
            Item(c).WriteToFile(Filenum)
        Next c
        FilePutObject(Filenum, Reserved1)
        FilePutObject(Filenum, Reserved2)
        FilePutObject(Filenum, Reserved3)
        FilePutObject(Filenum, Reserved4)
        FilePutObject(Filenum, Reserved5)
        FilePutObject(Filenum, Reserved6)
        FilePut(Filenum, Reserved7)
        FilePut(Filenum, Reserved8)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Reserved9)
    End Sub
    ''' <summary>
    ''' The Count read here and the header bounds are not checked against each other. The loop uses
    ''' only lb and ub.
    ''' </summary>
    Public Sub GetFromFile(ByVal Filenum As Integer)
        FileGet(Filenum, Count)
        Dim lb As Integer
        Dim ub As Integer
        _lib.GetSingleDimensionArrayHeader(Filenum, lb, ub)
        ' This is the same bounds check as the language reader: lb is not negative, an empty range
        ' is allowed, and ub cannot exceed the bytes left in the file.
        If lb < 0 OrElse ub < lb - 1 OrElse ub > LOF(Filenum) - Loc(Filenum) Then
            Throw New System.IO.InvalidDataException("Invalid array bounds in file.")
        End If
        ReDim Item(0 To ub)
        For c = lb To ub
            Item(c) = New csAlchemyMemoryLS_ALCHEMY_MODULE_ITEM_STRUCT
            Item(c)._lib = _lib
            Item(c).GetFromFile(Filenum)
        Next c
        FileGetObject(Filenum, Reserved1)
        FileGetObject(Filenum, Reserved2)
        FileGetObject(Filenum, Reserved3)
        FileGetObject(Filenum, Reserved4)
        FileGetObject(Filenum, Reserved5)
        FileGetObject(Filenum, Reserved6)
        FileGet(Filenum, Reserved7)
        FileGet(Filenum, Reserved8)
        Reserved9 = _lib.GetStringFromBinaryOpenedFile(Filenum)
    End Sub
End Class

#End Region
#Region "LICENSOR LICENSE KEYS (.LK)"
''' <summary>
''' Holds the header of the product file: two tag strings and one reserved Object.
''' </summary>
Friend Class csAlchemyMemoryLS_ALCHEMY_PRODUCT_HEADER_STRUCT
    Public HeaderTag As String = ""
    Public Version As String = ""
    Public Reserved


    Private _lib As csAlchemyMemoryFileLib
    Public Sub New(ByRef xLib As csAlchemyMemoryFileLib)
        _lib = xLib
    End Sub

    Public Sub WriteToFile(ByVal Filenum As Integer)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, HeaderTag)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Version)
        FilePutObject(Filenum, Reserved)
    End Sub
    Public Sub GetFromFile(ByVal Filenum As Integer)

        HeaderTag = _lib.GetStringFromBinaryOpenedFile(Filenum)
        Version = _lib.GetStringFromBinaryOpenedFile(Filenum)

        FileGetObject(Filenum, Reserved)
    End Sub
End Class
''' <summary>
''' Holds one reserved product entry: three strings, two Booleans, a Date and an Object array.
''' </summary>
Friend Class csAlchemyMemoryLS_ALCHEMY_PRODUCT_RESERVE_ITEM_STRUCT
    Public Code As String
    Public Description As String
    Public Buffer As String
    Public Reserve1 As Boolean
    Public Reserve2 As Boolean
    Public Reserve3 As Date
    ''' <summary>
    ''' The bound 10 gives indices 0 to 10. Both loops use only 1 to 10, so Reserve4(0) is never
    ''' stored or loaded.
    ''' </summary>
    Public Reserve4(10)


    Private _lib As csAlchemyMemoryFileLib

    Public Sub New(ByRef xLib As csAlchemyMemoryFileLib)
        _lib = xLib
    End Sub

    Public Sub WriteToFile(ByVal Filenum As Integer)

        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Code)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Description)
        _lib.PutStringToBinaryOpenedFileVB6Style(Filenum, Buffer)
        FilePut(Filenum, Reserve1)
        FilePut(Filenum, Reserve2)
        FilePut(Filenum, Reserve3)
        For c = 1 To 10
            FilePutObject(Filenum, Reserve4(c))
        Next c
    End Sub
    Public Sub GetFromFile(ByVal Filenum As Integer)

        Code = _lib.GetStringFromBinaryOpenedFile(Filenum)
        Description = _lib.GetStringFromBinaryOpenedFile(Filenum)
        Buffer = _lib.GetStringFromBinaryOpenedFile(Filenum)
        FileGet(Filenum, Reserve1)
        FileGet(Filenum, Reserve2)
        FileGet(Filenum, Reserve3)

        For c = 1 To 10
            FileGetObject(Filenum, Reserve4(c))
        Next c
    End Sub
End Class
''' <summary>
''' Holds a Count, a Max and an optional item array. A Short flag after Max tells the reader whether
''' item records follow.
''' </summary>
Friend Class csAlchemyMemoryLS_ALCHEMY_PRODUCT_RESERVE_STRUCT
    Public Count As Integer
    Public Max As Integer
    Public Item() As csAlchemyMemoryLS_ALCHEMY_PRODUCT_RESERVE_ITEM_STRUCT

    Private _lib As csAlchemyMemoryFileLib
    Public Sub New(ByRef xLib As csAlchemyMemoryFileLib)
        _lib = xLib
    End Sub

    ''' <summary>
    ''' The flag is always written as 0 and Item is never written. The file therefore holds only
    ''' Count, Max and the zero flag.
    ''' </summary>
    Public Sub WriteToFile(ByVal Filenum As Integer)
        FilePut(Filenum, Count)
        FilePut(Filenum, Max)

        Dim i As Short = 0
        FilePut(Filenum, i)
    End Sub
    Public Sub GetFromFile(ByVal Filenum As Integer)
        FileGet(Filenum, Count)
        FileGet(Filenum, Max)

        Dim i As Short
        FileGet(Filenum, i)
        ' If the flag is 0, Item is left as it was. Any other value causes Max + 1 records to be
        ' read into indices 0 to Max; for example, Max = 2 reads three records into Item(0),
        ' Item(1) and Item(2).
        If i = 0 Then
        Else
            ' Only the upper bound is checked against the bytes left in the file. This stops a
            ' corrupt Max from forcing a huge allocation.
            If Max > LOF(Filenum) - Loc(Filenum) Then
                Throw New System.IO.InvalidDataException("Invalid array bounds in file.")
            End If
            ReDim Item(0 To Max)
            For c = 0 To Max
                'ensure each item element is present first
                Item(c) = New csAlchemyMemoryLS_ALCHEMY_PRODUCT_RESERVE_ITEM_STRUCT(_lib)
                Item(c).GetFromFile(Filenum)
            Next c
        End If
    End Sub
End Class
#End Region
