''' <summary>
''' Stores one compressed values file per workbook file guid as a single table row, rebuilds that
''' file on demand, and takes part in XML backup and restore. ValuesFileSafeUpdate reads row counts
''' from a sibling information file and builds a new values file with those counts substituted and
''' any balances file appended. It then compresses that file and hands it to SafeUpdate, which
''' deletes the old row and inserts the new one, putting the old row back if the insert fails.
''' RestoreValuesFile reverses the path: Read fetches the image, which is decompressed to a
''' temporary file that ValuesFileGet parses into header fields and key/value rows. Persist and
''' Restore move every row through each item's own Persist and Restore inside an element named after
''' the table.
''' </summary>
Public Class DatabaseHandlerBudgetWorkbookTransferValues
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

    Public Sub New(ByVal ConnectionIndex As Integer)

        MyBase.New(ConnectionIndex, "lasAG_GvbmWorkbookValues")

    End Sub

    ''' <summary>
    ''' Counts are summed, not overwritten: each line is split on '=' and only the keys ZeroRowCount
    ''' and NonZeroRowCount are used, so two lines "ZeroRowCount=3" give 6, and other keys are
    ''' ignored. A matching key with no value, or a value that CInt cannot convert, throws. The
    ''' Finally still closes the reader, and the exception reaches the Catch in
    ''' ValuesFileSafeUpdate, which returns False.
    ''' </summary>
    Private Sub ProcessInformationFile(ByVal InformationFilePath As String, ByRef ZeroRowCount As Integer, ByRef NonZeroRowCount As Integer)

        Dim oStreamReader As New System.IO.StreamReader(InformationFilePath)
        ' The outputs are ByRef, so they are reset here rather than added onto whatever the caller
        ' passed in.
        ZeroRowCount = 0
        NonZeroRowCount = 0

        Try

            Do Until oStreamReader.EndOfStream
                Dim sLine As String = oStreamReader.ReadLine
                Dim asData As String() = sLine.Split("="c)
                Select Case asData(0)
                    Case "ZeroRowCount"
                        ZeroRowCount += CInt(asData(1))
                    Case "NonZeroRowCount"
                        NonZeroRowCount += CInt(asData(1))
                End Select
            Loop

        Finally
            oStreamReader.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Any previous new file is deleted, and the values file is copied line by line. The {ZRC} and
    ''' {NZRC} placeholders are replaced only on the first line; with counts 4 and 10, a first line
    ''' "a{ZRC}b{NZRC}" becomes "a4b10". The whole balances file, when present, is appended after
    ''' the copy.
    ''' </summary>
    Private Sub BuildNewValuesFile(ByVal NewValuesFilePath As String, ByVal ValuesFilePath As String, ByVal BalancesFilePath As String, ByVal ZeroRowCount As Integer, ByVal NonZeroRowCount As Integer)

        If IO.File.Exists(NewValuesFilePath) Then
            IO.File.Delete(NewValuesFilePath)
        End If

        Dim oStreamReader As New System.IO.StreamReader(ValuesFilePath)
        Dim oStreamWriter As New System.IO.StreamWriter(NewValuesFilePath)
        Dim sLine As String
        Dim iCount As Integer = 0

        Do Until oStreamReader.EndOfStream

            iCount += 1
            sLine = oStreamReader.ReadLine

            If iCount = 1 Then
                sLine = sLine.Replace("{ZRC}", ZeroRowCount.ToString)
                sLine = sLine.Replace("{NZRC}", NonZeroRowCount.ToString)
            End If

            oStreamWriter.WriteLine(sLine)

        Loop

        ' Both streams are closed before the append so the writer's buffered text is flushed and
        ' the file is released for AppendAllText to open.
        oStreamReader.Close()
        oStreamWriter.Close()

        ' The balances file is optional; without it the new file holds only the copied values
        ' lines.
        If IO.File.Exists(BalancesFilePath) Then
            IO.File.AppendAllText(NewValuesFilePath, IO.File.ReadAllText(BalancesFilePath))
        End If

    End Sub

    ''' <summary>
    ''' ValuesFilePath must end in a five-character extension: cutting those five characters from
    ''' "D:\w\b1.gvvf" gives the siblings "D:\w\b1.gvif", "D:\w\b1.gvbf" and "D:\w\b1_new.gvvf". Any
    ''' exception is caught and returns False, including a path shorter than five characters or a
    ''' malformed information file.
    ''' </summary>
    Public Function ValuesFileSafeUpdate(ByVal WorkbookFileGuid As String, ByVal ValuesFilePath As String) As Boolean

        Try

            Dim sInformationFilePath As String = ValuesFilePath.Substring(0, ValuesFilePath.Length - 5) & ".gvif"
            ' A missing information file ends the update before any file is built or the database
            ' is touched.
            If Not IO.File.Exists(sInformationFilePath) Then
                oAgora.Debug.Warning("Can't find information file!")
                Return False
            End If

            Dim iNonZeroRowCount As Integer, iZeroRowCount As Integer
            ProcessInformationFile(sInformationFilePath, iZeroRowCount, iNonZeroRowCount)

            Dim sBalancesFilePath As String = ValuesFilePath.Substring(0, ValuesFilePath.Length - 5) & ".gvbf"

            Dim sNewValuesFilePath As String = ValuesFilePath.Substring(0, ValuesFilePath.Length - 5) & "_new.gvvf"
            BuildNewValuesFile(sNewValuesFilePath, ValuesFilePath, sBalancesFilePath, iZeroRowCount, iNonZeroRowCount)

            Dim abImage() As Byte = oNeedle.FileToByteArray(sNewValuesFilePath)
            ' The stored image is compressed with Xceed QuickCompression, so RestoreValuesFile
            ' must decompress it with the same call before parsing.
            abImage = Xceed.Compression.QuickCompression.Compress(abImage)

            Dim oItem As New VbmBudgetWorkbookTransferValuesFile
            oItem.FileGuid = WorkbookFileGuid
            oItem.FileImage = abImage

            ' The four working files are deleted only after the row is written, so they are
            ' kept when SafeUpdate fails. File.Delete does not throw when the balances file
            ' does not exist.
            If Not SafeUpdate(oItem) Then
                Return False
            End If

            IO.File.Delete(ValuesFilePath)
            IO.File.Delete(sBalancesFilePath)
            IO.File.Delete(sInformationFilePath)
            IO.File.Delete(sNewValuesFilePath)

            Return True

        Catch

            Return False

        End Try

    End Function

    ''' <summary>
    ''' An empty list is returned when no row exists, when the stored image is null (Read leaves
    ''' FileImage Nothing for DBNull), or when writing the decompressed bytes reports failure.
    ''' </summary>
    Public Function RestoreValuesFile(ByVal WorkbookFileGuid As String) As System.Collections.ArrayList

        ' Gets and saves the stored file image in gvvf format
        ' Passes the name of the saved file to the function below which returns an arraylist containing the rows

        Dim oReturnValue As New System.Collections.ArrayList
        Dim oItem As VbmBudgetWorkbookTransferValuesFile = Read(WorkbookFileGuid)

        If Not oItem.FileImage Is Nothing Then
            ' GetTempFileName creates an empty file, but the bytes go to a ".gvvf" path beside it,
            ' so both paths are deleted afterwards.
            Dim sTempFilePath As String = IO.Path.GetTempFileName
            Dim sValuesFilePath As String = sTempFilePath
            sValuesFilePath += ".gvvf"
            If oNeedle.ByteArrayToFile(Xceed.Compression.QuickCompression.Decompress(oItem.FileImage), sValuesFilePath) Then
                oReturnValue = ValuesFileGet(sValuesFilePath)
            End If
            IO.File.Delete(sValuesFilePath)
            IO.File.Delete(sTempFilePath)
        End If

        Return oReturnValue

    End Function

    ''' <summary>
    ''' Index 0 of the result holds the header field count n, indexes 1 to n hold the header fields,
    ''' and data rows follow; the header "A|B|C" adds 3, "A", "B" and "C". The decrement on a blank
    ''' line cancels the increment at the bottom of the loop, so iCount counts only the header and
    ''' non-blank lines.
    ''' </summary>
    Private Function ValuesFileGet(ByVal ValuesFilePath As String) As System.Collections.ArrayList

        ' Gets contents of the passed file and returns them in an arraylist:
        ' the header field count and fields, then one row per line of key~value pairs separated by |

        Dim sLine As String
        Dim iCount As Integer
        Dim oStreamReader As New System.IO.StreamReader(ValuesFilePath)
        Dim oReturnValue As New System.Collections.ArrayList
        iCount = 0

        Try
            Do
                sLine = oStreamReader.ReadLine
                If sLine Is Nothing Then
                    Exit Do
                ElseIf iCount = 0 Then
                    Dim asData As String() = sLine.Split("|"c)
                    oReturnValue.Add(asData.Length)
                    For jCount As Integer = 0 To asData.Length - 1
                        oReturnValue.Add(asData(jCount))
                    Next
                ElseIf sLine = "" Then
                    iCount -= 1
                Else
                    Dim asLine As String() = sLine.Split("|"c)
                    ' A line with no '|' ends reading, and later lines are ignored; a row holding
                    ' a single pair is therefore also treated as the end.
                    If asLine.Length = 1 Then
                        Exit Do
                    End If
                    Dim oRow As New VbmWorkbookValueRow
                    oRow.Pairs = New System.Collections.ArrayList
                    For jCount As Integer = 0 To asLine.Length - 1
                        Dim asRowDataPair As String() = asLine(jCount).Split("~"c)
                        Dim oCell As VbmWorkbookValuePair
                        oCell.Key = asRowDataPair(0)
                        ' Only values are unescaped: "#{tilde}#" turns back into "~", while keys
                        ' are kept as written. A pair without '~' throws on index 1.
                        oCell.Value = asRowDataPair(1).Replace("#{tilde}#", "~")
                        oRow.Pairs.Add(oCell)
                    Next
                    oReturnValue.Add(oRow)
                End If
                iCount += 1
            Loop Until sLine Is Nothing
        Catch ex As System.Exception
            ' On a parse error the rows already added are still returned, and the diagnostic
            ' carries iCount, the number of lines consumed so far.
            oNeedle.Debug.Diagnostic(ex.Message, iCount.ToString)
        End Try

        oStreamReader.Close()
        Return oReturnValue

    End Function

    ''' <summary>
    ''' The old row is read before deleting so it can be reinserted if Insert fails. Read leaves
    ''' FileGuid Nothing when no row exists, so on a first save there is nothing to restore. The
    ''' result of Delete and of the reinsertion is not checked; False is returned whenever the new
    ''' Insert fails.
    ''' </summary>
    Public Function SafeUpdate(ByVal Item As VbmBudgetWorkbookTransferValuesFile) As Boolean

        Dim oOldItem As VbmBudgetWorkbookTransferValuesFile = Read(Item.FileGuid)

        Call Delete(Item.FileGuid)

        If Not Insert(Item) Then
            If oOldItem.FileGuid IsNot Nothing Then
                Call Insert(oOldItem)
            End If
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' The guid is formatted by ValueFormatForSql before being concatenated. The delete runs in its
    ''' own transaction: a False from ConnectionExecute or an exception both jump to the rollback
    ''' and return False.
    ''' </summary>
    Public Function Delete(ByVal FileGuid As String) As Boolean

        Dim sSqlCommand As String = "DELETE FROM " & TableName & " WHERE FileGuid=" & oAgora.Fenteno.ValueFormatForSql(FileGuid)

        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try
            If Not oAgora.Fenteno.ConnectionExecute(Connection.Object, sSqlCommand) Then
                GoTo ErrorExit
            End If
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True
        Catch ex As System.Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo ErrorExit
        End Try

ErrorExit:

        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' The row is written in two steps within one transaction. First an INSERT writes FileGuid and
    ''' the literal value "0". Then the same row is reopened through a keyset, optimistic,
    ''' client-side recordset so the byte image can be assigned to FileImage and updated. A failure
    ''' in either step jumps to the rollback, which covers both.
    ''' </summary>
    Private Function Insert(ByVal Item As VbmBudgetWorkbookTransferValuesFile) As Boolean

        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

        Try

            Dim oInsert As New Agora.Needle.SqlHandlerInsert(TableName)
            oInsert.AddValue(Item.FileGuid)
            oInsert.AddValue("0", True)
            If Not oInsert.Execute(Connection.Object, Connection.FentenoProductCode) Then
                GoTo ErrorExit
            End If

            Dim sSqlCommand As String = "SELECT * FROM " & TableName & " WHERE FileGuid=" & oAgora.Fenteno.ValueFormatForSql(Item.FileGuid)

            Dim oRecordSet As ADODB.Recordset = Nothing

            Try
                oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, oRecordSet, sSqlCommand, False, ADODB.CursorTypeEnum.adOpenKeyset, 0, ADODB.LockTypeEnum.adLockOptimistic, ADODB.CursorLocationEnum.adUseClient, False)
                oRecordSet.Fields("FileImage").Value = oAgora.Fenteno.ValueForRecordSet(Item.FileImage)
                oRecordSet.Update()
                ' The recordset is wrapped up on both the success and failure paths before the
                ' transaction is committed or rolled back.
                oAgora.Fenteno.RecordSetWrapup(oRecordSet)
            Catch ex As System.Exception
                oAgora.Fenteno.RecordSetWrapup(oRecordSet)
                oAgora.Debug.Warning("Unable to update record", TableName, ex.Message)
                GoTo ErrorExit
            End Try

            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As System.Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo ErrorExit
        End Try

ErrorExit:

        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' Only the first matching row is used; the loop always exits after one pass. No row leaves
    ''' FileGuid Nothing, and DBNull leaves FileImage Nothing. On an error the warning is logged and
    ''' the partly filled object is returned, so callers cannot tell failure from absence.
    ''' </summary>
    Private Function Read(ByVal FileGuid As String) As VbmBudgetWorkbookTransferValuesFile

        Dim sSqlCommand As String = "SELECT * FROM " & TableName & " WHERE FileGuid = " & oAgora.Fenteno.ValueFormatForSql(FileGuid)
        Dim oRecordSet As ADODB.Recordset = Nothing

        Dim oReturnValue As New VbmBudgetWorkbookTransferValuesFile

        Try
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, oRecordSet, sSqlCommand)
            Do Until oRecordSet.EOF
                ' Trailing spaces are trimmed so the guid compares equal to the one passed in.
                oReturnValue.FileGuid = CStr(oRecordSet.Fields("FileGuid").Value).TrimEnd()
                If oRecordSet.Fields("FileImage").Value Is System.DBNull.Value Then
                    Exit Do
                Else
                    oReturnValue.FileImage = CType(oRecordSet.Fields("FileImage").Value, Byte())
                End If
                Exit Do
            Loop
            oAgora.Fenteno.RecordSetWrapup(oRecordSet)
        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(oRecordSet)
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return oReturnValue
        End Try

        Return oReturnValue

    End Function

    Public ReadOnly Property BackupAndRestoreName As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableName
        End Get
    End Property

    ''' <summary>
    ''' Rows are selected from TableNameBase while the element is named TableName. The Count
    ''' attribute is what Restore reads as attribute 0 to know how many Item elements follow. Each
    ''' row becomes an Item whose content comes from the item's own Persist, and a False from it
    ''' stops the export with False.
    ''' </summary>
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Dim sSqlCommand As String = "SELECT * FROM " & TableNameBase

        Dim oRecordSet As ADODB.Recordset = Nothing
        Dim oRecord As VbmBudgetWorkbookTransferValuesFile
        Try
            oAgora.Fenteno.ConnectionOpenRecordSet(Connection.Object, oRecordSet, sSqlCommand)
            Writer.WriteStartElement(TableName)
            Writer.WriteAttributeString("Count", oRecordSet.RecordCount.ToString)
            While oRecordSet.EOF = False
                oRecord = New VbmBudgetWorkbookTransferValuesFile
                oRecord.FileGuid = CStr(oRecordSet.Fields("FileGuid").Value).TrimEnd()
                If Not oRecordSet.Fields("FileImage").Value Is System.DBNull.Value Then
                    oRecord.FileImage = CType(oRecordSet.Fields("FileImage").Value, Byte())
                End If
                Writer.WriteStartElement("Item")
                If Not oRecord.Persist(Writer, WorkingFolder) Then
                    oAgora.Fenteno.RecordSetWrapup(oRecordSet)
                    Return False
                End If
                Writer.WriteEndElement()
                oRecordSet.MoveNext()
            End While
            Writer.WriteEndElement()
            oAgora.Fenteno.RecordSetWrapup(oRecordSet)
        Catch ex As Exception
            oAgora.Fenteno.RecordSetWrapup(oRecordSet)
            oAgora.Debug.Warning("Failed to read records from table " & TableName, ex.Message)
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' The reader must sit on the table element written by Persist, whose first attribute is the
    ''' record count. A count of 0 reads nothing and returns True. The two Read calls move from that
    ''' element toward the first Item before ReadStartElement("Item").
    ''' </summary>
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim oStatus As Agora.Needle.GenericStatusBarDataItem = Nothing
        Dim sGenericText As String = ""
        Dim iRecordTotal As Integer = CInt(Reader.GetAttribute(0))
        Dim iRecordCount As Integer
        If iRecordTotal <> 0 Then
            Reader.Read()
            Reader.Read()
            Dim oItem As VbmBudgetWorkbookTransferValuesFile
            Dim oArrayList As New System.Collections.ArrayList
            For iCount As Integer = 0 To iRecordTotal - 1
                ' The status item is fetched on the first record, and its original text is kept so
                ' each update only replaces the progress suffix.
                If oStatus Is Nothing Then
                    oStatus = Connection.GEM.Active.frmStatus.StatusBarData.Items.Item(0)
                    sGenericText = oStatus.Text
                End If
                iRecordCount += 1
                ' Progress shows every 15 records; with 120 in total, record 15 shows " ( 15/120)"
                ' because the count is padded to the width of "120".
                If iRecordCount Mod 15 = 0 Then
                    oStatus.Text = sGenericText & " (" & iRecordCount.ToString.PadLeft(iRecordTotal.ToString.Length) & "/" & iRecordTotal.ToString & ")"
                    Connection.GEM.Active.frmStatus.Show()
                End If
                Reader.ReadStartElement("Item")
                oItem = New VbmBudgetWorkbookTransferValuesFile
                Call oItem.Restore(Reader, BackupVersion, WorkingFolder)
                Call oArrayList.Add(oItem)
                ' The first failed insert returns False at once; rows already inserted by this
                ' loop stay in the table.
                If Not Insert(oItem) Then
                    Return False
                End If
                Reader.ReadEndElement()
            Next
        End If
        Return True
    End Function

End Class
