' Reads a backup file written in the VB6 binary layout through VbDataReader: first a header, then
' a task information list, then the task data with per-task schedule strings. loadFile picks the
' data layout from the header's version string. The current version is read as it is. Version
' 1.0.1 has no trailing misc string, so its tasks are copied into the current shape. Any other
' version is read in the current layout. For both non-current cases, each task's text is rewritten
' by Convert_Task_101_To_102. The result is left in the public Info and Data fields. The remaining
' helpers read and write strings, variants and array headers on files opened by number through
' FileGet/FilePut, using the same length-prefix layout as VbDataReader.
Imports System
Imports System.IO
Imports System.Text
Imports System.Runtime.CompilerServices

Namespace ImportExport
Public Class BackupFileDefinition
    ''' <summary>
    ''' This is the version string treated as current when loading, and every buffer that
    ''' Convert_Task_101_To_102 saves is stamped with it.
    ''' </summary>
    Private Const CURR_VERSION As String = "1.0.2"

    ''' <summary>
    ''' An empty value means no file has been chosen, and the parameterless loadFile then returns
    ''' False without touching the disk.
    ''' </summary>
    Private _file As String = ""
    ''' <summary>
    ''' Info and Data are replaced by loadFile. When a later read throws, Info may already hold the
    ''' new file's information while Data keeps its previous value or holds a partly built one.
    ''' </summary>
    Public Info As BackupFileInformation

    Public Data As BackupFileData

    Public Function getFile() As String
        Return _file
    End Function
    Public Sub setFile(ByVal filename As String)
        _file = filename
    End Sub

    Public Function loadFile() As Boolean
        If _file = "" Then Return False
        Return loadFile(_file)
    End Function
    ''' <summary>
    ''' Returns False when the file does not exist or when any read or conversion throws, because
    ''' the bare Catch swallows every exception; otherwise it returns True. The reader is closed in
    ''' Finally on every path.
    ''' </summary>
    Public Function loadFile(ByVal filename As String) As Boolean
        Dim br As BinaryReader = Nothing
        Dim handle As Int32
        Dim result As Boolean = True
        Dim data101 As BackupFileData101
        Dim Header As BackupFileHeader
        Dim iout As Int32
        Dim iin As Int32
        Try
            _file = filename
            If Not File.Exists(_file) Then Return False
            br = New BinaryReader(File.Open(filename, FileMode.Open, FileAccess.Read))
            Header = loadHeader(br)
            ' A header version of "1.0.1" takes the middle branch. Any other string, for example
            ' "1.0.0", falls to the last branch.
            If Header.version = CURR_VERSION Then
                Info = loadInfo(br)
                Data = loadData(br)
            ElseIf Header.version = "1.0.1" Then
                Info = loadInfo(br)
                data101 = loadData101(br)
                Data = New BackupFileData
                Data.taskCount = data101.taskCount
                ' This guards the copy loop. With uBound 3 the 1.0.1 array has four slots, so a
                ' taskCount of 3 passes, while 5 throws and the load ends in False.
                If Data.taskCount > data101.taskData.Length Then
                    Throw New InvalidDataException("Task count exceeds stored tasks")
                End If
                Data.taskDataMisc = ""
                ' ReDim to taskCount - 1 gives exactly taskCount slots. A taskCount of 0 gives an
                ' empty array, and the loop does not run.
                ReDim Data.taskData(Data.taskCount - 1)
                For iout = 0 To Data.taskCount - 1
                    Data.taskData(iout) = data101.taskData(iout)
                    ' loadData101 never fills the last slot of its array, so a copied entry can be
                    ' Nothing; such entries are skipped rather than converted.
                    If Data.taskData(iout) IsNot Nothing Then
                        Data.taskData(iout).taskData = Convert_Task_101_To_102(Data.taskData(iout).taskData)
                    End If
                Next iout
            Else
                Info = loadInfo(br)
                Data = loadData(br)
                ' The loop bound is taskCount as read from the file, not the array length, and
                ' each task's text is replaced in place.
                For iin = 0 To Data.taskCount - 1
                    Data.taskData(iin).taskData = Convert_Task_101_To_102(Data.taskData(iin).taskData)
                Next iin
            End If
        Catch
            result = False

        Finally
            If br IsNot Nothing Then
                br.Close()
            End If
            Microsoft.VisualBasic.FileClose(handle)
        End Try
        Return result
    End Function
    ''' <summary>
    ''' The field order is fixed by the file: version, creator, creation date, then description.
    ''' loadFile uses only the version.
    ''' </summary>
    Private Function loadHeader(ByVal br As BinaryReader) As BackupFileHeader
        Dim _head As New BackupFileHeader
        _head.version = VbDataReader.readString(br)
        _head.createdBy = VbDataReader.readString(br)
        _head.createdDate = VbDataReader.readDate(br)
        _head.description = VbDataReader.readString(br)

        Return _head
    End Function
    ''' <summary>
    ''' taskInfoCount is stored as read and is not compared with the array header that follows; the
    ''' entries are sized from uBound alone.
    ''' </summary>
    Private Function loadInfo(ByVal br As BinaryReader) As BackupFileInformation
        Dim _info As New BackupFileInformation
        Dim iO As Integer
        _info.taskInfoCount = VbDataReader.readInt(br)
        Dim lBound As Integer = 0
        Dim uBound As Integer = 0
        VbDataReader.getArrayBounds(br, lBound, uBound)
        checkArrayBound(br, uBound)
        ' ReDim x(uBound) makes uBound + 1 slots, but the loop fills only indexes 0 to uBound - 1.
        ' With uBound 2, slots 0 and 1 are set and slot 2 stays Nothing. An empty-array header
        ' gives uBound -1, which yields a zero-length array and no reads.
        ReDim _info.taskInfo(uBound)
        For iO = 0 To uBound - 1
            _info.taskInfo(iO) = New BackupFileInformationData
            _info.taskInfo(iO).description = VbDataReader.readString(br)
            _info.taskInfo(iO).createBy = VbDataReader.readString(br)
            _info.taskInfo(iO).modified = VbDataReader.readDate(br)
        Next
        Return _info
    End Function
    ''' <summary>
    ''' Same layout as loadData, except that no misc string follows the tasks.
    ''' </summary>
    Private Function loadData101(ByVal br As BinaryReader) As BackupFileData101
        Dim _data As New BackupFileData101
        Dim iO As Integer
        Dim iI As Integer
        Dim lBound As Integer = 0
        Dim uBound As Integer = 0
        Dim lboundSchedule As Integer = 0
        Dim uBoundSchedule As Integer = 0
        _data.taskCount = VbDataReader.readInt(br)
        VbDataReader.getArrayBounds(br, lBound, uBound)
        checkArrayBound(br, uBound)
        ReDim _data.taskData(uBound)
        For iO = 0 To uBound - 1
            _data.taskData(iO) = New BackupFileTask
            _data.taskData(iO).taskData = VbDataReader.readString(br)
            _data.taskData(iO).taskScheduleCount = VbDataReader.readInt(br)

            ' Each task carries its own array header for its schedule strings, read right after
            ' its schedule count. Its upper bound is used the same way as the outer one.
            VbDataReader.getArrayBounds(br, lboundSchedule, uBoundSchedule)
            checkArrayBound(br, uBoundSchedule)
            ReDim _data.taskData(iO).taskSchedules(uBoundSchedule)

            For iI = 0 To uBoundSchedule - 1

                _data.taskData(iO).taskSchedules(iI) = New BackupFileTaskSchedule
                _data.taskData(iO).taskSchedules(iI).taskScheduleData = VbDataReader.readString(br)
            Next

        Next
        Return _data
    End Function
    ''' <summary>
    ''' Each element needs at least a two-byte length prefix, so an upper bound larger than the
    ''' bytes left can never be satisfied. Rejecting it before ReDim keeps corrupt input from sizing
    ''' a huge array. The check is skipped for streams that cannot seek.
    ''' </summary>
    Private Shared Sub checkArrayBound(ByVal br As BinaryReader, ByVal uBound As Integer)
        If br.BaseStream.CanSeek AndAlso uBound > br.BaseStream.Length - br.BaseStream.Position Then
            Throw New InvalidDataException("Array bound exceeds file size")
        End If
    End Sub
    Private Function loadData(ByVal br As BinaryReader) As BackupFileData
        Dim _data As New BackupFileData
        Dim iO As Integer
        Dim iI As Integer
        Dim lBound As Integer = 0
        Dim uBound As Integer = 0
        Dim lboundSchedule As Integer = 0
        Dim uBoundSchedule As Integer = 0
        _data.taskCount = VbDataReader.readInt(br)
        VbDataReader.getArrayBounds(br, lBound, uBound)
        checkArrayBound(br, uBound)
        ReDim _data.taskData(uBound)
        For iO = 0 To uBound - 1
            _data.taskData(iO) = New BackupFileTask
            _data.taskData(iO).taskData = VbDataReader.readString(br)
            _data.taskData(iO).taskScheduleCount = VbDataReader.readInt(br)

            VbDataReader.getArrayBounds(br, lboundSchedule, uBoundSchedule)
            checkArrayBound(br, uBoundSchedule)
            ReDim _data.taskData(iO).taskSchedules(uBoundSchedule)

            For iI = 0 To uBoundSchedule - 1

                _data.taskData(iO).taskSchedules(iI) = New BackupFileTaskSchedule
                _data.taskData(iO).taskSchedules(iI).taskScheduleData = VbDataReader.readString(br)
            Next
        Next
        ' The misc string sits after all tasks and their schedules, so it must be the last read.
        _data.taskDataMisc = VbDataReader.readString(br)
        Return _data
    End Function


    ''' <summary>
    ''' Rebuilds one task's setup buffer field by field and saves it under CURR_VERSION. Fields the
    ''' code does not read here are not carried into the result.
    ''' </summary>
    Public Function Convert_Task_101_To_102(ByVal Code As String) As String
        Dim sC As String
        Dim sL As String
        Dim sF As String
        Dim sT As String

        Dim lID As Long
        Dim sMacro As String
        Dim sModBy As String
        Dim dModDate As DateTime
        Dim sCreatedBy As String
        Dim sUserID As String
        Dim sPWDe As String
        Dim sPWDd As String
        Dim sNote As String
        Dim oLS As Agora.Engine.csSetup = New Agora.Engine.csSetup()

        With oLS
            .Clear()
            .LoadFromMyOwnBuffer(Code)
            sL = .Read("DESCRIPTION")   'Description
            lID = .Read("DepTaskID")
            dModDate = .Read("ModifiedDate")    'Modified date
            sModBy = .Read("ModifiedBy")
            sCreatedBy = .Read("CreatedBy")
            sUserID = .Read("UserID")
            sPWDe = .Read("UserPassword")   'Password
            ' The stored password is decoded with one key and re-encoded below with another, so
            ' the saved task carries it under the second key.
            sPWDd = Common.oLibrary.PasswordDecode("DECODE_KEY_PLACEHOLDER", sPWDe)

            sC = .Read("Conditions")        'Conditions (script)
            sF = .Read("Conditions2")       'Conditions2 (new script)
            sNote = .Read("Notes")          'Notes
            sMacro = .Read("Macro")         'Macro (script)


            .Clear()
            .Commit("DESCRIPTION", sL)
            .Commit("DepTaskID", lID)
            .Commit("ModifiedDate", dModDate)
            .Commit("CreatedBy", sCreatedBy)
            ' SID is written as 0 and ModifiedBy as empty, whatever the source task held; the
            ' other read fields are committed back unchanged, apart from Conditions.
            .Commit("SID", 0)
            .Commit("ModifiedBy", "")
            .Commit("UserID", sUserID)
            .Commit("UserPassword", Common.oLibrary.PasswordCode("ENCODE_KEY_PLACEHOLDER", sPWDd))
            'Perform Conversion here let's modify the condition
            .Commit("Conditions", Convert_Conditions_101_To_102(sC))
            'should be empty but not necessary
            .Commit("Conditions2", sF)
            .Commit("Macro", sMacro)
            .Commit("Notes", sNote)
            Convert_Task_101_To_102 = .SaveToMyOwnBuffer("temp", CURR_VERSION)
        End With
    End Function

    ''' <summary>
    ''' Walks the condition script entry by entry and re-adds each code and value pair to sC. Only
    ''' the three email address codes have their value changed.
    ''' </summary>
    Private Function Convert_Conditions_101_To_102(ByVal cond As String) As String
        Dim sC As String
        Dim sR As String
        Dim oLS As Agora.Engine.csScript = NewScript()
        With oLS
            .Start(cond, False)
            While Not .EOF

                Select Case .Code
                    Case "EMAIL_TO", "EMAIL_CC", "EMAIL_BCC"
                        'Converting < > to {[ ]}  from VB6 to VB.Net
                        sR = .Value
                        ' For example, "<Sales>; <Ops>" becomes "{[Sales]}; {[Ops]}". The two
                        ' replacements never introduce "<" or ">", so their order does not matter.
                        sR = Replace(sR, "<", "{[")
                        sR = Replace(sR, ">", "]}")
                        .Add(sC, .Code, sR)
                    Case Else
                        .Add(sC, .Code, .Value)
                End Select
                .MoveNext()
            End While
        End With
        Convert_Conditions_101_To_102 = sC
    End Function
    'Read from Binary a Variant
    Public Function GetVariantFromBinaryOpenedFile(ByVal FileNum As Int32) As Object
        ' Reads a two-byte type code from a file opened by number, then only the payload that code
        ' calls for. Codes 0, 1, 6, 9, 10, 12, 13, 14, &H2000 and unknown codes return Nothing and
        ' consume only the code bytes.
        Dim obj As Object
        Dim iOut As Int32
        Dim cVB6Type As Int16

        ' get VbVarType enumeration value
        FileGet(FileNum, cVB6Type)

        Select Case cVB6Type
            Case 0 'vbEmpty 
                obj = Nothing
            Case 1 'vbNull
                obj = Nothing
            Case 2
                ' The payload for code 2 is two bytes, read into the same Int16 that held the
                ' code, so the result is an Int16. The payload for code 3 is read as four bytes.
                FileGet(FileNum, cVB6Type)
                obj = cVB6Type
            Case 3
                FileGet(FileNum, iOut)
                obj = iOut
            Case 4
                Dim s As Single

                FileGet(FileNum, s)
                obj = s
            Case 5
                Dim d As Double

                FileGet(FileNum, d)
                obj = d

            Case 6 'vbCurrency '-> need Decimal
                obj = Nothing

            Case 7
                Dim dateTyme As DateTime

                FileGet(FileNum, dateTyme)
                obj = dateTyme
            Case 8
                ' Uses the same length-prefixed layout that GetStringFromBinaryOpenedFile reads.
                obj = GetStringFromBinaryOpenedFile(FileNum)
            Case 9 'vbObject
                obj = Nothing
            Case 10 'vbError
                obj = Nothing
            Case 11   'Boolean
                Dim tmpB As Boolean

                FileGet(FileNum, tmpB)
                obj = tmpB
            Case 12 'vbVariant
                obj = Nothing
            Case 13 'vbDataObject
                obj = Nothing
            Case 14 'vbDecimal
                obj = Nothing

            Case 17
                Dim tmpB As Byte

                FileGet(FileNum, tmpB)
                obj = tmpB
            Case &H2000

            Case Else

                obj = Nothing
        End Select
        Return obj
    End Function

    ''' <summary>
    ''' Writes a two-byte length, then the characters. The byte count comes from Encoding.Default,
    ''' and Nothing is written as a zero length alone. For a 40000-byte string, the output is -1,
    ''' then 40000 as an Int32, then the data.
    ''' </summary>
    Public Sub PutStringToBinaryOpenedFileVB6Style(ByVal filenum As Integer, ByVal strg As String)
        Dim sh = 0S
        Dim bytelength As Integer

        If strg Is Nothing Then
            sh = 0
            FilePut(filenum, sh)
        Else
            sh = 0
            bytelength = System.Text.ASCIIEncoding.Default.GetByteCount(strg)

            ' Short.MaxValue is 32767. Any longer string cannot fit in the Int16 prefix, so -1
            ' marks that an Int32 length follows.
            If bytelength > Short.MaxValue Then
                sh = -1
                FilePut(filenum, sh)
                FilePut(filenum, bytelength)
            Else
                sh = CShort(bytelength)
                FilePut(filenum, sh)
            End If
            FilePut(filenum, strg, , False)
        End If

    End Sub
    ''' <summary>
    ''' Reads the length prefix and allocates Space(n), so the FileGet at the end fills exactly n
    ''' characters.
    ''' </summary>
    Public Function GetStringFromBinaryOpenedFile(ByVal FileNum As Int32) As String
        Dim outString As String = ""
        Dim StrLength As Int16
        Dim iB As Integer = 0
        FileGet(FileNum, StrLength)
        If StrLength = -1 Then
            FileGet(FileNum, iB)
            If iB <> -1 Then 'IB <> vbnullstring
                ' Seek returns the one-based next position, so LOF - Seek + 1 is the number of
                ' bytes left; a length outside 0 to that value throws. An Int32 length of -1
                ' leaves the empty string, and nothing more is read.
                If iB < 0 OrElse iB > LOF(FileNum) - Seek(FileNum) + 1 Then
                    Throw New InvalidDataException("String length exceeds file size")
                Else
                    outString = Space(iB)
                End If
            End If
        Else
            If StrLength < 0 Then
                ' Any negative Int16 other than -1 is treated as unsigned. For example, -25536
                ' gives 65536 - 25536 = 40000 characters; this path has no size check.
                iB = 65536 + StrLength
                outString = Space(iB)
            Else
                outString = Space(StrLength)
            End If
        End If
        FileGet(FileNum, outString, , False)
        GetStringFromBinaryOpenedFile = outString

    End Function

    ''' <summary>
    ''' When lbound &gt; ubound, only the type word 0 is written. Otherwise it writes 1, then the
    ''' upper bound, then the lower bound, which is the order that GetSingleDimensionArrayHeader and
    ''' VbDataReader.getArrayBounds read back.
    ''' </summary>
    Public Sub WriteSingleDimensionArrayHeader(ByVal FileNum As Integer, ByVal lbound As Int32, ByVal ubound As Int32)
        Dim iLOC As Short
        If lbound > ubound Then

            iLOC = 0
            FilePut(FileNum, iLOC)

        Else

            iLOC = 1
            FilePut(FileNum, iLOC)
            FilePut(FileNum, ubound)
            FilePut(FileNum, lbound)

        End If
    End Sub
    ''' <summary>
    ''' A type of 0 yields -1 and -1, and a type of 1 reads the upper bound, then the lower. Any
    ''' other value raises error 394575, whereas VbDataReader.getArrayBounds reads bounds for any
    ''' nonzero type.
    ''' </summary>
    Public Sub GetSingleDimensionArrayHeader(ByVal FileNum As Int32, ByRef lbound As Int32, ByRef ubound As Int32)
        Dim availType As Short

        FileGet(FileNum, availType)

        If availType = 0 Then
            '  Empty array
            lbound = -1
            ubound = -1

        ElseIf availType = 1 Then

            FileGet(FileNum, ubound)
            FileGet(FileNum, lbound)

        Else
            Err.Raise(394575, Description:="Array was not single dimensional")
        End If
    End Sub
    
End Class


End Namespace
