' Adapts a provider command to the Reporting Services command interfaces. A Connection creates it,
' the server fills Parameters through CreateParameter, and ExecuteReader passes the command text
' and that same collection to a reader. A schema-only request gets a DataReaderSchema and every
' other request a DataReader, and the reader is run before it is returned. GetParameters works
' apart from this path: it scans the command text for @names and builds new parameters for query
' analysis. Failures are rethrown as plain Exceptions that carry only the original message.
Option Strict On
Option Explicit On

Imports System.Text.RegularExpressions
Imports Microsoft.ReportingServices

Public Class Command : Inherits Agora.DataProvider.LsAgCommand
    Implements DataProcessing.IDbCommand, DataProcessing.IDbCommandAnalysis

    Private mSQL As String
    ''' <summary>
    ''' ExecuteReader forwards this collection to the reader, and Parameters returns this same
    ''' instance.
    ''' </summary>
    Private mParameters As New ParameterCollection

    Public Sub New()
        Me.New("", Nothing)
    End Sub

    Public Sub New(ByVal conn As DataProcessing.IDbConnectionExtension)
        Me.New("", conn)
    End Sub

    Public Sub New(ByVal cmdtext As String, ByVal conn As DataProcessing.IDbConnectionExtension)

        ' DirectCast needs conn to be an LsAgConnection, such as this extension's Connection, or
        ' Nothing. Any other implementation fails here with InvalidCastException, outside the Try
        ' below.
        MyBase.New(cmdtext, DirectCast(conn, DataProvider.LsAgConnection))

        Try
            ' Assigns the connection again through the interface-typed property below. An error
            ' here reaches the caller as a plain Exception that carries only the message.
            Me.Connection = conn
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Public WriteOnly Property Connection() As DataProcessing.IDbConnectionExtension
        Set(ByVal Value As DataProcessing.IDbConnectionExtension)
            Try
                MyBase.Connection = DirectCast(Value, Agora.DataProvider.LsAgConnection)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Set
    End Property

    Public Sub Cancel() Implements DataProcessing.IDbCommand.Cancel
        MyBase.Cancel()
    End Sub

    Public Property CommandText() As String Implements DataProcessing.IDbCommand.CommandText
        Get
            Return MyBase.CommandText
        End Get
        Set(ByVal Value As String)
            MyBase.CommandText = Value
        End Set
    End Property

    Public Property CommandTimeout() As Integer Implements DataProcessing.IDbCommand.CommandTimeout
        Get
            Try
                Return MyBase.CommandTimeout
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Get
        Set(ByVal Value As Integer)
            MyBase.CommandTimeout = Value
        End Set
    End Property

    Public Property CommandType() As DataProcessing.CommandType Implements DataProcessing.IDbCommand.CommandType
        Get
            ' The two CommandType enums are converted by numeric value.
            Return CType(MyBase.CommandType, DataProcessing.CommandType)
        End Get
        Set(ByVal Value As DataProcessing.CommandType)

            ' Only plain text is accepted. Any other command type throws NotSupportedException
            ' before the base is changed.
            If Value <> DataProcessing.CommandType.Text Then
                Throw New NotSupportedException
            End If

            MyBase.CommandType = CType(Value, System.Data.CommandType)
        End Set
    End Property

    ''' <summary>
    ''' The new parameter is already in Parameters on return. Adding that same parameter again,
    ''' as the report server does, keeps it listed once.
    ''' </summary>
    Public Function CreateParameter() As DataProcessing.IDataParameter Implements DataProcessing.IDbCommand.CreateParameter
        Dim parm As New Parameter
        Parameters.Add(parm)
        Return parm
    End Function

    Public Function ExecuteReader(ByVal behavior As DataProcessing.CommandBehavior) As DataProcessing.IDataReader Implements DataProcessing.IDbCommand.ExecuteReader
        Try
            Select Case behavior
                ' A schema-only request gets a reader that gives column metadata and no rows. The
                ' cast needs the base connection to be this extension's Connection, as it is when
                ' the command came from Connection.CreateCommand.
                Case DataProcessing.CommandBehavior.SchemaOnly
                    Dim dr As Interfaces.IFentenoDataReader = New Agora.ReportingServices.Extension.DataReaderSchema(DirectCast(MyBase.Connection, Agora.ReportingServices.Extension.Connection), mParameters)
                    ' Run executes the text before the reader is returned, so the caller can read
                    ' fields at once.
                    dr.Run(Me.CommandText)
                    Return dr
                Case Else
                    ' Every other behavior value runs the query for data.
                    Dim dr As Interfaces.IFentenoDataReader = New Agora.ReportingServices.Extension.DataReader(DirectCast(MyBase.Connection, Agora.ReportingServices.Extension.Connection), mParameters)
                    dr.Run(Me.CommandText)
                    Return dr
            End Select


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public ReadOnly Property Parameters() As DataProcessing.IDataParameterCollection Implements DataProcessing.IDbCommand.Parameters
        Get
            Return mParameters
        End Get
    End Property

    Public Property Transaction() As DataProcessing.IDbTransaction Implements DataProcessing.IDbCommand.Transaction
        Get
            ' Each DirectCast succeeds only if the object implements both transaction interfaces.
            ' Nothing passes through as Nothing.
            Return DirectCast(MyBase.Transaction, DataProcessing.IDbTransaction)
        End Get
        Set(ByVal value As DataProcessing.IDbTransaction)
            MyBase.Transaction = DirectCast(value, System.Data.IDbTransaction)
        End Set

    End Property

    Private Function GetNames() As ArrayList

        Try
            ' Matches @ and then letters, digits or underscores, ending at whitespace, the end of
            ' the text, a comma or a closing parenthesis, and the name keeps its @. For "WHERE
            ' a=@a, b=@b)" the matches are "@a," and "@b)", trimmed to "@a" and "@b". A name
            ' followed by any other character, as in "@a;" or "@a=1", is not found.
            Dim CommandPattern As String = "@((\w|\d)+)(\s|$|\r|\n|,|\))"
            Dim ParameterNames As ArrayList
            Dim r As New Regex(CommandPattern, RegexOptions.IgnoreCase)
            ParameterNames = New ArrayList

            Dim MyMatch As Match
            MyMatch = Regex.Match(Me.CommandText, CommandPattern)

            ' Each match consumes its trailing whitespace, comma or parenthesis, and NextMatch resumes
            ' after it. In "@a @b", the space ends "@a", and "@b" then matches at the end of
            ' the text.
            Do While MyMatch.Success And Not MyMatch.Value Is Nothing
                If Not MyMatch.Value Is Nothing Then
                    ParameterNames.Add(MyMatch.Value.ToString.Trim.TrimEnd(","c, ")"c))
                    MyMatch = MyMatch.NextMatch()
                End If
            Loop

            Return ParameterNames

        Catch ex As Exception
            Utilities.Log("Error in GetNames")
            Throw New Exception(ex.Message)
        End Try

    End Function

    Public Function GetParameters() As DataProcessing.IDataParameterCollection Implements DataProcessing.IDbCommandAnalysis.GetParameters
        Try
            Dim pn As String
            Dim newParm As DataProcessing.IDataParameter

            Dim ParameterNames As ArrayList = GetNames()

            ' Text with no names yields Nothing, not an empty collection. Each match becomes a
            ' parameter whose value is the empty string, and a name that appears twice in the text
            ' is added twice.
            If ParameterNames.Count > 0 Then
                Dim parms As New ParameterCollection
                For Each pn In ParameterNames
                    If pn.Length > 0 Then
                        newParm = New Parameter
                        newParm.ParameterName = pn
                        newParm.Value = ""
                        parms.Add(newParm)
                    End If
                Next
                Return parms
            Else
                Return Nothing
            End If

        Catch ex As Exception
            Utilities.Log("Error in GetParameters")
            Throw New Exception(ex.Message)
        End Try

    End Function

End Class
