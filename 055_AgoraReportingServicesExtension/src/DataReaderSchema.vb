' Serves schema-only requests. It runs the command text with SchemaOnly behavior and answers field
' questions from the provider's schema table, where each row describes one result column. It
' reports no data rows, so the server learns column names, types and ordinals without fetching
' results. Parameters are copied without a DbType, unlike DataReader.
Option Strict On
Option Explicit On


Imports Agora.DataProvider
Imports Microsoft.ReportingServices


Public Class DataReaderSchema
    Implements Interfaces.IFentenoDataReader

    Dim mDatareader As LsAgDataReader

    Public Sub New(ByVal conn As Connection,
             ByVal parms As DataProcessing.IDataParameterCollection)
        Dim params As New Agora.DataProvider.LsAgParameters
        Try

            For Each parm As Parameter In parms
                Dim p As New Agora.DataProvider.LsAgParameter
                p.ParameterName = parm.ParameterName
                p.Value = parm.Value
                params.Add(p)
            Next

            mDatareader = New Agora.DataProvider.LsAgDataReader(conn, params)
        Catch ex As Exception
            Utilities.Log("New Schema reader ERROR: " & ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Public Sub Run(ByVal SQL As String) Implements Interfaces.IFentenoDataReader.Run
        Try
            Me.mDatareader.Run(SQL, CommandBehavior.SchemaOnly)
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public ReadOnly Property FieldCount() As Integer Implements DataProcessing.IDataReader.FieldCount
        Get
            ' Each schema row is one column, so a query returning three columns gives 3. The
            ' schema table is requested again on every call.
            Return Me.mDatareader.GetSchemaTable.Rows.Count
        End Get
    End Property

    Public Function GetFieldType(ByVal fieldIndex As Integer) As System.Type Implements DataProcessing.IDataReader.GetFieldType
        ' Reads the row's DataType entry as text and resolves it with Type.GetType.
        Return Type.GetType(CStr(Me.mDatareader.GetSchemaTable.Rows(fieldIndex).Item("DataType")))
    End Function

    Public Function GetName(ByVal fieldIndex As Integer) As String Implements DataProcessing.IDataReader.GetName
        Return CStr(Me.mDatareader.GetSchemaTable.Rows(fieldIndex).Item("ColumnName"))
    End Function

    Public Function GetOrdinal(ByVal fieldName As String) As Integer Implements DataProcessing.IDataReader.GetOrdinal
        ' Searches for the first column whose name equals fieldName and returns its stored
        ' ColumnOrdinal, not the row position.
        For Each dr As DataRow In Me.mDatareader.GetSchemaTable.Rows
            If CStr(dr.Item("ColumnName")) = fieldName Then
                Return CInt(dr.Item("ColumnOrdinal"))
            End If
        Next
        Throw New IndexOutOfRangeException("Column not found: " & fieldName)
    End Function

    Public Function GetValue(ByVal fieldIndex As Integer) As Object Implements DataProcessing.IDataReader.GetValue
        ' A schema-only reader holds no rows, so GetValue returns Nothing and Read returns False.
        Return Nothing
    End Function

    Public Function Read() As Boolean Implements DataProcessing.IDataReader.Read
        Return False
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
    End Sub


End Class
