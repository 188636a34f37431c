Imports Microsoft.VisualBasic
Imports System.IO

Namespace ImportExport

''' <summary>
''' These are shared helpers that read and write the Visual Basic 6 binary layout through
''' BinaryReader and BinaryWriter, which are little-endian.
''' </summary>
Public Class VbDataReader

    'readString(br)
    'Reads a String from reader in Visual Basic 6 format:
    'First two bytes contains the length of the string as an Int16
    'Next bytes contain the string
    'If string is longer than Int16.MaxValue, then:
    'First two bytes will contain 0xFFFF = -1,
    'Next 4 bytes contain the length of the string as an Int32,
    'Next bytes contain the string

    Public Shared Function readString(ByVal br As BinaryReader) As String
        Dim bytelength As Integer
        bytelength = br.ReadInt16()
        If bytelength = -1 Then
            bytelength = br.ReadInt32() 'if -1 next bytes contain len
        End If
        ' On seekable streams the length is clipped to the bytes left, so a truncated file gives a
        ' shorter string. Example: a length of 500 with 120 bytes left reads 120 bytes.
        If bytelength > 0 AndAlso br.BaseStream.CanSeek Then
            Dim remaining As Long = br.BaseStream.Length - br.BaseStream.Position
            If bytelength > remaining Then
                bytelength = CInt(Math.Max(0L, remaining))
            End If
        End If
        ' ASCII decoding turns every byte above 127 into "?".
        Return System.Text.Encoding.ASCII.GetString(br.ReadBytes(bytelength))
    End Function
    Public Shared Function readShort(ByVal br As BinaryReader) As Short
        Return (br.ReadInt16())
    End Function
    'readInt(br)
    'Reads an Int32 from binaryreader in Visual Basic 6 format:
    '4 bytes contains an Int32
    Public Shared Function readInt(ByVal br As BinaryReader) As Integer
        Return br.ReadInt32()
    End Function
    Public Shared Function readDouble(ByVal br As BinaryReader) As Double
        Return br.ReadDouble()
    End Function
    Public Shared Function readSingle(ByVal br As BinaryReader) As Single
        Return br.ReadSingle()
    End Function
    'readDate(br)
    'Reads a Date from  binaryreader In Visual Basic 6 format:
    '8 bytes date in the Visual Basic 6 OLE date format
    '(not viewable in the Immediate Window of Visual Basic 6)
    'Like in Visual Basic 6, it is represented internally in Visual Basic .NET
    'as a Double that is interpreted as a number of days
    'This class returns it as a System.DateTime that represents it as .NET date
    Public Shared Function readDate(ByVal br As BinaryReader) As DateTime
        Return DateTime.FromOADate(br.ReadDouble())
    End Function
    'readLong(br)
    'Reads an Int64 from  binaryreader In Visual Basic 6 format:
    '8 bytes contains an Int64
    Public Shared Function readLong(ByVal br As BinaryReader) As Long
        Return br.ReadInt64()
    End Function
    'readBool(br)
    'Reads a Bool from  binaryreader In Visual Basic 6 format:
    '2 bytes containing the number 0 = False, Else True
    Public Shared Function readBool(ByVal br As BinaryReader) As Boolean
        ' Any nonzero value reads as True, so a VB6 True of -1 and the 1 written by write(Boolean)
        ' both match.
        Return (br.ReadInt16() <> 0)
    End Function
    'readVariant(br) As Object
    'Reads a Variant from  binaryreader In Visual Basic 6 format
    '(a 2-bytes VarType_ENUM followed by the data)
    Public Shared Function readVariant(ByVal br As BinaryReader) As Object
        Dim availType As Short
        Dim retObj As Object

        availType = br.ReadInt16()

        ' Code 2 reads 4 bytes and code 3 reads 8 bytes, matching writeVariant. Codes 12, 13,
        ' &H2000 and unknown codes return Nothing and read no payload.
        Select Case availType
            Case 0  'vbEmpty
                retObj = Nothing

            Case 1  'vbNull
                retObj = Nothing

            Case 2  'vbInteger
                retObj = readInt(br)

            Case 3  'vbLong
                retObj = readLong(br)

            Case 4  'vbSingle
                retObj = readSingle(br)

            Case 5  'vbDouble
                retObj = readDouble(br)

            Case 6  'vbCurrency
                retObj = Nothing

            Case 7  'vbDate
                retObj = readDate(br)

            Case 8  'vbString
                retObj = readString(br)

            Case 9  'vbObject
                retObj = Nothing

            Case 10 'vbError
                retObj = Nothing

            Case 11 'vbBoolean
                retObj = readBool(br)

            Case 12 'vbVariant
            Case 13 'vbDataObject

            Case 14 'vbDecimal
                retObj = Nothing

            Case 17 'vbByte
                retObj = br.ReadByte()

            Case &H2000 'vbArray
            Case Else

        End Select

        readVariant = retObj
    End Function


    'getArrayBounds(br, lBound, uBound)
    'reads a one dimensional BinaryReader
    'used with writeArrayBounds to read/write array bounds of a one dimensional array to the file
    Public Shared Sub getArrayBounds(ByVal br As BinaryReader, ByRef lBound As Integer, ByRef uBound As Integer)
        Dim availType As Int16

        availType = readShort(br)
        ' Only 0 means empty. Any other marker is followed by uBound and then lBound.
        If availType = 0 Then
            '  Empty array
            lBound = -1
            uBound = -1
        Else
            uBound = br.ReadInt32()
            lBound = br.ReadInt32()
        End If
    End Sub

    'writeString(val, bw)
    'Writes a String to a binary file in Visual Basic 6 format:
    'First two bytes contains the length of the string as an Int16
    'Next bytes contain the string
    'If string is longer than Int16.MaxValue, then:
    'First two bytes will contain 0xFFFF = -1,
    'Next 4 bytes contain the length of the string as an Int32,
    'Next bytes contain the string

    Public Shared Sub writeString(ByVal val As String, ByVal bw As BinaryWriter)
        Dim strlen As Integer

        strlen = val.Length
        ' 32767 characters still use the short form. From 32768 on, -1 is written and then the
        ' Int32 length.
        If strlen > Int16.MaxValue Then
            bw.Write(CShort(-1))
            bw.Write(strlen)
        Else
            bw.Write(CShort(strlen))
        End If
        bw.Write(System.Text.Encoding.ASCII.GetBytes(val))
    End Sub

    'write(val, bw)
    'Writes the specified val parameter to a binary file in Visual Basic 6 format:
    '2 bytes contains a Short
    Public Shared Sub write(ByVal val As Short, ByVal bw As BinaryWriter)
        bw.Write(val)
    End Sub

    'write(val, bw)
    'Writes the specified varparameter to a binary file in Visual Basic 6 format:
    '4 bytes contains an Int32
    Public Shared Sub write(ByVal val As Int32, ByVal bw As BinaryWriter)
        bw.Write(val)
    End Sub

    'write(val, bw)
    'Writes the specified val parameter to a binary file in Visual Basic 6 format:
    '8 bytes contains an Int64 number
    Public Shared Sub write(ByVal val As Int64, ByVal bw As BinaryWriter)
        bw.Write(val)
    End Sub

    'write(val, bw)
    'Writes the specified val parameter to a binary file in Visual Basic 6 format:
    '4 bytes Single number
    Public Shared Sub write(ByVal val As Single, ByVal bw As BinaryWriter)
        bw.Write(val)
    End Sub

    'write(val, bw)
    'Writes the specified val parameter to a binary file in Visual Basic 6 format:
    '8 bytes Double number
    Public Shared Sub write(ByVal val As Double, ByVal bw As BinaryWriter)
        bw.Write(val)
    End Sub


    'writeDate(val, bw)
    'Writes the specified val date parameter as a date to a binary file in Visual Basic 6 format:
    '8 bytes date in OLE date format
    'val is internally represented like in Visual Basic 6 as a number of days, that's it's a double.
    'val is a System.DateTime here (VB6 Date represented as .NET DateTime)
    Public Shared Sub writeDate(ByVal val As DateTime, ByVal bw As BinaryWriter)
        bw.Write(val.ToOADate())
    End Sub

    'write(val, bw)
    'Writes the specified val parameter to a binary file in Visual Basic 6 format:
    '2 bytes containing the number 0 for False, nonzero for True
    Public Shared Sub write(ByVal val As Boolean, ByVal bw As BinaryWriter)
        If (val) Then
            bw.Write(CShort(1))
        Else
            bw.Write(CShort(0))
        End If
    End Sub

    'writeVariant(val, bw)
    'Writes the specified val parameter to a binary file as a VarType that is not an Array
    '2 bytes containing the VarType followed by the datatype in Visual Basic 6 format
    Public Shared Sub writeVariant(ByVal val As Object, ByVal bw As BinaryWriter)
        ' Nothing writes code 0 with no payload. Types are matched by runtime type name. Int16 is
        ' written as code 2. Any other type not listed, such as Decimal, writes code 0 with no payload.
        If (val Is Nothing) Then
            bw.Write(CShort(0))
        Else
            Dim sLConvert As String = val.GetType().Name

            Select Case (sLConvert)
                Case "Int32"
                    bw.Write(CShort(2))
                    bw.Write(CInt(val))
                Case "Int64"
                    bw.Write(CShort(3))
                    bw.Write(CLng(val))
                Case "Single"
                    bw.Write(CShort(4))
                    bw.Write(CSng(val))
                Case "Double"
                    bw.Write(CShort(5))
                    bw.Write(CDbl(val))
                Case "DateTime"
                    bw.Write(CShort(7))
                    writeDate(CDate(val), bw)
                Case "String"
                    bw.Write(CShort(8)) 'vbString
                    writeString(CStr(val), bw)
                Case "Boolean"
                    bw.Write(CShort(11))
                    write(CBool(val), bw)
                Case "Byte"
                    bw.Write(CShort(17))
                    bw.Write(CByte(val))
                Case "Int16"
                    bw.Write(CShort(2))
                    bw.Write(CInt(val))
                Case Else
                    bw.Write(CShort(0))
            End Select
        End If
    End Sub

    'writeArrayBounds(lBound, uBound, bw)
    'Writes the lower bound and upper bound of a one dimensional array to a binary file in Visual Basic 6 format:
    '2 bytes containing the VariantType followed by
    '4 bytes containing an Int32 number for the upper bound
    'and 4 bytes containing an Int32 number for the lower bound
    Public Shared Sub writeArrayBounds(ByVal lBound As Integer, ByVal uBound As Integer, ByVal bw As BinaryWriter)
        'writer rules:
        'lower bound contains -1 then array is empty
        'else is an array of one dimension
        If (lBound = -1) Then
            '  Empty array
            write(CShort(0), bw)
        Else
            ' Only an lBound of -1 marks an empty array. uBound is written before lBound to match
            ' getArrayBounds.
            write(CShort(1), bw)  'vt
            write(uBound, bw)
            write(lBound, bw)
        End If
    End Sub
End Class
End Namespace
