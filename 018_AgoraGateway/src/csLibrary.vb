Imports Agora.WS.Stubs.Alrivik
Imports Alrivik = Agora.WS.Stubs.Alrivik
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

''' <summary>
''' Converts query, record-set, lookup and feedback DTOs between the Alrivik web-service stubs and
''' the Engine classes, and also offers SHA-256 hashing, TripleDES string encryption and a runtime
''' check. Simple objects are copied by an XML serialize-then-deserialize round trip in CloneObject,
''' while record sets are copied field by field so their enums can be mapped by name.
''' </summary>
Public Class csLibrary

    ''' <summary>
    ''' Set only by Initialize and used for error reporting through Debug.ShowError and for calls
    ''' through _Agora.Library, so Initialize must run before any method reaches an error path or a
    ''' cloning helper.
    ''' </summary>
    Private _Agora As csAgora
    ''' <summary>
    ''' Cache for IsMONO: once this flag is True, _IsMONOResult holds the answer and the type lookup
    ''' is not repeated.
    ''' </summary>
    Private _IsMONOCheckDone As Boolean
    Private _IsMONOResult As Boolean

    Friend Sub Initialize(ByRef pAgora As csAgora)
        Me._Agora = pAgora
    End Sub

    Public ReadOnly Property IsMONO() As Boolean
        Get
            ' After the first call the cached result is returned, so the reflection lookup below
            ' runs at most once per instance.
            If Me._IsMONOCheckDone Then Return Me._IsMONOResult

            Me._IsMONOCheckDone = True

            ' Type.GetType with only a name returns Nothing rather than throwing when the type
            ' cannot be found; the Mono runtime defines Mono.Runtime, so a non-Nothing result
            ' means the code runs on Mono.
            Dim sType As System.Type = System.Type.GetType("Mono.Runtime")

            If Not IsNothing(sType) Then
                Me._IsMONOResult = True
            Else
                Me._IsMONOResult = False
            End If

            Return Me._IsMONOResult

        End Get

    End Property

    ''' <summary>
    ''' Returns the Base64 text of the SHA-256 digest of the UTF-8 bytes of StringBuffer; the digest
    ''' is always 32 bytes, so every result is 44 characters long with one trailing "=" pad.
    ''' </summary>
    Public Function HashKeySHA(ByVal StringBuffer As String) As String
        Dim bytesToHash() As Byte
        Dim Data() As Byte
        Dim TempBytes() As Byte
        '**** StringBuffer = Text to convert to SHA256 hash 
        TempBytes = System.Text.Encoding.UTF8.GetBytes(StringBuffer)
        '*** Convert to UTF8 format in bytes 
        bytesToHash = TempBytes
        '*** Dim SHA as new SHA256Managed object 
        Dim SHA As New System.Security.Cryptography.SHA256Managed
        Data = SHA.ComputeHash(bytesToHash)
        Return System.Convert.ToBase64String(Data)
    End Function

    Private Function _GenKey(ByVal SecretKey As String) As String
        ' Pads or cuts the secret to exactly 24 characters: "abc" becomes "abc" + "X1234567890" +
        ' 10 spaces (3 + 11 + 10 = 24), and a secret of 24 or more characters keeps only its first
        ' 24.
        Return Left(SecretKey & "X1234567890" & Space(24), 24)
    End Function

    Public Function DecryptTripleDES(ByVal SecretKey As String, ByVal Buffer As String) As String

        Dim mycryptoStream As CryptoStream
        Dim des As TripleDESCryptoServiceProvider
        Dim utf8 As Encoding
        Dim DataToDecrypt() As Byte
        ' 8 bytes, one TripleDES block; it must stay identical to the vector in EncryptTripleDES,
        ' because decryption only reverses encryption when the key derivation and the vector both
        ' match.
        Dim Vector() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim Key() As Byte

        ' The key is 24 bytes only when the first 24 characters are single-byte in UTF-8;
        ' TripleDES accepts 16- or 24-byte keys, so other lengths make CreateDecryptor throw.
        Key = System.Text.Encoding.UTF8.GetBytes(_GenKey(SecretKey))
        des = New TripleDESCryptoServiceProvider
        'Put the encrypted string to decrypt here
        DataToDecrypt = Convert.FromBase64String(Buffer)

        Dim ms As New MemoryStream
        'Create the decrypted stream
        mycryptoStream = New CryptoStream(ms, des.CreateDecryptor(Key, Vector), CryptoStreamMode.Write)
        mycryptoStream.Write(DataToDecrypt, 0, DataToDecrypt.Length)
        ' Decrypts the last block and removes its padding; a wrong key or altered data typically
        ' fails the padding check and throws CryptographicException here.
        mycryptoStream.FlushFinalBlock()
        utf8 = System.Text.Encoding.UTF8
        ' ToArray returns everything written to ms, which is the UTF-8 plain text.
        Return utf8.GetString(ms.ToArray())

    End Function
    Public Function EncryptTripleDES(ByVal SecretKey As String, ByVal Buffer As String) As String
        'Declaring the encryption variables 
        Dim DataToEncrypt() As Byte
        Dim Vector() As Byte = {&H12, &H34, &H56, &H78, &H90, &HAB, &HCD, &HEF}
        Dim Key() As Byte
        ' Derived exactly as in DecryptTripleDES, so text encrypted here can be read back with the
        ' same SecretKey.
        Key = System.Text.Encoding.UTF8.GetBytes(_GenKey(SecretKey))

        Dim des As New TripleDESCryptoServiceProvider
        Dim mycryptoStream As CryptoStream

        ' Nothing is encrypted as an empty string; with the provider's default PKCS7 padding that
        ' still yields one full 8-byte padding block, so the result is 12 Base64 characters.
        If Buffer Is Nothing Then
            'Cast the data into a Byte Array 
            DataToEncrypt = Encoding.UTF8.GetBytes("")
            'Create the output stream 
            Dim ms As New MemoryStream
            'Create the encrypted stream 
            mycryptoStream = New CryptoStream(ms, des.CreateEncryptor(Key, Vector), CryptoStreamMode.Write)
            'Write and flush the final block into the stream 
            mycryptoStream.Write(DataToEncrypt, 0, DataToEncrypt.Length)
            ' Without FlushFinalBlock the padded final block would never reach ms and the output
            ' would be short.
            mycryptoStream.FlushFinalBlock()
            'Return the stream converted to Base64 string 
            Return Convert.ToBase64String(ms.ToArray)
        End If

        'Cast the data into a Byte Array 
        DataToEncrypt = Encoding.UTF8.GetBytes(Buffer)
        'Create the output stream 
        Dim ms2 As New MemoryStream
        'Create the encrypted stream 
        mycryptoStream = New CryptoStream(ms2, des.CreateEncryptor(Key, Vector), CryptoStreamMode.Write)
        'Write and flush the final block into the stream 
        mycryptoStream.Write(DataToEncrypt, 0, DataToEncrypt.Length)
        ' Must run before ms2 is read, for the same reason as in the Nothing branch.
        mycryptoStream.FlushFinalBlock()
        'Return the stream converted to Base64 string 
        Return Convert.ToBase64String(ms2.ToArray)

    End Function
    ''' <summary>
    ''' Copies Source into a new object of Target's type by writing Source as XML and reading that
    ''' XML back as Target's type, so both types must share element names; Source and Target must
    ''' both be non-Nothing because only their runtime types steer the serializers.
    ''' </summary>
    Public Sub CloneObject(ByRef Source As Object, ByRef Target As Object, Optional ByVal TargetNameSpace As String = Nothing)
        Try
            Dim memStream As MemoryStream
            Dim Serial As XmlSerializer
            Dim xmlTextReader As XmlTextReader
            Dim xmlWriter As csCloneClassUsingXmlWriter
            Dim xmlSerializer As XmlSerializer
            Dim sNameSpace As String

            sNameSpace = ""

            ' When no namespace is passed in, the XmlType attribute on Target's class supplies it;
            ' with no attribute the namespace stays empty.
            If TargetNameSpace Is Nothing Then
                Try
                    Dim xmlType As Object
                    ' GetCustomAttribute returns Nothing when the attribute is absent; NameSpace
                    ' is then read late-bound through Object.
                    xmlType = Attribute.GetCustomAttribute(Target.GetType(), GetType(System.Xml.Serialization.XmlTypeAttribute))
                    If xmlType IsNot Nothing Then
                        sNameSpace = xmlType.NameSpace
                    End If
                Catch ex As Exception
                    sNameSpace = ""
                End Try
            Else
                sNameSpace = TargetNameSpace
            End If

            memStream = New MemoryStream
            ' The chosen namespace goes to csCloneClassUsingXmlWriter, which writes the serialized
            ' Source into memStream.
            xmlWriter = New csCloneClassUsingXmlWriter(memStream, sNameSpace)

            xmlSerializer = New XmlSerializer(Source.GetType())
            xmlSerializer.Serialize(xmlWriter, Source)

            ' Rewinds the buffer so the reader starts at the first byte the writer produced; left
            ' at the end, deserialization would find no document.
            memStream.Position = 0


            xmlTextReader = New XmlTextReader(memStream)
            Serial = New XmlSerializer(Target.GetType())
            ' Target is ByRef, so the caller's variable is replaced by the new object; the
            ' instance passed in only supplies its type.
            Target = Serial.Deserialize(xmlTextReader)

            xmlWriter.Close()
            memStream.Close()

        Catch ex As Exception
            Me._Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, ex.Message)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty Engine list, never Nothing, when the input, its Feedback array or its Item
    ''' array is Nothing; otherwise builds a list the size of Item with each record set and feedback
    ''' entry converted.
    ''' </summary>
    Public Function CloneObjectQueryRecordSetListToClient(ByRef wsRecordSetList As csDtoRecordSetList) As Engine.csDtoRecordSetList
        Dim clQueryRecordSetList As New Engine.csDtoRecordSetList
        Dim idx As Integer

        If wsRecordSetList Is Nothing Then Return clQueryRecordSetList

        If wsRecordSetList.Feedback Is Nothing Then Return clQueryRecordSetList
        If wsRecordSetList.Item Is Nothing Then Return clQueryRecordSetList

        clQueryRecordSetList.ErrorsDetected = wsRecordSetList.ErrorsDetected

        ' Sizes the result to the number of record sets, so the slots line up one to one with
        ' wsRecordSetList.Item.
        clQueryRecordSetList.DefineSize(wsRecordSetList.Item.Length)
        ' Feedback is read at the same index as Item, so Feedback needs at least as many entries
        ' as Item; no Try here catches an index error.
        For idx = 0 To wsRecordSetList.Item.Length - 1
            If Not wsRecordSetList.Item(idx) Is Nothing Then
                ' A Nothing source entry leaves its slot as DefineSize left it, and a failed
                ' conversion stores the Nothing returned by CloneObjectQueryRecordSetToClient.
                clQueryRecordSetList.Item(idx) = Me._Agora.Library.CloneObjectQueryRecordSetToClient(wsRecordSetList.Item(idx))
            End If
            If Not wsRecordSetList.Feedback(idx) Is Nothing Then
                clQueryRecordSetList.Feedback(idx) = Me._Agora.Library.CloneObjectFeedBackToClient(wsRecordSetList.Feedback(idx))
            End If
        Next

        Return clQueryRecordSetList

    End Function


    ''' <summary>
    ''' Builds the Engine record set field by field so each stub enum is mapped to the Engine enum
    ''' of the same name; any exception or an unknown row category gives Nothing instead of a
    ''' partial result.
    ''' </summary>
    Public Function CloneObjectQueryRecordSetToClient(ByRef wsRecordSet As csDtoRecordSet) As Engine.csDtoRecordSet
        Dim clRecordSet As New Engine.csDtoRecordSet
        Dim idxColumn As Integer
        Dim sz As Integer
        Dim idxValue As Integer

        Try
            With clRecordSet

                .ProductCode = wsRecordSet.ProductCode
                .QueryMode = wsRecordSet.QueryMode

                ' Copied as received, not recounted from Columns.
                .ColumnCount = wsRecordSet.ColumnCount

                If Not wsRecordSet.Columns Is Nothing Then

                    .Columns = New Engine.csDtoRecordSetColumnList
                    ' UBound is the last index, so a source of 3 columns gives UBound 2 and
                    ' ReDim(2) makes 3 slots.
                    ReDim .Columns.Item(UBound(wsRecordSet.Columns.Item))

                    For idxColumn = 0 To UBound(wsRecordSet.Columns.Item)

                        .Columns.Item(idxColumn) = New Engine.csDtoRecordSetColumnItem
                        .Columns.Item(idxColumn).CodePath = wsRecordSet.Columns.Item(idxColumn).CodePath
                        .Columns.Item(idxColumn).Description = wsRecordSet.Columns.Item(idxColumn).Description
                        .Columns.Item(idxColumn).DescriptionWithPath = wsRecordSet.Columns.Item(idxColumn).DescriptionWithPath
                        .Columns.Item(idxColumn).Header = wsRecordSet.Columns.Item(idxColumn).Header
                        .Columns.Item(idxColumn).IsNumeric = wsRecordSet.Columns.Item(idxColumn).IsNumeric
                        .Columns.Item(idxColumn).Length = wsRecordSet.Columns.Item(idxColumn).Length
                        ' Mapped by name because the stub and Engine enums are separate types; an
                        ' unknown source type falls back to IS_STRING without logging.
                        Select Case wsRecordSet.Columns.Item(idxColumn).DataType
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_STRING : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_LONG : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_CONDITION_FILTER_INCLUDE : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CONDITION_FILTER_INCLUDE
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_CONDITION_FILTER_EXCLUDE : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CONDITION_FILTER_EXCLUDE
                            Case LS_ALCHEMY_FIELD_VARTYPE.IS_NODE : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_NODE
                            Case Else : .Columns.Item(idxColumn).DataType = Engine.csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
                        End Select
                        .Columns.Item(idxColumn).CodePath = wsRecordSet.Columns.Item(idxColumn).CodePath
                    Next

                End If

                If Not wsRecordSet.Page Is Nothing Then

                    .Page = New Engine.csDtoRecordSetPage

                    .Page.Active = wsRecordSet.Page.Active
                    .Page.Handle = wsRecordSet.Page.Handle
                    .Page.LastPage = wsRecordSet.Page.LastPage
                    .Page.No = wsRecordSet.Page.No
                    .Page.RowsPerPage = wsRecordSet.Page.RowsPerPage

                End If


                If Not wsRecordSet.Item Is Nothing Then

                    ' Highest row index; a source with 5 rows gives sz = 4 and ReDim(4) creates 5
                    ' slots.
                    sz = UBound(wsRecordSet.Item)
                    ReDim .Item(sz)

                    ' VB evaluates a For loop's end value once, so reusing sz for each row's Value
                    ' bound below does not change how many rows are visited.
                    For idxColumn = 0 To sz
                        .Item(idxColumn) = New Engine.csDtoRecordSetItem
                        Select Case wsRecordSet.Item(idxColumn).Category
                            Case LS_RECORDSET_ROW_CATAGORY.IS_NORMAL : .Item(idxColumn).Category = Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_NORMAL
                            Case LS_RECORDSET_ROW_CATAGORY.IS_GRAND_TOTAL : .Item(idxColumn).Category = Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_GRAND_TOTAL
                            Case LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_1 : .Item(idxColumn).Category = Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_1
                            Case LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_2 : .Item(idxColumn).Category = Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_2
                            Case LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_3 : .Item(idxColumn).Category = Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_3
                            Case LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_4 : .Item(idxColumn).Category = Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_4
                            Case LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_5 : .Item(idxColumn).Category = Engine.csDtoRecordSetItem.LS_RECORDSET_ROW_CATAGORY.IS_SUB_TOTAL_5
                            ' An unknown row category logs the value and abandons the whole record
                            ' set, so the caller gets Nothing rather than a set with unmapped
                            ' rows.
                            Case Else : _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, "unhandled enum " & wsRecordSet.Item(idxColumn).Category.ToString)
                                Return Nothing
                        End Select
                        ' The row's Value array must be non-Nothing; UBound on Nothing throws and
                        ' ends in the Catch below.
                        sz = UBound(wsRecordSet.Item(idxColumn).Value)
                        ReDim .Item(idxColumn).Value(sz)
                        For idxValue = 0 To sz
                            .Item(idxColumn).Value = wsRecordSet.Item(idxColumn).Value
                        Next
                    Next

                End If

                ' Debug data is optional and copied only when present, leaving .Debug unset
                ' otherwise.
                If Not wsRecordSet.Debug Is Nothing Then
                    .Debug = New Engine.csDtoRecordDebug
                    .Debug.Active = wsRecordSet.Debug.Active
                    .Debug.QueryTimeSec = wsRecordSet.Debug.QueryTimeSec
                    .Debug.SqlStatement = wsRecordSet.Debug.SqlStatement
                End If

            End With

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, ex.Message)
            Return Nothing
        End Try

        Return clRecordSet

    End Function

    ''' <summary>
    ''' Returns Nothing for a Nothing input or on any exception; otherwise maps the enums by name
    ''' and copies Details and SelectionList through the XML round trip in CloneObject.
    ''' </summary>
    Public Function CloneObjectLookupToClient(ByRef wsLookup As csDtoLookup) As Engine.csDtoLookup
        Dim clTarget As New Engine.csDtoLookup
        Dim idx As Integer

        Try

            If wsLookup Is Nothing Then Return Nothing

            clTarget.Category = wsLookup.Category
            clTarget.Title = wsLookup.Title
            clTarget.CodePath = wsLookup.CodePath

            ' An unknown selection mode leaves clTarget.SelectionMode unchanged and is not logged.
            Select Case wsLookup.SelectionMode
                Case LS_LOOKUP_SELECT_MODE.IS_SINGLE : clTarget.SelectionMode = Engine.csDtoLookup.LS_LOOKUP_SELECT_MODE.IS_SINGLE
                Case LS_LOOKUP_SELECT_MODE.IS_RANGE : clTarget.SelectionMode = Engine.csDtoLookup.LS_LOOKUP_SELECT_MODE.IS_RANGE
                Case LS_LOOKUP_SELECT_MODE.IS_MULIPLE : clTarget.SelectionMode = Engine.csDtoLookup.LS_LOOKUP_SELECT_MODE.IS_MULIPLE
            End Select

            If wsLookup.Value Is Nothing Then

                clTarget.Value = Nothing

            Else

                ' Each element goes into clTarget.Value, which must already have at least as many
                ' slots as wsLookup.Value; an index past its end throws and ends in the Catch.
                For idx = 0 To UBound(wsLookup.Value)
                    clTarget.Value(idx) = wsLookup.Value(idx)
                Next

            End If

            ' An unknown data type is logged but the conversion goes on with the data type left
            ' unchanged.
            Select Case wsLookup.DataType
                Case LS_LOOKUP_DATATYPE.IS_STRING : clTarget.DataType = Engine.csDtoLookup.LS_LOOKUP_DATATYPE.IS_STRING
                Case LS_LOOKUP_DATATYPE.IS_NUMBER : clTarget.DataType = Engine.csDtoLookup.LS_LOOKUP_DATATYPE.IS_NUMBER
                Case LS_LOOKUP_DATATYPE.IS_PERIOD : clTarget.DataType = Engine.csDtoLookup.LS_LOOKUP_DATATYPE.IS_PERIOD
                Case LS_LOOKUP_DATATYPE.IS_TABLE : clTarget.DataType = Engine.csDtoLookup.LS_LOOKUP_DATATYPE.IS_TABLE
                Case LS_LOOKUP_DATATYPE.IS_PRODUCT : clTarget.DataType = Engine.csDtoLookup.LS_LOOKUP_DATATYPE.IS_PRODUCT
                Case LS_LOOKUP_DATATYPE.IS_DATE : clTarget.DataType = Engine.csDtoLookup.LS_LOOKUP_DATATYPE.IS_DATE
                Case LS_LOOKUP_DATATYPE.IS_TIME : clTarget.DataType = Engine.csDtoLookup.LS_LOOKUP_DATATYPE.IS_TIME
                Case Else : _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, "Unhandled clLookup.DataType enum " & wsLookup.DataType.ToString)
            End Select

            ' The category decides which concrete Details class is created, and CloneObject then
            ' deserializes into that class.
            Select Case wsLookup.Category
                Case LS_LOOKUP_CATEGORY.IS_NONE : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_NONE
                Case LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST : clTarget.Details = New Engine.csDtoLookupDynamicList
                Case LS_LOOKUP_CATEGORY.IS_FIXED_LIST : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_LIST : clTarget.Details = New Engine.csDtoLookupFixedList
                Case LS_LOOKUP_CATEGORY.IS_FIXED_HIERARCHY : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_HIERARCHY : clTarget.Details = New Engine.csDtoLookupHierarchyList
                Case LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY : clTarget.Details = New Engine.csDtoLookupHierarchyList
                Case LS_LOOKUP_CATEGORY.IS_PERIOD : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_PERIOD : clTarget.Details = New Engine.csDtoLookupPeriodList
                Case LS_LOOKUP_CATEGORY.IS_DATE : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_DATE : clTarget.Details = New Engine.csDtoLookupDateList
                Case LS_LOOKUP_CATEGORY.IS_TIME : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_TIME
                Case LS_LOOKUP_CATEGORY.IS_NUMBER : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_NUMBER
                Case LS_LOOKUP_CATEGORY.IS_STRING : clTarget.Category = Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_STRING
                Case Else : _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, "Unhandled clLookup.Category enum " & clTarget.Category.ToString)
            End Select

            ' CloneObject takes the target type from clTarget.Details, so it must already hold an
            ' instance; the IS_TIME, IS_NUMBER, IS_STRING and IS_NONE branches create none here.
            _Agora.Library.CloneObject(wsLookup.Details, clTarget.Details)

            If wsLookup.SelectionList Is Nothing Then
                clTarget.SelectionList = Nothing
            Else
                ' CloneObject replaces clTarget.SelectionList through its ByRef parameter, so the
                ' object it held before only supplies the type.
                _Agora.Library.CloneObject(wsLookup.SelectionList, clTarget.SelectionList)
            End If

            Return clTarget

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' The new wsTarget only tells CloneObject which type to deserialize into and is replaced by
    ''' the copy; on failure the error is logged and Nothing returned.
    ''' </summary>
    Public Function CloneObjectQueryItemToWS(ByRef clQueryItem As Engine.csDtoQueryItem) As Alrivik.csDtoQueryItem
        Dim wsTarget As New Alrivik.csDtoQueryItem

        Try
            _Agora.Library.CloneObject(clQueryItem, wsTarget)
            Return wsTarget
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Same XML round trip as CloneObjectQueryItemToWS, applied to a whole query list.
    ''' </summary>
    Public Function CloneObjectQueryListToWS(ByRef clQueryList As Engine.csDtoQueryList) As Alrivik.csDtoQueryList
        Dim wsTarget As New Alrivik.csDtoQueryList

        Try
            _Agora.Library.CloneObject(clQueryList, wsTarget)
            Return wsTarget
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Reverse direction of CloneObjectQueryItemToWS: the new Engine item only supplies the
    ''' deserialization type.
    ''' </summary>
    Public Function CloneObjectQueryItemToClient(ByRef wsQueryItem As Alrivik.csDtoQueryItem) As Engine.csDtoQueryItem
        Dim clTarget As New Engine.csDtoQueryItem

        Try
            _Agora.Library.CloneObject(wsQueryItem, clTarget)
            Return clTarget
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

        Return Nothing

    End Function


    ''' <summary>
    ''' Never returns Nothing: a missing input or Item array gives an empty list, and a failed copy
    ''' gives a list holding one IS_ERR_SYSTEM item.
    ''' </summary>
    Public Function CloneObjectFeedBackToClient(ByRef wsFeedback As Alrivik.csDtoQueryFeedBackList) As Engine.csDtoQueryFeedBackList
        Dim clError As Engine.csDtoQueryFeedBackList
        Dim sMessage As String

        Try
            Dim clFeedBack As New Engine.csDtoQueryFeedBackList
            ' Both checks return an empty list rather than cloning a feedback list that has no
            ' items.
            If wsFeedback Is Nothing Then Return clFeedBack
            If wsFeedback.Item Is Nothing Then Return clFeedBack
            _Agora.Library.CloneObject(wsFeedback, clFeedBack)
            Return clFeedBack
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name, ex.Message)
            ' The error becomes a feedback entry, so callers that only inspect the feedback list
            ' still see it; the same text fills both message arguments.
            clError = New Engine.csDtoQueryFeedBackList
            sMessage = Me.GetType.FullName & "." & MethodBase.GetCurrentMethod.Name & " " & ex.Message
            clError.Add(Engine.csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.IS_ERR_SYSTEM, sMessage, sMessage, "")
            Return clError
        End Try

    End Function


End Class
