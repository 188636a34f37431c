''' <summary>Database Table class: lasAG_GvbmBudgetTable</summary>
Public Class DatabaseHandlerBudgetTable
    Inherits DatabaseHandlerBase
    Implements IBackupAndRestoreable

#Region "Constants"

    ''' <summary>
    ''' These counts match the numbered columns that ReadHelper and DatabaseInsert handle one by
    ''' one: AnalysisCode1 to AnalysisCode16, AccountCode1 to AccountCode5 and Amount1 to Amount5.
    ''' If a numbered column is added or removed, the constant and both methods must change
    ''' together.
    ''' </summary>
    Private Const _CountAnalysisCode As Integer = 16
    Private Const _CountAccountCode As Integer = 5
    Private Const _CountAmount As Integer = 5

#End Region

#Region "Properties"

    ''' <summary>
    ''' The three read-only properties expose the private counts to instances. A caller can then
    ''' loop over the numbered fields of an item without repeating the numbers.
    ''' </summary>
    Public ReadOnly Property CountAnalysisCode As Integer
        Get
            Return _CountAnalysisCode
        End Get
    End Property

    Public ReadOnly Property CountAccountCode As Integer
        Get
            Return _CountAccountCode
        End Get
    End Property

    Public ReadOnly Property CountAmount As Integer
        Get
            Return _CountAmount
        End Get
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' The table name is passed to the base class. TableName and TableNameBase, which the methods
    ''' below use, are read back from there.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New(ConnectionIndex, "lasAG_GvbmBudgetTable")
    End Sub

    ''' <summary>
    ''' Maps the recordset's current row to a new item and does not move the cursor, so the caller
    ''' must advance it. Text columns are trimmed at the end, so a stored "ABC   " comes back as
    ''' "ABC". A DBNull in any column makes CType throw an InvalidCastException, which the calling
    ''' method's Catch then handles.
    ''' </summary>
    Private Function ReadHelper(ByVal rs As ADODB.Recordset) As VbmBudgetTableItem
        Dim oItem As New VbmBudgetTableItem
        oItem.WorkbookGuid = CType(rs.Fields("WorkbookGuid").Value, String).TrimEnd()
        oItem.AccountCode1 = CType(rs.Fields("AccountCode1").Value, String).TrimEnd()
        oItem.Period = CType(rs.Fields("Period").Value, String).TrimEnd()
        oItem.Year = CType(rs.Fields("Year").Value, Integer)
        oItem.BudgetVersion = CType(rs.Fields("BudgetVersion").Value, Integer)
        oItem.WorksheetCodeName = CType(rs.Fields("WorksheetCodeName").Value, String).TrimEnd()
        oItem.LineNumber = CType(rs.Fields("LineNumber").Value, Integer)
        oItem.AccountCode2 = CType(rs.Fields("AccountCode2").Value, String).TrimEnd()
        oItem.AccountCode3 = CType(rs.Fields("AccountCode3").Value, String).TrimEnd()
        oItem.AccountCode4 = CType(rs.Fields("AccountCode4").Value, String).TrimEnd()
        oItem.AccountCode5 = CType(rs.Fields("AccountCode5").Value, String).TrimEnd()
        oItem.Amount1 = CType(rs.Fields("Amount1").Value, Double)
        oItem.Amount2 = CType(rs.Fields("Amount2").Value, Double)
        oItem.Amount3 = CType(rs.Fields("Amount3").Value, Double)
        oItem.Amount4 = CType(rs.Fields("Amount4").Value, Double)
        oItem.Amount5 = CType(rs.Fields("Amount5").Value, Double)
        oItem.AnalysisCode1 = CType(rs.Fields("AnalysisCode1").Value, String).TrimEnd()
        oItem.AnalysisCode2 = CType(rs.Fields("AnalysisCode2").Value, String).TrimEnd()
        oItem.AnalysisCode3 = CType(rs.Fields("AnalysisCode3").Value, String).TrimEnd()
        oItem.AnalysisCode4 = CType(rs.Fields("AnalysisCode4").Value, String).TrimEnd()
        oItem.AnalysisCode5 = CType(rs.Fields("AnalysisCode5").Value, String).TrimEnd()
        oItem.AnalysisCode6 = CType(rs.Fields("AnalysisCode6").Value, String).TrimEnd()
        oItem.AnalysisCode7 = CType(rs.Fields("AnalysisCode7").Value, String).TrimEnd()
        oItem.AnalysisCode8 = CType(rs.Fields("AnalysisCode8").Value, String).TrimEnd()
        oItem.AnalysisCode9 = CType(rs.Fields("AnalysisCode9").Value, String).TrimEnd()
        oItem.AnalysisCode10 = CType(rs.Fields("AnalysisCode10").Value, String).TrimEnd()
        oItem.AnalysisCode11 = CType(rs.Fields("AnalysisCode11").Value, String).TrimEnd()
        oItem.AnalysisCode12 = CType(rs.Fields("AnalysisCode12").Value, String).TrimEnd()
        oItem.AnalysisCode13 = CType(rs.Fields("AnalysisCode13").Value, String).TrimEnd()
        oItem.AnalysisCode14 = CType(rs.Fields("AnalysisCode14").Value, String).TrimEnd()
        oItem.AnalysisCode15 = CType(rs.Fields("AnalysisCode15").Value, String).TrimEnd()
        oItem.AnalysisCode16 = CType(rs.Fields("AnalysisCode16").Value, String).TrimEnd()
        oItem.WorkbookStatusGuid = CType(rs.Fields("WorkbookStatusGuid").Value, String).TrimEnd()
        oItem.LastUpdatedUserName = CType(rs.Fields("LastUpdatedUserName").Value, String).TrimEnd()
        oItem.LastUpdatedDateTime = CType(rs.Fields("LastUpdatedDateTime").Value, Date)
        Return oItem
    End Function

    ''' <summary>
    ''' Returns only the first row of the query. It returns Nothing both when the query matches no
    ''' rows and when opening or reading fails, so a caller cannot tell those cases apart from the
    ''' result.
    ''' </summary>
    Private Function GetResultSingle(ByVal SqlCommand As String) As VbmBudgetTableItem
        Dim rs As ADODB.Recordset = Nothing

        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand, _
                                                           False, ADODB.CursorTypeEnum.adOpenForwardOnly, 0, _
                                                           ADODB.LockTypeEnum.adLockReadOnly, _
                                                           ADODB.CursorLocationEnum.adUseClient, True)
            ' EOF straight after opening means the query returned no rows.
            If rs.EOF Then
                Return Nothing
            Else
                Return Me.ReadHelper(rs)
            End If
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, ex.Message)
            Return Nothing

        Finally
            ' The Finally block also runs when the Try block or the Catch block returns. The
            ' recordset is therefore passed to RecordSetWrapup on every path, including when it is
            ' still Nothing because opening failed.
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)

        End Try
    End Function

    ''' <summary>
    ''' Builds the list by walking the forward-only recordset to EOF. An empty result gives an empty
    ''' list, but any failure, including one bad row partway through, discards the rows read so far
    ''' and returns Nothing.
    ''' </summary>
    Private Function GetResultList(ByVal SqlCommand As String) As List(Of VbmBudgetTableItem)
        Dim oList As New List(Of VbmBudgetTableItem)
        Dim rs As ADODB.Recordset = Nothing

        Try
            SytarelMain.oAgora.Fenteno.ProductFind(Me.Connection.FentenoProductCode)
            SytarelMain.oAgora.Fenteno.ConnectionOpenRecordSet(Me.Connection.Object, rs, SqlCommand, _
                                                           False, ADODB.CursorTypeEnum.adOpenForwardOnly, 0, _
                                                           ADODB.LockTypeEnum.adLockReadOnly, _
                                                           ADODB.CursorLocationEnum.adUseClient, True)
            While Not rs.EOF
                oList.Add(Me.ReadHelper(rs))
                ' Without MoveNext, EOF would never become true and the loop would add the same
                ' row forever.
                rs.MoveNext()
            End While

            Return oList
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning("Failed to read records from table " & Me.TableName, ex.Message)
            Return Nothing

        Finally
            SytarelMain.oAgora.Fenteno.RecordSetWrapup(rs)

        End Try
    End Function

    ''' <summary>
    ''' Inserts one row from the item and returns the result of Execute, which Restore uses to
    ''' record failures. No column names are passed; the values are added in the same field order
    ''' that ReadHelper reads. Keep both methods in step when the table's columns change.
    ''' </summary>
    Private Function DatabaseInsert(ByVal Item As VbmBudgetTableItem) As Boolean
        Dim oInsert As New Needle.SqlHandlerInsert(Me.TableName)
        oInsert.AddValue(Item.WorkbookGuid, False)
        oInsert.AddValue(Item.AccountCode1, False)
        oInsert.AddValue(Item.Period, False)
        oInsert.AddValue(Item.Year, False)
        oInsert.AddValue(Item.BudgetVersion, False)
        oInsert.AddValue(Item.WorksheetCodeName, False)
        oInsert.AddValue(Item.LineNumber, False)
        oInsert.AddValue(Item.AccountCode2, False)
        oInsert.AddValue(Item.AccountCode3, False)
        oInsert.AddValue(Item.AccountCode4, False)
        oInsert.AddValue(Item.AccountCode5, False)
        oInsert.AddValue(Item.Amount1, False)
        oInsert.AddValue(Item.Amount2, False)
        oInsert.AddValue(Item.Amount3, False)
        oInsert.AddValue(Item.Amount4, False)
        oInsert.AddValue(Item.Amount5, False)
        oInsert.AddValue(Item.AnalysisCode1, False)
        oInsert.AddValue(Item.AnalysisCode2, False)
        oInsert.AddValue(Item.AnalysisCode3, False)
        oInsert.AddValue(Item.AnalysisCode4, False)
        oInsert.AddValue(Item.AnalysisCode5, False)
        oInsert.AddValue(Item.AnalysisCode6, False)
        oInsert.AddValue(Item.AnalysisCode7, False)
        oInsert.AddValue(Item.AnalysisCode8, False)
        oInsert.AddValue(Item.AnalysisCode9, False)
        oInsert.AddValue(Item.AnalysisCode10, False)
        oInsert.AddValue(Item.AnalysisCode11, False)
        oInsert.AddValue(Item.AnalysisCode12, False)
        oInsert.AddValue(Item.AnalysisCode13, False)
        oInsert.AddValue(Item.AnalysisCode14, False)
        oInsert.AddValue(Item.AnalysisCode15, False)
        oInsert.AddValue(Item.AnalysisCode16, False)
        oInsert.AddValue(Item.WorkbookStatusGuid, False)
        oInsert.AddValue(Item.LastUpdatedUserName, False)
        oInsert.AddValue(Item.LastUpdatedDateTime, False)
        Return oInsert.Execute(Me.Connection.Object, Me.Connection.FentenoProductCode)
    End Function

#Region "BackupAndRestore"

    ''' <summary>
    ''' Returns TableNameBase, which is the same name Persist uses for its XML element. Keep the two
    ''' in step.
    ''' </summary>
    Public ReadOnly Property BackupAndRestoreName As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return TableNameBase
        End Get
    End Property

    ''' <summary>
    ''' Writes the whole table as one element named after the table, with one Item child per row.
    ''' The ORDER BY on WorkbookGuid, AccountCode1, Period and Year keeps the output order the same
    ''' from one backup to the next. The method returns True whenever it finishes writing.
    ''' </summary>
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        Dim oList As List(Of VbmBudgetTableItem) = Me.GetResultList("SELECT * FROM " & Me.TableName & _
                                               " ORDER BY WorkbookGuid, AccountCode1, Period, Year")
        Writer.WriteStartElement(Me.TableNameBase)
        ' Count must remain the first attribute written on the element, because Restore reads it
        ' by position with GetAttribute(0).
        Writer.WriteAttributeString("Count", oList.Count.ToString)
        For i As Integer = 0 To oList.Count - 1
            Writer.WriteStartElement("Item")
            oList.Item(i).Persist(Writer, WorkingFolder)
            Writer.WriteEndElement()
        Next
        Writer.WriteEndElement()
        Return True
    End Function

    ''' <summary>
    ''' Expects the reader to be positioned on the table element that Persist wrote. Each Item is
    ''' rebuilt and inserted at once, so rows that come before a failure stay in the table.
    ''' </summary>
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim oItem As VbmBudgetTableItem
        Dim bSuccess As Boolean = True
        ' The value is taken from the first attribute, the Count that Persist wrote. For example,
        ' Count="3" runs the loop with i = 0, 1 and 2.
        Dim iCount As Integer = CType(Reader.GetAttribute(0), Integer)
        ' With no rows, Persist wrote an empty element, so the method returns at once and does not
        ' move the reader.
        If iCount = 0 Then Return True
        ' The two reads move the reader past the table element's start tag, so the loop begins
        ' before the first Item.
        Reader.Read()
        Reader.Read()
        For i As Integer = 0 To iCount - 1
            ' ReadStartElement throws an XmlException if the next element is not named Item. That
            ' exception is not caught here, so it leaves the method.
            Reader.ReadStartElement("Item")
            oItem = New VbmBudgetTableItem
            ' The item reads its own fields from inside the Item element. BackupVersion is passed
            ' on so the item can read an older layout.
            oItem.Restore(Reader, BackupVersion, WorkingFolder)
            ' The loop goes on after a failed row, but the method then returns False.
            If Not Me.DatabaseInsert(oItem) Then bSuccess = False
            ' Consumes the closing Item tag, so the next pass through the loop starts at the
            ' following Item.
            Reader.ReadEndElement()
        Next
        Return bSuccess
    End Function

#End Region

#End Region

End Class
