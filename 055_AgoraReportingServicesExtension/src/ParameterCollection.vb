Option Strict On
Option Explicit On

Imports Microsoft.ReportingServices

''' <summary>
''' Parameters are kept in insertion order. Duplicate names are allowed.
''' </summary>
Public Class ParameterCollection
    Implements Microsoft.ReportingServices.DataProcessing.IDataParameterCollection

    Private mParms As ArrayList
    Public Sub New()
        Me.mParms = New ArrayList
    End Sub

    ''' <summary>
    ''' Returns the first parameter whose name matches exactly, with case-sensitive comparison,
    ''' or Nothing if none matches. Errors during the search also give Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Index As String) As Parameter
        Get
            Try
                For Each p As Parameter In Me.mParms
                    If p.ParameterName = Index Then Return p
                Next
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' A failed add is written to the event log and is not rethrown to the caller. A parameter
    ''' that is already in the collection keeps its place and is not listed again.
    ''' </summary>
    Public Function Add(ByVal parameter As DataProcessing.IDataParameter) As Integer Implements Microsoft.ReportingServices.DataProcessing.IDataParameterCollection.Add
        If Me.mParms.Contains(parameter) Then Return Me.mParms.IndexOf(parameter)
        Try
            Return Me.mParms.Add(parameter)
        Catch ex As Exception
            Utilities.Log("ERROR Adding parameter: " & parameter.ParameterName & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Enumerates in insertion order, which is the order the readers copy parameters to the
    ''' provider.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Dim returnValue As IEnumerator
        Try
            returnValue = mParms.GetEnumerator
        Catch ex As Exception
        End Try
        Return returnValue
    End Function
End Class
