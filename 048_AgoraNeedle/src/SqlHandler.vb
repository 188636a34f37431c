Option Strict On
Option Explicit On

''' <summary>
''' Builds one statement on a table from the values its caller adds, and runs it on an open
''' product connection with the values as parameters. The Execute calls report success; a failed
''' statement leaves its exception in LastException.
''' </summary>
Public MustInherit Class SqlHandlerBase

  Protected ReadOnly TableName As String
  Private ReadOnly _Where As New List(Of String)
  Private ReadOnly _WhereValues As New List(Of Object)
  Public LastException As Exception

  Protected Sub New(ByVal TableName As String)
    Me.TableName = TableName
  End Sub

  Public Sub AddWhereValue(ByVal Name As String, ByVal Value As Object)
    AddWhereValue(Name, Value, SqlHandlerOperator.Equals)
  End Sub

  Public Sub AddWhereValue(ByVal Name As String, ByVal Value As Object, ByVal [Operator] As SqlHandlerOperator)
    Select Case [Operator]
      Case SqlHandlerOperator.NotEquals : AddWhereValue(Name, Value, "<>")
      Case SqlHandlerOperator.GreaterThan : AddWhereValue(Name, Value, ">")
      Case SqlHandlerOperator.GreaterThanEqualTo : AddWhereValue(Name, Value, ">=")
      Case SqlHandlerOperator.LessThan : AddWhereValue(Name, Value, "<")
      Case SqlHandlerOperator.LessThanEqualTo : AddWhereValue(Name, Value, "<=")
      Case Else : AddWhereValue(Name, Value, "=")
    End Select
  End Sub

  ''' <summary>
  ''' Operator is the comparison as SQL writes it ("=", "&lt;&gt;", "&gt;=" ...).
  ''' </summary>
  Public Sub AddWhereValue(ByVal Name As String, ByVal Value As Object, ByVal [Operator] As String)
    _Where.Add(Name & " " & [Operator] & " ?")
    _WhereValues.Add(Value)
  End Sub

  ''' <summary>
  ''' With IsExpression the value is the SQL that follows the column name as it stands (such as
  ''' an IN list the caller has built); without it the column must equal the value.
  ''' </summary>
  Public Sub AddWhereValue(ByVal Name As String, ByVal Value As Object, ByVal IsExpression As Boolean)
    If IsExpression Then
      _Where.Add(Name & " " & CStr(Value))
    Else
      AddWhereValue(Name, Value, "=")
    End If
  End Sub

  Protected Function WhereClause() As String
    If _Where.Count = 0 Then Return ""
    Return " WHERE " & String.Join(" AND ", _Where)
  End Function

  ''' <summary>
  ''' Runs the statement with its parameters: first those of the statement's own part, then the
  ''' WHERE values. ProductCode names the product connection in the warning of a failure.
  ''' </summary>
  Protected Function Run(ByVal Connection As ADODB.Connection, ByVal ProductCode As String, ByVal Sql As String, ByVal Values As List(Of Object)) As ADODB.Recordset
    Dim Command As New ADODB.CommandClass
    Command.ActiveConnection = Connection
    Command.CommandText = Sql & WhereClause()
    For Each Value As Object In Values
      Command.Parameters.Add(Command.CreateParameter(Value:=ParameterValue(Value)))
    Next
    For Each Value As Object In _WhereValues
      Command.Parameters.Add(Command.CreateParameter(Value:=ParameterValue(Value)))
    Next
    Dim RecordsAffected As Object = Nothing
    Try
      LastException = Nothing
      Return Command.Execute(RecordsAffected)
    Catch ex As Exception
      LastException = ex
      System.Diagnostics.Debug.WriteLine(ProductCode & ": " & Command.CommandText & ": " & ex.Message)
      Throw
    End Try
  End Function

  ''' <summary>
  ''' Enums go in as their number, Nothing as NULL.
  ''' </summary>
  Private Shared Function ParameterValue(ByVal Value As Object) As Object
    If Value Is Nothing Then Return DBNull.Value
    If TypeOf Value Is [Enum] Then Return Convert.ToInt32(Value)
    Return Value
  End Function

  Protected Function TryRun(ByVal Connection As ADODB.Connection, ByVal ProductCode As String, ByVal Sql As String, ByVal Values As List(Of Object)) As Boolean
    Try
      Run(Connection, ProductCode, Sql, Values)
      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function

End Class

''' <summary>
''' INSERT of one row; the values are added in the table's column order.
''' </summary>
Public Class SqlHandlerInsert
  Inherits SqlHandlerBase

  Private ReadOnly _Marks As New List(Of String)
  Private ReadOnly _Values As New List(Of Object)

  Public Sub New(ByVal TableName As String)
    MyBase.New(TableName)
  End Sub

  ''' <summary>
  ''' With IsLiteral the value is written into the statement as it stands (such as the 0 that
  ''' holds a blob column's place until the blob is written); else it is a parameter.
  ''' </summary>
  Public Sub AddValue(ByVal Value As Object, Optional ByVal IsLiteral As Boolean = False)
    If IsLiteral Then
      _Marks.Add(CStr(Value))
    Else
      _Marks.Add("?")
      _Values.Add(Value)
    End If
  End Sub

  Public Function Execute(ByVal Connection As ADODB.Connection, ByVal ProductCode As String) As Boolean
    Return TryRun(Connection, ProductCode, "INSERT INTO " & TableName & " VALUES (" & String.Join(", ", _Marks) & ")", _Values)
  End Function

End Class

''' <summary>
''' UPDATE of the rows that the WHERE values select.
''' </summary>
Public Class SqlHandlerUpdate
  Inherits SqlHandlerBase

  Private ReadOnly _Set As New List(Of String)
  Private ReadOnly _Values As New List(Of Object)

  Public Sub New(ByVal TableName As String)
    MyBase.New(TableName)
  End Sub

  Public Sub AddUpdateValue(ByVal Name As String, ByVal Value As Object)
    _Set.Add(Name & " = ?")
    _Values.Add(Value)
  End Sub

  Public Function Execute(ByVal Connection As ADODB.Connection, ByVal ProductCode As String) As Boolean
    If _Set.Count = 0 Then Return False
    Return TryRun(Connection, ProductCode, "UPDATE " & TableName & " SET " & String.Join(", ", _Set), _Values)
  End Function

End Class

''' <summary>
''' DELETE of the rows that the WHERE values select (every row where none is added).
''' </summary>
Public Class SqlHandlerDelete
  Inherits SqlHandlerBase

  Public Sub New(ByVal TableName As String)
    MyBase.New(TableName)
  End Sub

  Public Function Execute(ByVal Connection As ADODB.Connection, ByVal ProductCode As String) As Boolean
    Return TryRun(Connection, ProductCode, "DELETE FROM " & TableName, New List(Of Object))
  End Function

End Class

''' <summary>
''' SELECT of the named columns (all where none is named); after Execute the rows are read with
''' EOF, GetValue and MoveNext, and Finish closes them.
''' </summary>
Public Class SqlHandlerSelect
  Inherits SqlHandlerBase

  Private ReadOnly _Columns As New List(Of String)
  Private _Rows As ADODB.Recordset

  Public Sub New(ByVal TableName As String)
    MyBase.New(TableName)
  End Sub

  Public Sub AddSelectColumnName(ByVal Name As String)
    _Columns.Add(Name)
  End Sub

  Public Function Execute(ByVal Connection As ADODB.Connection, ByVal ProductCode As String) As Boolean
    Dim Columns As String = If(_Columns.Count = 0, "*", String.Join(", ", _Columns))
    Try
      _Rows = Run(Connection, ProductCode, "SELECT " & Columns & " FROM " & TableName, New List(Of Object))
      Return _Rows IsNot Nothing
    Catch ex As Exception
      Return False
    End Try
  End Function

  Public ReadOnly Property EOF() As Boolean
    Get
      Return _Rows Is Nothing OrElse _Rows.EOF
    End Get
  End Property

  Public Function GetValue(ByVal Index As Integer) As Object
    Return _Rows.Fields(Index).Value
  End Function

  Public Sub MoveNext()
    _Rows.MoveNext()
  End Sub

  Public Sub Finish()
    If _Rows IsNot Nothing Then _Rows.Close()
    _Rows = Nothing
  End Sub

End Class
