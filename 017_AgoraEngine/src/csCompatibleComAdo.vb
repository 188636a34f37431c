Imports System.Data

Public Class csConnectionDetails
  Public EngineType As csEngineConstants.LS_CONNECTION
  Public ConnectionStringRaw As String
  Public ConnectionString As String
  Public ConnectionDisplay As String
  Public Provider As String
  Public ProviderHints As String
  Public TimeOut As Integer
  Public IdbCommand As IDbCommand
  Public IdbConnection As IDbConnection
  Public LateBindingActive As Boolean
  Public UserID As String
  Public Password As String
  Public Database As String
  Public DataSource As String
  Public OdbcDSN As String
  Public SqlQuotePrefix As String
  Public SqlQuoteSuffix As String

  Public Sub New()
    Me.EngineType = csEngineConstants.LS_CONNECTION.IS_NONE
    Me.ConnectionStringRaw = ""
    Me.ConnectionString = ""
    Me.ConnectionDisplay = ""
    Me.Provider = ""
    Me.ProviderHints = ""
    Me.TimeOut = 0
    Me.IdbCommand = Nothing
    Me.IdbConnection = Nothing
    Me.LateBindingActive = False
    Me.UserID = ""
    Me.Password = ""
    Me.Database = ""
    Me.DataSource = ""
    Me.OdbcDSN = ""
    Me.SqlQuotePrefix = ""
    Me.SqlQuoteSuffix = ""
  End Sub
  ''' <summary>
  ''' Copies every setting except ConnectionStringRaw and ConnectionDisplay. The command and
  ''' connection objects are copied only when SetObjectsAsWell is True, and then both copies share
  ''' the same objects. Otherwise the clone keeps whatever objects it already held.
  ''' </summary>
  Public Sub Clone(ByRef Seed As csConnectionDetails, Optional ByVal SetObjectsAsWell As Boolean = False)
    Me.EngineType = Seed.EngineType
    Me.ConnectionString = Seed.ConnectionString
    Me.Provider = Seed.Provider
    Me.ProviderHints = Seed.ProviderHints
    Me.TimeOut = Seed.TimeOut
    Me.LateBindingActive = Seed.LateBindingActive
    Me.UserID = Seed.UserID
    Me.Password = Seed.Password
    Me.Database = Seed.Database
    Me.DataSource = Seed.DataSource
    Me.OdbcDSN = Seed.OdbcDSN
    Me.SqlQuotePrefix = Seed.SqlQuotePrefix
    Me.SqlQuoteSuffix = Seed.SqlQuoteSuffix
    If SetObjectsAsWell Then
      Me.IdbCommand = Seed.IdbCommand
      Me.IdbConnection = Seed.IdbConnection
    End If
  End Sub
End Class
'
' CLASS csCompatibleComAdoDbConnection emulates the classic ADO database 
' connection object that is found in the Microsoft Active Data Objects (ADO)
' library as ADODB.Connection. It is a limited emulation that is primarily
' focused on the read-only execution of SQL select commands, and it can not
' emulate forward-only cursoring.
'
Public Class csCompatibleComAdoDbConnection
  Dim _ConDetails As New csConnectionDetails
  '
  ' PASSED a connection details container from the generic database connection
  ' handler set within the engine, this object emulates the ADODB.CONNECTION
  ' object as it was often used in classic VB6
  '
  Public Sub New(ByVal ConDetails As csConnectionDetails)
    _ConDetails = ConDetails
  End Sub
  '
  ' CLOSE behaviour is passed through to the underlying connection object
  '
  Public Sub Close()
    ' Errors are swallowed, including a missing command, so Close can be called on a connection
    ' that was never opened.
    Try
      _ConDetails.IdbCommand.Connection.Close()
    Catch
    End Try
  End Sub
  '
  ' PROVIDE READACCESS to the connection string in use by the command object
  ' that operates against the connection
  '
  Public ReadOnly Property ConnectionString() As String
    Get
      ' Read from the command's live connection, not from the stored ConnectionString, so this
      ' throws when no command is attached.
      Return _ConDetails.IdbCommand.Connection.ConnectionString
    End Get
  End Property
  '
  ' PROVIDE READ ACCESS to the connection timeout of the underlying connection;
  ' a value that is set is ignored
  '
  Public Property CommandTimeout() As Integer
    Get
      Return _ConDetails.IdbCommand.Connection.ConnectionTimeout
    End Get
    Set(ByVal value As Integer)
    End Set
  End Property

  Public Function Execute(ByVal SQLcmd As String) As csCompatibleComAdoDbRecordSet
    Return _Execute(SQLcmd)
  End Function
  ''' <summary>
  ''' Lets late-bound callers pass a Variant-style value; it is converted to String when handed to
  ''' _Execute.
  ''' </summary>
  Public Function Execute(ByVal SQLcmd As Object) As csCompatibleComAdoDbRecordSet
    Return _Execute(SQLcmd)
  End Function
  ''' <summary>
  ''' Any failure, not only a dropped connection, triggers one retry on a freshly opened clone.
  ''' The reopened clone is stored back in _ConDetails, so later calls use its objects and Close
  ''' closes its connection.
  ''' </summary>
  Private Function _Execute(ByVal SQLcmd As String) As csCompatibleComAdoDbRecordSet
    Try
      Return _Execute2(SQLcmd, _ConDetails)
    Catch ex As Exception
      '
      ' HANDLE inactive connections by re-opening a clone of the connection
      ' details before further processing
      '
      Try
        ' Cloned without SetObjectsAsWell, so the clone starts with no command or connection of
        ' its own.
        Dim conDetailsClone As New csConnectionDetails
        conDetailsClone.Clone(_ConDetails)
        '
        ' RE-OPEN the connection
        '
        Dim conLib As New csConnectionLibrary
        conLib.sql_IDbConnectionOpen(conDetailsClone)
        _ConDetails = conDetailsClone
        '
        ' RE-EXECUTE using the connection clone
        '
        Return _Execute2(SQLcmd, conDetailsClone)
      Catch ex2 As Exception
        Throw ex2
      End Try
    End Try
  End Function
  ''' <summary>
  ''' Tries four executions in a fixed order: text reader, text non-query, stored-procedure
  ''' reader, stored-procedure non-query. Only the last attempt's exception reaches the caller.
  ''' Both non-query paths return Nothing, so callers must test the result before using it.
  ''' </summary>
  Private Function _Execute2(ByVal SQLcmd As String, ByRef xConDetails As csConnectionDetails) As csCompatibleComAdoDbRecordSet
    Dim xDr As IDataReader = Nothing
    Try
      '
      ' SELECT statement
      '
      xConDetails.IdbCommand.CommandType = CommandType.Text
      xConDetails.IdbCommand.CommandText = SQLcmd
      xDr = xConDetails.IdbCommand.ExecuteReader()
      ' The recordset takes over this reader and is what closes it.
      Return New csCompatibleComAdoDbRecordSet(xDr)
    Catch
      Try
        '
        ' action statement
        '
        xConDetails.IdbCommand.CommandType = CommandType.Text
        xConDetails.IdbCommand.CommandText = SQLcmd
        xConDetails.IdbCommand.ExecuteNonQuery()
        Return Nothing
      Catch
        Try
          '
          ' STORED PROCEDURE - WITH A RESULT SET
          '
          xConDetails.IdbCommand.CommandType = CommandType.StoredProcedure
          xConDetails.IdbCommand.CommandText = SQLcmd
          xDr = xConDetails.IdbCommand.ExecuteReader()
          Return New csCompatibleComAdoDbRecordSet(xDr)
        Catch
          '
          ' STORED PROCEDURE - WITHOUT A RESULT SET
          '
          xConDetails.IdbCommand.CommandType = CommandType.StoredProcedure
          xConDetails.IdbCommand.CommandText = SQLcmd
          xConDetails.IdbCommand.ExecuteNonQuery()
          Return Nothing
        End Try
      End Try
    End Try
  End Function
End Class
'
' SIMULATES ONLY ONE ITEM IN THE COLLECTION DOWN BELOW THE RECORDSET.FIELDS
' COLLECTION.
'
Public Class csCompatibleComAdoDbRecordSetFieldsItemValue
  ''' <summary>
  ''' Reset to an empty string, not Nothing, before each read, so an empty string is what callers
  ''' see when no value could be read.
  ''' </summary>
  Friend _ItemValue As Object = ""
  Friend _ItemName As Object = ""
  Public ReadOnly Property Value As Object
    Get
      Return _ItemValue
    End Get
  End Property
  Public ReadOnly Property Name As String
    Get
      Return _ItemName
    End Get
  End Property
End Class
'
' RECORDSET FIELD COLLECTION ALLOWS VB6 LIKE ACCESS TO READONLY DATA
' USING TRADITIONAL RECORDSET.FIELDS("fieldname").VALUE OR VIA A 
' FIELD COUNTER YIELDING RECORDSET.FIELDS(2).NAME AND .... VALUE
'
Public Class csCompatibleComAdoDbRecordSetFields
  Friend _dr As IDataReader
  ''' <summary>
  ''' This single instance is returned by every lookup, so a reference kept from Fields(0) changes
  ''' when Fields(1) is read. Copy Value and Name out before the next lookup.
  ''' </summary>
  Friend _ItemValue As New csCompatibleComAdoDbRecordSetFieldsItemValue

  Default Public ReadOnly Property Item(ByVal index As Integer) As csCompatibleComAdoDbRecordSetFieldsItemValue
    Get
      Return _GetFieldValue(index)
    End Get
  End Property
  Default Public ReadOnly Property Item(ByVal index As Short) As csCompatibleComAdoDbRecordSetFieldsItemValue
    Get
      Return _GetFieldValue(index)
    End Get
  End Property
  ''' <summary>
  ''' Lookup by name leaves Name empty. An unknown name or other read error closes the reader, so
  ''' Eof turns True and the remaining rows are lost.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal FieldName As String) As csCompatibleComAdoDbRecordSetFieldsItemValue
    Get
      Try
        Try
          _ItemValue._ItemValue = ""
          _ItemValue._ItemName = ""
        Catch
        End Try
        If _dr Is Nothing Then Return _ItemValue
        If _dr.IsClosed Then Return _ItemValue
        _ItemValue._ItemValue = _dr(FieldName)
        Return _ItemValue
      Catch ex As Exception
        Try
          _dr.Close()
        Catch
        End Try
        Return _ItemValue
      End Try
    End Get
  End Property

  ''' <summary>
  ''' Name is read first in its own Try, so a missing reader or a bad index leaves it empty. An
  ''' index outside 0 to FieldCount - 1 returns an empty Value without closing the reader; any
  ''' other read error closes it. Example: with 3 fields, index 3 gives Name "" and Value "".
  ''' </summary>
  Private Function _GetFieldValue(ByVal index As Integer) As Object
    Try
      Try
        _ItemValue._ItemValue = ""
        _ItemValue._ItemName = _dr.GetName(index)
      Catch
      End Try
      If _dr Is Nothing Then Return _ItemValue
      If _dr.IsClosed Then Return _ItemValue
      If index >= 0 And index <= (_dr.FieldCount - 1) Then
        _ItemValue._ItemValue = _dr(index)
        Return _ItemValue
      End If
      Return _ItemValue
    Catch ex As Exception
      Try
        _dr.Close()
      Catch
      End Try
      Return _ItemValue
    End Try
  End Function
  '
  ' PROVIDE READONLY ACCESS TO COUNT ON THE FIELDS COLLECTION
  '
  Public ReadOnly Property Count() As Integer
    Get
      Try
        ' Returns 0 instead of failing when no reader was ever attached.
        Return _dr.FieldCount
      Catch
        Return 0
      End Try
    End Get
  End Property

End Class
'
' THIS CLASS EMULATES A READONLY DATABASE RECORDSET. IT WAS CREATED TO EMULATE
' THE MICROSOFT ADO CLASS OBJECT SO PROCESSES USING VB6 CODE WITH ADO CAN STILL RUN.
' DATA ACCESS THROUGH THIS CLASS RUNS FROM THE BEGINNING TO THE END:
'
' 1. YOU CAN LOOK AT THE DR RECORD SET DIRECTLY
' 2. EOF REPORTS TRUE ONCE THE READER IS MISSING OR CLOSED
' 3. MOVENEXT READS THE NEXT ROW OF THE DR RECORDSET INTO THE FIELDS POSITION
' 4. CLOSE CLOSES THE DR
'
Public Class csCompatibleComAdoDbRecordSet
  Public dr As IDataReader
  '
  Private _fields As New csCompatibleComAdoDbRecordSetFields
  '
  ' PASSED A READY READER, THE CONSTRUCTOR KEEPS THE DR SO THAT WE
  ' CAN GET ACCESS TO IT LATER USING .DR AND MOVES TO THE FIRST
  ' RECORD IN THE RECORDSET IMMEDIATELY
  '
  Public Sub New(ByRef passdr As IDataReader)
    ' Reads the first row at once so Fields shows row one without a MoveNext. An empty result
    ' closes the reader, so Eof is True straight away. A Nothing reader leaves dr unset, and Eof
    ' is also True.
    Try
      If passdr Is Nothing Then Return
      dr = passdr
      _fields._dr = dr
      If dr.Read() = False Then
        dr.Close()
      End If
    Catch
      Try
        dr.Close()
      Catch
      End Try
    End Try
  End Sub
  '
  ' RECORDSET FIELDS COLLECTION ALLOWS VB6 LIKE ACCESS TO READONLY DATA
  ' USING TRADITIONAL RECORDSET.FIELDS("fieldname").VALUE OR VIA A 
  ' FIELD COUNTER YIELDING RECORDSET.FIELDS(2).NAME AND .... VALUE
  '
  Public ReadOnly Property Fields() As csCompatibleComAdoDbRecordSetFields
    Get
      Return _fields
    End Get
  End Property
  '
  ' EOF IS TRUE WHEN THERE IS NO READER OR THE READER IS CLOSED
  '
  Public Function Eof() As Boolean
    Try
      ' Re-points Fields at dr on every check, so a reader assigned to the public dr field is
      ' used by later field reads.
      _fields._dr = dr
      If dr Is Nothing Then Return True
      If dr.IsClosed Then Return True
      Return False
    Catch
      Try
        dr.Close()
      Catch
      End Try
      Return True
    End Try
  End Function
  '
  ' MOVES DOWN THE ROW, CLOSING THE READER AFTER THE LAST ONE
  '
  Public Sub MoveNext()
    Try
      ' Reading past the last row closes the reader, which is how Eof detects the end. With no
      ' reader the error is swallowed and the call does nothing.
      If dr.Read() = False Then
        dr.Close()
      End If
      _fields._dr = dr
    Catch
      Try
        dr.Close()
      Catch
      End Try
    End Try
  End Sub

  Public Sub Close()
    Try
      If dr Is Nothing Then Return
      If dr.IsClosed = False Then
        dr.Close()
      End If
    Catch
    End Try
  End Sub

  Public Function RecordCount() As Integer
    Try
      Return 1
    Catch
      Return 0
    End Try
  End Function

End Class
