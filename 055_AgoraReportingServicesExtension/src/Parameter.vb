' Holds a report parameter's name and value. An unset or Nothing value reads back as an empty
' string, so readers built from these parameters get "" in its place.
Option Strict On
Option Explicit On

Public Class Parameter
    Implements Microsoft.ReportingServices.DataProcessing.IDataParameter

    Dim mName As String, mValue As Object

    Public Property ParameterName() As String Implements Microsoft.ReportingServices.DataProcessing.IDataParameter.ParameterName
        Get
            Return Me.mName
        End Get
        Set(ByVal Value As String)
            Me.mName = Value
        End Set
    End Property

    Public Property Value() As Object Implements Microsoft.ReportingServices.DataProcessing.IDataParameter.Value
        Get
            Try
                ' Because "" comes back instead of Nothing, DataReader infers DbType.String for a
                ' parameter whose value was never set.
                If Not Me.mValue Is Nothing Then Return Me.mValue
                Return ""
            Catch ex As Exception
                Utilities.Log("ERROR " & Me.mName & vbCrLf & ex.Message)
            End Try

        End Get
        Set(ByVal Value As Object)
            Me.mValue = Value
        End Set
    End Property
End Class
