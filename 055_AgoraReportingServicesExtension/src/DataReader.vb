' Runs command text for data and exposes the result rows to the report server as a data reader.
' The constructor turns each extension Parameter into a provider parameter, inferring its database
' type from the runtime type of its value. It then builds the provider reader on the connection.
' Run must be called before any field or row member, as Command.ExecuteReader does, and every such
' member then reads from the provider reader.
Option Strict On
Option Explicit On

Imports Agora.DataProvider
Imports Microsoft.ReportingServices

Public Class DataReader
    Implements Interfaces.IFentenoDataReader

    ''' <summary>
    ''' Created in the constructor and executed by Run, and every IDataReader member here reads from
    ''' it.
    ''' </summary>
    Dim mDatareader As LsAgDataReader

    Public Sub New(ByVal conn As Connection,
                   ByVal parms As DataProcessing.IDataParameterCollection)
        Dim params As New Agora.DataProvider.LsAgParameters

        Try

            ' Each item must be this extension's Parameter class, or the loop fails with
            ' InvalidCastException, which is logged and rethrown as a plain Exception.
            For Each parm As Parameter In parms
                Dim p As New DataProvider.LsAgParameter
                p.ParameterName = parm.ParameterName
                ' The type comes from the value. A parameter that was never set reads back "" and
                ' is sent as DbType.String, while an Integer value of 42 is sent as DbType.Int32.
                p.DbType = inferType(parm.Value)
                p.Value = parm.Value
                params.Add(p)
            Next

            mDatareader = New Agora.DataProvider.LsAgDataReader(conn, params)

        Catch ex As Exception
            Utilities.Log("New Data reader ERROR: " & ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a value's TypeCode to a DbType. Nothing, DBNull and non-primitive objects become
    ''' DbType.Object, Char becomes String, and UInt64 is rejected with a SystemException.
    ''' </summary>
    Private Function inferType(ByVal value As Object) As DbType
        Dim typeCode As TypeCode

        If value Is Nothing Then
            Return DbType.Object
        End If

        typeCode = Type.GetTypeCode(value.GetType)
        Select Case typeCode
            Case TypeCode.Empty
                Throw New SystemException("Invalid data type")

            Case TypeCode.Object
                Return DbType.Object

            Case TypeCode.DBNull
                Return DbType.Object

            Case TypeCode.Char
                Return DbType.String

            Case TypeCode.SByte
                Return DbType.SByte

            Case TypeCode.UInt16
                Return DbType.UInt16

            Case TypeCode.UInt32
                Return DbType.UInt32

            Case TypeCode.UInt64
                Throw New SystemException("Invalid data type")

            Case TypeCode.Boolean
                Return DbType.Boolean

            Case TypeCode.Byte
                Return DbType.Byte

            Case TypeCode.Int16
                Return DbType.Int16

            Case TypeCode.Int32
                Return DbType.Int32

            Case TypeCode.Int64
                Return DbType.Int64

            Case TypeCode.Single
                Return DbType.Single

            Case TypeCode.Double
                Return DbType.Double

            Case TypeCode.Decimal
                Return DbType.Decimal

            Case TypeCode.DateTime
                Return DbType.DateTime

            Case TypeCode.String
                Return DbType.String

            Case Else
                Throw New SystemException("Value is of unknown data type")

        End Select
    End Function

    Public Sub Run(ByVal SQL As String) Implements Interfaces.IFentenoDataReader.Run
        Try
            ' Runs with default behavior, so rows are fetched, unlike DataReaderSchema, which asks
            ' for SchemaOnly.
            Me.mDatareader.Run(SQL, CommandBehavior.Default)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property FieldCount() As Integer Implements DataProcessing.IDataReader.FieldCount
        Get
            Return Me.mDatareader.FieldCount
        End Get
    End Property

    Public Function GetFieldType(ByVal fieldIndex As Integer) As System.Type Implements DataProcessing.IDataReader.GetFieldType
        Return Me.mDatareader.GetFieldType(fieldIndex)
    End Function

    Public Function GetName(ByVal fieldIndex As Integer) As String Implements DataProcessing.IDataReader.GetName
        Return Me.mDatareader.GetName(fieldIndex)
    End Function

    Public Function GetOrdinal(ByVal fieldName As String) As Integer Implements DataProcessing.IDataReader.GetOrdinal
        Return Me.mDatareader.GetOrdinal(fieldName)
    End Function

    Public Function GetValue(ByVal fieldIndex As Integer) As Object Implements DataProcessing.IDataReader.GetValue
        Return Me.mDatareader.GetValue(fieldIndex)
    End Function

    Public Function Read() As Boolean Implements DataProcessing.IDataReader.Read
        Return Me.mDatareader.Read()
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
    End Sub
End Class
