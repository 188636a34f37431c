Imports System.Data
Imports System.Data.ODBC
Imports System
Imports System.Collections
Imports System.Text
Imports System.Text.RegularExpressions

Imports System.Web.Services

Imports A = Agora.DataProvider.Agora.WS

Public Class LsAgDataReader
    Implements IDataReader, IDataRecord

#Region " Private Variables "
    ''' <summary>
    ''' Result set returned by the connection for the current page; Run, Recordset and Read replace
    ''' it, and Close sets it to Nothing, which is what IsClosed reports.
    ''' </summary>
    Private mDataset As A.Fenteno.csDtoRecordSet
    ''' <summary>
    ''' Zero-based index into the rows of the current page; -1 means positioned before the first
    ''' row, so the first Read moves to row 0.
    ''' </summary>
    Private mCurrentRecord As Long
    ''' <summary>
    ''' Number of rows in the current page only, not in the whole result; it stays 0 for a
    ''' schema-only run, which makes Read return False.
    ''' </summary>
    Private mMaxRecords As Long
    ''' <summary>
    ''' Column count taken from the schema table's row count when Schema is assigned; FieldCount
    ''' returns it.
    ''' </summary>
    Private mColumnCount As Long

    Private mDataTable As DataTable
    Private mSchemaTable As DataTable
    Private mPaging As Boolean
    ''' <summary>
    ''' Paging handle and page size cached from the first page so later pages can be requested from
    ''' the connection.
    ''' </summary>
    Private mHandle As String
    Private mPageSize As Integer
    ''' <summary>
    ''' Number of pages loaded so far; the Recordset setter raises it for each page, and GetNextPage
    ''' asks for the following one.
    ''' </summary>
    Private mCurrentPage As Integer = 0
    ''' <summary>
    ''' True once the server reports the current page as the last; Read then stops asking for more
    ''' pages.
    ''' </summary>
    Private mLastPage As Boolean
    Private mConnection As LsAgConnection
    Private mParms As LsAgParameters
#End Region

#Region " Constructors "
    ''' <summary>
    ''' The parameters are kept by reference, so parameters added after construction are still
    ''' substituted when Run is called.
    ''' </summary>
    Public Sub New(ByVal conn As LsAgConnection, ByVal Parms As LsAgParameters)
        mParms = Parms
        mConnection = conn
    End Sub
#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Exchanges two array elements in place; both arguments are ByRef so the caller's array slots
    ''' are updated.
    ''' </summary>
    Private Sub Swap(ByRef a As LsAgParameter, ByRef b As LsAgParameter)
        Dim c As LsAgParameter
        c = b
        b = a
        a = c
    End Sub

    Private Function BubbleSort() As LsAgParameter()
        Dim Param As LsAgParameter
        Dim Array() As LsAgParameter
        Dim Counter As Int16 = 0
        Dim Flag As Boolean

        ' ReDim to Count - 1 gives an empty array when there are no parameters; Run avoids calling
        ' this in that case.
        ReDim Array(mParms.Count - 1)
        For Each Param In mParms
            Array(Counter) = Param
            Counter = Counter + 1
        Next

        ' Passes repeat until one pass makes no swap; the strict comparison leaves equal-length
        ' names in their original order.
        While Not Flag
            Flag = True
            For Counter = 0 To UBound(Array) - 1
                If Array(Counter).ParameterName.Length < Array(Counter + 1).ParameterName.Length Then
                    Me.Swap(Array(Counter), Array(Counter + 1))
                    Flag = False
                End If
            Next
        End While
        Return Array
    End Function

    ''' <summary>
    ''' Replaces every parameter name in the command text with that parameter's FormattedValue in a
    ''' single regex pass.
    ''' </summary>
    Private Function SubstituteParms(ByVal cmd As String) As String
        Dim ModifiedCmd As String = cmd
        Dim Substitutor As LsAgParameter
        Dim Values As New Hashtable()
        Dim Names As New ArrayList()
        For Each Param As LsAgParameter In BubbleSort()
            ' When two parameters share a name exactly, only the first in sorted order is used;
            ' the Hashtable key is case-sensitive.
            If Not Values.ContainsKey(Param.ParameterName) Then
                Values(Param.ParameterName) = Param.FormattedValue
                Names.Add(Regex.Escape(Param.ParameterName))
            End If
        Next
        ' Alternatives are tried left to right, so the longest names must come first: with
        ' "@idx|@id", "@idx" is replaced whole instead of leaving "x" after "@id". Because each
        ' match is replaced once through the evaluator, a substituted value containing another
        ' parameter name is not scanned again.
        ModifiedCmd = Regex.Replace(ModifiedCmd, String.Join("|", CType(Names.ToArray(GetType(String)), String())), Function(m As Match) CStr(Values(m.Value)))
        Return ModifiedCmd
    End Function

#End Region

#Region " IDataReader implementation"

    ''' <summary>
    ''' Runs a command through the connection and prepares the reader; parameters are substituted
    ''' into the text first, so the server receives a literal statement.
    ''' </summary>
    Public Sub Run(ByVal cmd As String, ByVal behaviour As CommandBehavior)
        Dim ModifiedCmd As String
        Try
            ModifiedCmd = cmd
            ' With no parameters the joined pattern would be empty, so substitution is skipped
            ' entirely.
            If mParms.Count > 0 Then
                ModifiedCmd = Me.SubstituteParms(ModifiedCmd)
            End If
            ' Schema-only runs do not assign Recordset, so the row count stays 0 and Read returns
            ' False at once.
            If (behaviour And CommandBehavior.SchemaOnly) = CommandBehavior.SchemaOnly Then
                ' if only schema info is needed, then return no rows
                mDataset = mConnection.QueryExecute("SET TESTMODE ON " & vbCrLf & ModifiedCmd)
            Else
                ' The first page is loaded through the Recordset setter, which also sets up paging
                ' state before any Read.
                mDataset = mConnection.QueryExecute(ModifiedCmd)
                Me.Recordset = mDataset
            End If
            ' The schema is built from the result set in both branches, so column names and types
            ' are available even when no rows are read.
            Me.Schema = mConnection.PopulateSchemaFromAlchemy(mDataset)
        Catch ex As Exception
            ' The rethrown exception carries the original message followed by the command text
            ' after substitution, so the literal values sent can be seen.
            Throw New System.Exception(ex.Message & vbCrLf & ModifiedCmd)
        End Try
    End Sub

    ''' <summary>
    ''' Fetches one page of a paged result by handle and page number from the connection.
    ''' </summary>
    Private Function NextPage(ByVal Handle As String, ByVal Page As Integer) As A.Fenteno.csDtoRecordSet
        Return mConnection.FetchPage(Handle, Page)
    End Function

    ' converts reader to data table
    Public Function Reader2Table() As System.Data.DataTable
        ' Builds a DataTable named "Vision" with one column per schema row, then reads every
        ' remaining row into it; the reader is consumed, so later Read calls return False.
        Dim dataColumn As DataColumn
        Dim CopyFields As Int16
        Dim dataRow As DataRow
        Dim myDataTable As New DataTable("Vision")

        ' create the schema for the DataTable
        For CopyFields = 0 To FieldCount - 1
            dataColumn = New DataColumn(GetSchemaTable.Rows(CopyFields)("ColumnName"))
            ' The schema's DataType entry is treated as a type name and resolved with
            ' Type.GetType.
            dataColumn.DataType = System.Type.GetType(GetSchemaTable.Rows(CopyFields)("DataType"))
            myDataTable.Columns.Add(dataColumn)
        Next

        ' create records for DataTable
        While Me.Read
            ' Values come through GetValue, so DateTime columns holding non-dates arrive as
            ' DBNull.
            dataRow = myDataTable.NewRow
            For CopyFields = 0 To FieldCount - 1
                dataRow(CopyFields) = GetValue(CopyFields)
            Next

            myDataTable.Rows.Add(dataRow)
        End While

        Reader2Table = myDataTable
    End Function

    ''' <summary>
    ''' Requests the page after the last one loaded, using the handle cached by the Recordset
    ''' setter.
    ''' </summary>
    Private Function GetNextPage() As A.Fenteno.csDtoRecordSet
        Return NextPage(mHandle, mCurrentPage + 1)
    End Function

#Region "Internal"
    ''' <summary>
    ''' Assigning the schema also fixes the column count used by FieldCount.
    ''' </summary>
    Friend WriteOnly Property Schema() As DataTable
        Set(Value As DataTable)
            mSchemaTable = Value
            mColumnCount = mSchemaTable.Rows.Count()
        End Set
    End Property

    ''' <summary>
    ''' Installs a page of rows and resets the cursor to before its first row; Read calls this again
    ''' for each further page.
    ''' </summary>
    Friend WriteOnly Property Recordset() As A.Fenteno.csDtoRecordSet
        Set(Value As A.Fenteno.csDtoRecordSet)
            Me.mDataset = Value

            ' A result with no Item array is treated as zero rows, so Read returns False.
            If Not Value.Item Is Nothing Then
                mMaxRecords = Me.mDataset.Item.Length
            Else
                mMaxRecords = 0
            End If
            ' Paging state is read only from the page just assigned; for a later page this
            ' refreshes mLastPage.
            Me.mPaging = Me.mDataset.Page.Active

            ' start at first record
            mCurrentRecord = -1

            If mPaging Then
                ' cache info for paging
                Me.mHandle = mDataset.Page.Handle()
                Me.mPageSize = mDataset.Page.RowsPerPage()
                ' skip to next page (for reader, always return the first page)
                mCurrentPage += 1
                ' record last page seen
                mLastPage = mDataset.Page.LastPage()
            End If

        End Set
    End Property
#End Region

    ''' <summary>
    ''' Releases the result set; IsClosed then returns True, and any row access through Groom fails.
    ''' </summary>
    Public Sub Close() Implements IDataReader.Close
        mDataset = Nothing
    End Sub

    ''' <summary>
    ''' The getter has no Return, so it yields 0.
    ''' </summary>
    ReadOnly Property Depth() As Integer Implements IDataReader.Depth
        Get
        End Get
    End Property

    Public Function GetSchemaTable() As DataTable Implements IDataReader.GetSchemaTable
        Return Me.mSchemaTable
    End Function

    ''' <summary>
    ''' Closed means no result set is held, which is also the case before Run has been called.
    ''' </summary>
    ReadOnly Property IsClosed() As Boolean Implements IDataReader.IsClosed
        Get
            Return (mDataset Is Nothing)
        End Get
    End Property

    Public Function NextResult() As Boolean Implements IDataReader.NextResult
        ' only a single result set is returned
        Return False
    End Function

    ''' <summary>
    ''' Advances one row, loading the next page when the current one is used up. With 50 rows per
    ''' page, the Read after row 49 sets the index to 50, fetches the next page, which resets it to
    ''' -1, and the increment brings it to 0.
    ''' </summary>
    Public Function Read() As Boolean Implements IDataReader.Read
        ' moves to the next record.  This is also used as the initiator
        mCurrentRecord = mCurrentRecord + 1
        If mPaging Then
            ' Pages are requested only while the last page has not been seen; after that the index
            ' simply runs past the end.
            If Not mLastPage And mCurrentRecord >= mMaxRecords Then
                ' time to get a new record, so load the dataset
                Recordset = GetNextPage()

                ' again move to first record
                mCurrentRecord += 1
            End If
        End If

        ' True only when the index falls inside the current page; an empty page always gives
        ' False.
        Return Not (mCurrentRecord >= mMaxRecords Or mMaxRecords = 0)
    End Function

    ''' <summary>
    ''' The getter has no Return, so it yields 0.
    ''' </summary>
    ReadOnly Property RecordsAffected() As Integer Implements IDataReader.RecordsAffected
        Get
        End Get
    End Property
#End Region

#Region " IDataRecord implementation "
    ''' <summary>
    ''' Returns 0 until Run has assigned a schema.
    ''' </summary>
    ReadOnly Property FieldCount() As Integer Implements IDataRecord.FieldCount
        Get
            Try
                Return mColumnCount
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The typed getters return the raw value through Groom and rely on Visual Basic's implicit
    ''' conversion from Object, so a value that cannot convert raises a cast exception.
    ''' </summary>
    Public Function GetBoolean(ByVal i As Integer) As Boolean Implements IDataRecord.GetBoolean
        Return Groom(i)
    End Function

    Public Function GetByte(ByVal i As Integer) As Byte Implements IDataRecord.GetByte
        Return Groom(i)
    End Function

    Public Function GetBytes(ByVal i As Integer, _
                             ByVal fieldOffset As Long, _
                             ByVal buffer As Byte(), _
                             ByVal bufferoffset As Integer, _
                             ByVal length As Integer) As Long Implements IDataRecord.GetBytes
        ' GetBytes, GetChars, GetData and GetValues all throw NotImplementedException.
        Throw New NotImplementedException()
    End Function

    Public Function GetChar(ByVal i As Integer) As Char Implements IDataRecord.GetChar
        Return Groom(i)
    End Function

    Public Function GetChars(ByVal i As Integer, ByVal fieldoffset As Long, _
                             ByVal buffer As Char(), ByVal bufferoffset As Integer, _
                             ByVal length As Integer) As Long Implements IDataRecord.GetChars
        ' label: not implemented
        Throw New NotImplementedException()
    End Function

    Public Function GetData(ByVal i As Integer) As IDataReader Implements IDataRecord.GetData
        ' label: not implemented
        Throw New NotImplementedException()
    End Function

    Public Function GetDataTypeName(ByVal i As Integer) As String Implements IDataRecord.GetDataTypeName
        ' The name comes from the runtime type of the current value, not from the schema; for
        ' DBNull it is "DBNull".
        Return Groom(i).GetType().Name()
    End Function

    Public Function GetDateTime(ByVal i As Integer) As DateTime Implements IDataRecord.GetDateTime
        Return Groom(i)
    End Function

    Public Function GetDecimal(ByVal i As Integer) As Decimal Implements IDataRecord.GetDecimal
        Return Groom(i)
    End Function

    Public Function GetDouble(ByVal i As Integer) As Double Implements IDataRecord.GetDouble
        Return Groom(i)
    End Function

    Public Function GetFieldType(ByVal i As Integer) As Type Implements IDataRecord.GetFieldType
        Try
            ' The DataType entry in the schema row is a type name; any failure, including an index
            ' past the last column, yields Nothing.
            Return System.Type.GetType(mSchemaTable.Rows(i)("DataType"))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function GetFloat(ByVal i As Integer) As Single Implements IDataRecord.GetFloat
        Return Groom(i)
    End Function

    ''' <summary>
    ''' Groom returns DBNull rather than Nothing for a cleared date, so the cast branch is the one
    ''' normally taken.
    ''' </summary>
    Public Function GetGuid(ByVal i As Integer) As Guid Implements IDataRecord.GetGuid
        Dim temp = Groom(i)
        If temp Is Nothing Then
            Return Nothing
        Else
            Return CType(temp, System.Guid)
        End If
    End Function

    Public Function GetInt16(ByVal i As Integer) As Short Implements IDataRecord.GetInt16
        Return Groom(i)
    End Function

    Public Function GetInt32(ByVal i As Integer) As Integer Implements IDataRecord.GetInt32
        Return Groom(i)
    End Function

    Public Function GetInt64(ByVal i As Integer) As Long Implements IDataRecord.GetInt64
        Return Groom(i)
    End Function

    ''' <summary>
    ''' Any failure, including an out-of-range index, returns an empty string instead of throwing.
    ''' </summary>
    Public Function GetName(ByVal i As Integer) As String Implements IDataRecord.GetName
        Try
            Return mSchemaTable.Rows(i)("ColumnName")
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Finds a column by name without regard to case, checking BaseColumnName for every column
    ''' before trying ColumnName.
    ''' </summary>
    Public Function GetOrdinal(ByVal name As String) As Integer Implements IDataRecord.GetOrdinal
        Dim row As DataRow
        Dim Column As Int16
        Dim Flag As Boolean = False
        Try
            For Each row In mSchemaTable.Rows
                ' LCase makes the match case-insensitive; the first matching column wins.
                Flag = (LCase(name) = LCase(row("BaseColumnName")))
                If Flag Then
                    Return Column
                End If
                Column += 1
            Next
            ' The counter is reset because the second search walks the schema rows again from the
            ' start.
            Column = 0
            If Not Flag Then
                For Each row In mSchemaTable.Rows
                    Flag = (LCase(name) = LCase(row("ColumnName")))
                    If Flag Then
                        Return Column
                    End If
                    Column += 1
                Next
            End If

            If Not Flag Then
                ' raise error
                Throw New Exception("Column '" & name & "' not found")
            End If
        Catch ex As Exception
            ' Every failure, including "not found", is rethrown as a plain Exception carrying only
            ' the message.
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function GetString(ByVal i As Integer) As String Implements IDataRecord.GetString
        Return Groom(i)
    End Function

    ''' <summary>
    ''' Needs a successful Read first, since Groom indexes the current row.
    ''' </summary>
    Public Function GetValue(ByVal i As Integer) As Object Implements IDataRecord.GetValue
        Return Groom(i)
    End Function

    Public Function GetValues(ByVal values() As Object) As Integer Implements IDataRecord.GetValues
        ' label: not implemented
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' True for values that are stored as DBNull and also for DateTime values Groom cleared because
    ''' they were not valid dates.
    ''' </summary>
    Public Function IsDBNull(ByVal i As Integer) As Boolean Implements IDataRecord.IsDBNull
        Return Groom(i) Is DBNull.Value
    End Function

    ''' <summary>
    ''' Returns the schema's ColumnSize for the column, or 0 on any failure such as an index out of
    ''' range.
    ''' </summary>
    Public Function ColumnWidth(ByVal i As Int16) As Int16
        Try
            Return mSchemaTable.Rows(i)("ColumnSize")
        Catch ex As Exception
            Return 0
        End Try
    End Function


#End Region

#Region " Cleanup "
    ''' <summary>
    ''' Reads column i of the current row and, if the schema says DateTime but IsDate rejects the
    ''' value, returns DBNull instead. Every value getter and both Item properties go through here.
    ''' </summary>
    Private Function Groom(ByVal i As Integer) As Object
        Dim temp = Me.mDataset.Item(CInt(mCurrentRecord)).Value(i)
        Dim FieldTypeName = GetFieldType(i).Name()


        ' The type test uses the schema's declared type, so a text column holding a date-like
        ' string is left alone.
        If FieldTypeName = "DateTime" AndAlso Not IsDate(temp) Then
            temp = DBNull.Value
        End If
        Return temp
    End Function
    ''' <summary>
    ''' Indexing by position goes through Groom like the typed getters.
    ''' </summary>
    Public ReadOnly Property Item(ByVal i As Integer) As Object Implements IDataRecord.Item
        Get
            Return Groom(i)
        End Get
    End Property
    ''' <summary>
    ''' Indexing by name resolves the ordinal first, so an unknown name raises the "not found"
    ''' exception.
    ''' </summary>
    Public ReadOnly Property Item(ByVal name As String) As Object Implements IDataRecord.Item
        Get
            Return Groom(GetOrdinal(name))
        End Get
    End Property
    ''' <summary>
    ''' Disposing only closes the reader by releasing the result set.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Me.Close()
    End Sub

#End Region

End Class


#Region " LsAgParameter "

''' <summary>
''' sqlClient ParameterCollection
''' </summary>
''' <remarks></remarks>
Public Class LsAgParameter
    Inherits System.Object
    Implements IDbDataParameter


    ''' <summary>
    ''' Default constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' Creates an unnamed parameter; it must be named before a collection will accept it.
        Me.New(Nothing, DbType.AnsiString)
    End Sub

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="parameterName">name of parameter</param>
    ''' <param name="type">data type</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal parameterName As String, ByVal type As DbType)
        ' Setting a type that is not AnsiString here keeps the Value setter from inferring one
        ' later.
        mParamName = parameterName
        mDbType = type
    End Sub

    ''' <summary>
    ''' Constructor. sets type of created parameter
    ''' </summary>
    ''' <param name="parameterName">name of parameter</param>
    ''' <param name="value">value of parameter</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal parameterName As String, ByVal value As Object)
        ' The type is still the field default, AnsiString, so assigning the value infers the type
        ' from it.
        mParamName = parameterName
        Me.value = value
    End Sub

    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <param name="parameterName">name of parameter</param>
    ''' <param name="type">data type</param>
    ''' <param name="sourceColumn">source table column name</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal parameterName As String, ByVal type As DbType, ByVal sourceColumn As String)
        ' The source column is stored; nothing in this file reads it.
        mParamName = parameterName
        mDbType = type
        mSourceColumn = sourceColumn
    End Sub


#Region "Interface Implmentation "
    ''' <summary>
    ''' AnsiString doubles as "not yet set": the Value setter infers a type only while this is the
    ''' value.
    ''' </summary>
    Private mDbType As DbType = DbType.AnsiString
    Private mDirection As ParameterDirection = ParameterDirection.Input
    Private mNullable As Boolean = False
    Private mParamName As String
    Private mSourceColumn As String
    Private mSourceVersion As DataRowVersion = DataRowVersion.Current
    ''' <summary>
    ''' Value as assigned; FormattedValue turns it into SQL text according to mDbType.
    ''' </summary>
    Private mValue As Object
    Private mPrecision As Byte
    Private mScale As Byte
    Private mSize As Integer


    ''' <summary>
    ''' Defines which data object for this parameter.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DbType() As System.Data.DbType Implements System.Data.IDataParameter.DbType
        Get
            Return mDbType
        End Get
        Set(ByVal Value As System.Data.DbType)
            mDbType = Value
        End Set
    End Property


    ''' <summary>
    ''' Parameter direction.  Defaults to Input
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Direction() As System.Data.ParameterDirection Implements System.Data.IDataParameter.Direction
        Get
            Return mDirection
        End Get
        Set(ByVal Value As System.Data.ParameterDirection)
            mDirection = Value
        End Set
    End Property


    ''' <summary>
    ''' Can this field be null?
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>only used for output fields</remarks>
    Public ReadOnly Property IsNullable() As Boolean Implements System.Data.IDataParameter.IsNullable
        Get
            Return mNullable
        End Get
    End Property


    ''' <summary>
    ''' name of parameter
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ParameterName() As String Implements System.Data.IDataParameter.ParameterName
        Get
            Return mParamName
        End Get
        Set(ByVal Value As String)
            mParamName = Value
        End Set
    End Property

    ''' <summary>
    ''' Source column within table used to populate value.  If not set, then the
    ''' ParameterName (sans "@") is used.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SourceColumn() As String Implements System.Data.IDataParameter.SourceColumn
        Get
            Return mSourceColumn
        End Get
        Set(ByVal Value As String)
            mSourceColumn = Value
        End Set
    End Property


    ''' <summary>
    ''' unclear what this does.  default is Current.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SourceVersion() As System.Data.DataRowVersion Implements System.Data.IDataParameter.SourceVersion
        Get
            Return mSourceVersion
        End Get
        Set(ByVal Value As System.Data.DataRowVersion)
            mSourceVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' value of parameter.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Value() As Object Implements System.Data.IDataParameter.Value
        Get
            Return mValue
        End Get
        Set(ByVal Value As Object)
            mValue = Value
            ' Inference happens only while the type is still AnsiString. After Value = 5 sets
            ' Int32, a later Value = "x" keeps Int32, so FormattedValue writes x without quotes.
            If mDbType = DbType.AnsiString Then
                ' we infer the DbType from the type of the mValue...
                mDbType = inferType(Value)
            End If
        End Set
    End Property

#End Region

    Public Property Precision() As Byte Implements System.Data.IDbDataParameter.Precision
        Get
            Return mPrecision
        End Get
        Set(ByVal Value As Byte)
            mPrecision = Value
        End Set
    End Property

    Public Property Scale() As Byte Implements System.Data.IDbDataParameter.Scale
        Get
            Return mScale
        End Get
        Set(ByVal Value As Byte)
            mScale = Value
        End Set
    End Property

    Public Property Size() As Integer Implements System.Data.IDbDataParameter.Size
        Get
            Return mSize
        End Get
        Set(ByVal Value As Integer)
            mSize = Value
        End Set
    End Property

    ' below this line is not part of the interface.

    ''' <summary>
    ''' infers SqlDbType from type of value if not explicitly set
    ''' </summary>
    ''' <param name="value">value to examine</param>
    ''' <returns>inferred DbType</returns>
    ''' <remarks></remarks>
    Private Function inferType(ByVal value As Object) As System.Data.DbType

        ' Handle null values as objects (since they have no type!).
        If value Is Nothing Then
            ' Nothing and DBNull both map to Object, which FormattedValue writes as the '<IS
            ' NULL>' literal.
            Return DbType.Object
        End If

        ' Determine the type of value and return the type of parameter.
        Select Case Type.GetTypeCode(value.GetType())
            Case TypeCode.DBNull
                Return DbType.Object
            Case TypeCode.Boolean
                Return DbType.Boolean
            Case TypeCode.Byte
                ' SqlDbType.VarBinary
                Return DbType.Byte
            Case TypeCode.Char
                ' SqlDbType.NVarChar
            Case TypeCode.DateTime
                Return DbType.DateTime
            Case TypeCode.Decimal
                Return DbType.Decimal
            Case TypeCode.Double
                Return DbType.Double
            Case TypeCode.Int16
                Return DbType.Int16
            Case TypeCode.Int32
                Return DbType.Int32
            Case TypeCode.Int64
                Return DbType.Int64
            ' Any value whose type code is Object, such as a Guid or an array, maps to
            ' DbType.Object and is formatted through ToString.
            Case TypeCode.Object
                ' SqlDbType.VarBinary
                Return DbType.Object
            Case TypeCode.SByte
                Return DbType.SByte
            Case TypeCode.Single
                Return DbType.Single
            Case TypeCode.String
                Return DbType.String
            Case TypeCode.UInt16
                Return DbType.UInt16
            Case TypeCode.UInt32
                Return DbType.UInt32
            Case TypeCode.UInt64
                ' UInt64 values are rejected outright rather than mapped.
                Throw New SystemException("Invalid data type")
            Case TypeCode.Empty
                Throw New SystemException("Invalid data type")
            Case Else
                ' Unknown/unsupported data type.
                ' (This should never happen).
                Throw New SystemException("Value is of unknown data type")
        End Select

    End Function

    ''' <summary>
    ''' value of parameter, properly formatted for embedding in a sql expression
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function FormattedValue() As String
        ' Builds the literal that SubstituteParms puts into the command text in place of the
        ' parameter name.
        Select Case mDbType
            Case DbType.AnsiString, DbType.String, DbType.AnsiStringFixedLength, DbType.StringFixedLength
                ' All string types are quoted and escaped by Groom.
                Return Groom(mValue.ToString())
            Case DbType.Date, DbType.DateTime
                ' Only the date part is written, with no zero padding, so a single-digit month or
                ' day appears as one digit inside the quotes.
                Return "'" & CDate(mValue).Year() & "-" & CDate(mValue).Month() & "-" & CDate(mValue).Day() & "'"
            Case DbType.Object
                Dim IsNullValued As Boolean = True
                ' Either comparison is true only when the value is Nothing or DBNull, and both
                ' give the quoted '<IS NULL>' marker.
                If IsNullValued = (mValue Is Nothing) OrElse IsNullValued = (mValue Is DBNull.Value) Then
                    Return "'<IS NULL>'"
                Else
                    Return mValue.ToString
                End If
            Case Else
                ' Numeric and Boolean values are written with ToString and no quotes.
                Return mValue.ToString()
        End Select
    End Function

    ' strip the quote markers from the string, but for {/qt},{/qt} between the items of a list, and enclose
    ' it in quotes, so each item goes in as one literal
    Private Function Groom(ByVal blurb As String) As String
        ' Quotes in the value are doubled before the list separator "','" is inserted, so the
        ' quotes added between items stay unescaped. "{/qt}a{/qt},{/qt}b{/qt}" becomes 'a','b'.
        If blurb.IndexOf("{/qt}") >= 0 Then
            Return "'" & blurb.Replace("'", "''").Replace("{/qt},{/qt}", "','").Replace("{/qt}", "") & "'"
        ElseIf blurb.IndexOf("{/^qt}") >= 0 Then
            ' The {/^qt} markers are removed first, then quotes are doubled, so the value becomes
            ' one quoted literal.
            Return "'" & blurb.Replace("{/^qt}", "").Replace("'", "''") & "'"
        Else
            ' enclose value in single quotes
            Return "'" & blurb.Replace("'", "''") & "'"
        End If
    End Function
End Class

''' <summary>
''' Parameters collection.  For convenience, includes a constructor to generate a named parameter
'''   with a value.
''' </summary>
''' <remarks>creates parameters from data object convenience functions(sqlParameterCollection.AddWithValue()
''' is the method we are replacing).</remarks>
Public Class LsAgParameters
    Inherits System.Collections.ArrayList
    Implements IDataParameterCollection

    ''' <summary>
    ''' Default constructor.  No, really.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Looks a parameter up by name via IndexOf; an unknown name gives index -1, which ArrayList
    ''' rejects with an out-of-range exception.
    ''' </summary>
    Default Public Overloads Property Item(ByVal parameterName As String) As Object Implements System.Data.IDataParameterCollection.Item
        Get
            Return Me.Item(Me.IndexOf(parameterName))
        End Get
        Set(ByVal Value As Object)
            Me.Item(Me.IndexOf(parameterName)) = Value
        End Set
    End Property

    ''' <summary>
    ''' Name lookup here ignores case, kana type and width, while SubstituteParms matches names in
    ''' the command text exactly.
    ''' </summary>
    Public Overloads Function Contains(ByVal parameterName As String) As Boolean Implements System.Data.IDataParameterCollection.Contains
        Return (-1 <> Me.IndexOf(parameterName))
    End Function

    ''' <summary>
    ''' Linear search returning the position of the first parameter whose name matches, or -1.
    ''' </summary>
    Public Shadows Function IndexOf(ByVal parameterName As String) As Integer Implements System.Data.IDataParameterCollection.IndexOf
        Dim index As Integer = 0

        For Each param As LsAgParameter In Me
            If 0 = Me.cultureAwareCompare(param.ParameterName(), parameterName) Then
                Return index
            End If
            index = index + 1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Case-insensitive comparison
    ''' </summary>
    ''' <param name="strA">first string to compare</param>
    ''' <param name="strB">second string to compare</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function cultureAwareCompare(ByVal strA As String, ByVal strB As String) As Integer
        ' Compares using the current culture, ignoring case, kana type and width, so "@Id" and
        ' "@ID" count as the same name.
        Return System.Globalization.CultureInfo.CurrentCulture.CompareInfo.Compare(strA, strB, System.Globalization.CompareOptions.IgnoreCase Or System.Globalization.CompareOptions.IgnoreKanaType Or System.Globalization.CompareOptions.IgnoreWidth)
    End Function

    ''' <summary>
    ''' Removing an unknown name passes -1 to ArrayList.RemoveAt, which throws.
    ''' </summary>
    Public Overloads Sub RemoveAt(ByVal parameterName As String) Implements System.Data.IDataParameterCollection.RemoveAt
        Me.RemoveAt(Me.IndexOf(parameterName))
    End Sub

    ''' <summary>
    ''' Routes untyped adds through the typed overload so the name check applies; a non-parameter
    ''' object fails the cast.
    ''' </summary>
    Public Overrides Function Add(ByVal value As Object) As Integer
        Return Me.Add(CType(value, LsAgParameter))
    End Function

    Overloads Function Add(ByVal value As LsAgParameter) As Integer
        ' Comparing a String with Nothing treats Nothing as an empty string, so both unnamed and
        ' empty-named parameters are rejected.
        If value.ParameterName <> Nothing Then
            Return MyBase.Add(value)
        Else
            Throw New ArgumentException("parameter must be named")
        End If
    End Function

    Overloads Function Add(ByVal parameterName As String, ByVal type As DbType) As Integer
        Return Me.Add(New LsAgParameter(parameterName, type))
    End Function

    ''' <summary>
    ''' The value constructor infers the DbType from the value's runtime type.
    ''' </summary>
    Overloads Function Add(ByVal parameterName As String, ByVal value As Object) As Integer
        Return Me.Add(New LsAgParameter(parameterName, value))
    End Function

    Overloads Function Add(ByVal parameterName As String, ByVal dbType As DbType, ByVal sourceColumn As String) As Integer
        Return Me.Add(New LsAgParameter(parameterName, dbType, sourceColumn))
    End Function
End Class

#End Region

#Region " LsAgTransaction "

''' <summary>
''' Dummy constructor, included purely to give a starting point for transactions in the future.
''' </summary>
''' <remarks>not used or tested</remarks>
Public Class LsAgTransaction
    Implements System.Data.IDbTransaction

    ''' <summary>
    ''' Holds no state; none of its members talks to a connection.
    ''' </summary>
    Sub New()
    End Sub

    ''' <summary>
    ''' Commit and Rollback both return without doing anything.
    ''' </summary>
    Public Sub Commit() Implements System.Data.IDbTransaction.Commit
    End Sub

    Public ReadOnly Property Connection() As System.Data.IDbConnection Implements System.Data.IDbTransaction.Connection
        Get
            ' Always Nothing, so the Rollback branch in Dispose never runs.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property IsolationLevel() As System.Data.IsolationLevel Implements System.Data.IDbTransaction.IsolationLevel
        Get
            ' A fixed level is reported; nothing sets or applies it.
            Return IsolationLevel.ReadCommitted
        End Get
    End Property

    Public Sub Rollback() Implements System.Data.IDbTransaction.Rollback
    End Sub

    ''' <summary>
    ''' Standard dispose pattern: cleanup runs once in the disposing path and finalization is
    ''' suppressed.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            ' Rollback is attempted only when a connection is attached.
            If Me.Connection IsNot Nothing Then
                Me.Rollback()
            End If
        End If
    End Sub
End Class

#End Region
