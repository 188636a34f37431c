Imports Microsoft.ReportingServices.DataProcessing

''' <summary>
''' Does what the report server does with a data-processing extension when a report runs:
''' opens the extension's Connection, creates a Command, asks it for the query's @name
''' parameters, gives each a value, runs ExecuteReader and reads the rows.
''' Usage: ReportServerExample.exe "URL=http://127.0.0.1:8036/Alrivik.asmx;USERNAME=..;PASSWORD=..;LANGUAGE=ENGLISH" "SQL text" [@name=value ...]
''' </summary>
Public Module ReportServer

    ''' <summary>
    ''' Returns 2 when there are too few arguments, 1 when any later step throws (the message goes
    ''' to standard error), and 0 after the rows are printed.
    ''' </summary>
    Public Function Main(ByVal Args As String()) As Integer
        If Args.Length < 2 Then
            Console.Error.WriteLine("usage: ReportServerExample.exe ""<connection string>"" ""<Fenteno SQL>"" [@name=value ...]")
            Return 2
        End If
        Try
            Dim Conn As IDbConnectionExtension = New Agora.ReportingServices.Extension.Connection()
            Conn.ConnectionString = Args(0)
            Conn.Open()
            Try
                Dim Cmd As IDbCommand = Conn.CreateCommand()
                Cmd.CommandText = Args(1)
                ' GetParameters belongs to the analysis interface, not IDbCommand, so the command
                ' is cast; the result is Nothing when the text holds no @names, which the check
                ' below allows for.
                Dim Found As IDataParameterCollection = CType(Cmd, IDbCommandAnalysis).GetParameters()
                If Found IsNot Nothing Then
                    For Each Parm As IDataParameter In Found
                        Dim P As IDataParameter = Cmd.CreateParameter()
                        P.ParameterName = Parm.ParameterName
                        ' Each parameter starts with an empty string, so a name with no matching
                        ' argument still gets a value.
                        P.Value = ""
                        For i As Integer = 2 To Args.Length - 1
                            ' Matching on the name plus '=' keeps "@Region" from matching
                            ' "@RegionCode=..."; for "@Region=North", Substring(7 + 1) gives
                            ' "North", and a later matching argument overwrites an earlier one.
                            If Args(i).StartsWith(Parm.ParameterName & "=") Then P.Value = Args(i).Substring(Parm.ParameterName.Length + 1)
                        Next
                        Console.WriteLine("parameter " & P.ParameterName & " = " & CStr(P.Value))
                    Next
                End If
                ' SingleResult asks the reader for the first result set only.
                Using Reader As IDataReader = Cmd.ExecuteReader(CommandBehavior.SingleResult)
                    Dim Names As New List(Of String)
                    For i As Integer = 0 To Reader.FieldCount - 1
                        Names.Add(Reader.GetName(i))
                    Next
                    Console.WriteLine(String.Join(vbTab, Names))
                    Dim Rows As Integer = 0
                    Do While Reader.Read()
                        Dim Values As New List(Of String)
                        For i As Integer = 0 To Reader.FieldCount - 1
                            ' Convert.ToString turns a DBNull or Nothing value into an empty
                            ' string, so a null column prints as an empty cell.
                            Values.Add(Convert.ToString(Reader.GetValue(i)))
                        Next
                        Console.WriteLine(String.Join(vbTab, Values))
                        Rows += 1
                    Loop
                    Console.WriteLine(Rows & " rows")
                End Using
            Finally
                ' Close sits in Finally, so the connection is closed even when the query fails; an
                ' exception from Close itself still reaches the outer Catch and gives exit code 1.
                Conn.Close()
            End Try
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

End Module
