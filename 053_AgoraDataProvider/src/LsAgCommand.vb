' Implements IDbCommand on top of LsAgConnection, with reading as the only working way to run a
' command. ExecuteReader builds an LsAgDataReader from the command's connection and parameter
' collection, then runs the command text through it. ExecuteScalar reads through that same path.
' Only Text command type and a zero timeout are accepted. Cancel and Prepare throw, and
' ExecuteNonQuery is not implemented. Changing the connection clears the transaction. Two helpers
' turn objects to and from XML, one of them for csDtoQueryItem.
Imports System.Data

Imports System.Data.SqlClient
Imports Agora.DataProvider.Agora.WS.Fenteno
Imports System.IO
Imports System.Xml.Serialization

Public Class LsAgCommand
    Implements System.Data.IDbCommand


#Region " Constructors "
    Public Sub New()
        MyClass.New("", Nothing)
    End Sub
    Public Sub New(ByVal pConnection As LsAgConnection)
        MyClass.New("", pConnection)
    End Sub
    ''' <summary>
    ''' Both shorter overloads forward here with empty text, and the parameterless one also passes a
    ''' Nothing connection, so a connection must be set before executing.
    ''' </summary>
    Public Sub New(ByVal pCommandText As String, ByVal pConnection As LsAgConnection)


        mCommandText = pCommandText
        mConnection = pConnection
    End Sub
#End Region

#Region " Private & Local "
    Private mConnection As LsAgConnection
    Private mCommandText As String
    Private mCommandType As CommandType = System.Data.CommandType.Text
    Private mTransaction As LsAgTransaction
    Private mUpdatedRowSource As UpdateRowSource = UpdateRowSource.None
    ''' <summary>
    ''' Each command gets its own collection; what callers add through Parameters is exactly what
    ''' the reader receives at execution.
    ''' </summary>
    Private mParameters As LsAgParameters = New LsAgParameters()
#End Region

#Region " Methods "
    Public Sub Cancel() Implements System.Data.IDbCommand.Cancel
        Throw New NotSupportedException()
    End Sub
    Public Property CommandText() As String Implements System.Data.IDbCommand.CommandText
        Get
            Return mCommandText
        End Get
        Set(ByVal Value As String)
            mCommandText = Value
        End Set
    End Property
    Public Property CommandTimeout() As Integer Implements System.Data.IDbCommand.CommandTimeout
        Get
            Return 0
        End Get
        Set(ByVal Value As Integer)
            ' Only 0 is accepted; a caller setting a timeout such as 30 gets
            ' NotSupportedException.
            If Value <> 0 Then
                Throw New NotSupportedException()
            End If
        End Set
    End Property
    Public Property CommandType() As System.Data.CommandType Implements System.Data.IDbCommand.CommandType
        Get
            Return mCommandType
        End Get
        Set(ByVal Value As System.Data.CommandType)
            If Value <> CommandType.Text Then
                Throw New NotSupportedException("Only Text Command type is supported")
            End If

            mCommandType = Value
        End Set
    End Property
    Public Property Connection() As System.Data.IDbConnection Implements System.Data.IDbCommand.Connection
        Get
            Return mConnection
        End Get
        Set(ByVal Value As System.Data.IDbConnection)
            ' Assigning a different connection clears the transaction first, so a transaction from
            ' the old connection is not carried over; reassigning the same instance keeps it.
            ' DirectCast throws InvalidCastException for any connection that is not an
            ' LsAgConnection, while Nothing passes.
            If mConnection IsNot Value Then Transaction = Nothing
            mConnection = DirectCast(Value, LsAgConnection)
        End Set
    End Property
    Public Function CreateParameter() As System.Data.IDbDataParameter Implements System.Data.IDbCommand.CreateParameter
        Return New LsAgParameter()
    End Function
    Public ReadOnly Property Parameters() As System.Data.IDataParameterCollection Implements System.Data.IDbCommand.Parameters
        Get
            Return mParameters
        End Get
    End Property
    Public Sub Prepare() Implements System.Data.IDbCommand.Prepare
        Throw New NotSupportedException()
    End Sub
    Public Property Transaction() As System.Data.IDbTransaction Implements System.Data.IDbCommand.Transaction
        Get
            Return mTransaction
        End Get
        Set(ByVal Value As System.Data.IDbTransaction)
            ' DirectCast accepts Nothing or an LsAgTransaction; any other transaction type throws
            ' InvalidCastException.
            mTransaction = DirectCast(Value, LsAgTransaction)
        End Set
    End Property
    Public Property UpdatedRowSource() As System.Data.UpdateRowSource Implements System.Data.IDbCommand.UpdatedRowSource
        Get
            Return mUpdatedRowSource
        End Get
        Set(ByVal Value As System.Data.UpdateRowSource)
            mUpdatedRowSource = Value
        End Set
    End Property
    Public Function ExecuteNonQuery() As Integer Implements System.Data.IDbCommand.ExecuteNonQuery
        Throw New NotImplementedException()
    End Function
    Public Function ExecuteReader() As System.Data.IDataReader Implements System.Data.IDbCommand.ExecuteReader
        Return ExecuteReader(CommandBehavior.Default)
    End Function
    Public Function ExecuteReader(ByVal behavior As System.Data.CommandBehavior) As System.Data.IDataReader Implements System.Data.IDbCommand.ExecuteReader
        ' Connection, parameters and text are read at call time, so changes made after creating
        ' the command still apply. Any failure is rethrown as a plain Exception whose message is
        ' the original message, a newline and the command text, with no inner exception attached.
        Try
            Dim reader As New LsAgDataReader(mConnection, mParameters)
            reader.Run(mCommandText, behavior)
            Return reader
        Catch ex As Exception
            Throw New Exception(ex.Message & ControlChars.NewLine & mCommandText)
        End Try
    End Function
    Public Function Deserialize(ByVal xml As String) As csDtoQueryItem
        ' XmlSerializer throws InvalidOperationException when the XML does not match
        ' csDtoQueryItem.
        Dim X As New XmlSerializer(GetType(csDtoQueryItem))
        Dim Reader As New StringReader(xml)
        Return CType(X.Deserialize(Reader), csDtoQueryItem)
    End Function
    Public Function Serialize(ByVal X As Object) As String
        ' Uses the runtime type of X, so a derived object writes its own members; a Nothing
        ' argument fails at X.GetType.
        Dim Serializer As New XmlSerializer(X.GetType)
        Dim WriteString As New StringWriter
        Serializer.Serialize(WriteString, X)
        Return WriteString.ToString()
    End Function
    Public Function ExecuteScalar() As Object Implements System.Data.IDbCommand.ExecuteScalar
        ' Indexes the returned reader by 0, giving column 0 of the row the reader is positioned on
        ' after Run. No Read is called here, and the reader is not closed.
        Return ExecuteReader()(0)
    End Function

    Public Sub Dispose() Implements System.Data.IDbCommand.Dispose
        ' Disposing the command releases its reference to the connection but leaves the
        ' connection open for other commands that share it.
        If (mConnection IsNot Nothing) Then
            mConnection = Nothing
        End If
    End Sub

#End Region

End Class
