' Backs the engine's connection list (curcon). It classifies database error numbers and flags
' connection failure, and reads a product description from a binary definition file. It drives an
' OLAP generator COM object through late binding and answers licence questions (demo mode, access
' denial, expiry) for a connection from its serial modules and product flags. It also opens data
' readers on a given connection, the primary one or a supplied connection object, closing any
' reader passed in first. Most methods read shared state in curcon, curSerialisation and ec rather
' than parameters.
Imports System.IO
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Microsoft.Win32

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals


    ''' <summary>
    ''' Returns True only for the three error numbers listed, after logging the number, message and
    ''' SQL; any other number falls out of the Select and returns False without logging or touching
    ''' ec.ConnectionFailure.
    ''' </summary>
    Public Function ConnectionFailureCheck(ByVal ErrNumber As Integer, ByVal ErrorMessage As String, ByVal CritialSQL As Boolean, ByVal SQLcmd As String) As Boolean
        Select Case ErrNumber

            Case -2147467259

                ' For this code, a non-critical statement whose message contains "time out" or
                ' "timeout" in any case is only logged. For example, CritialSQL False with "Query
                ' Timeout expired" logs, leaves ec.ConnectionFailure unchanged and still returns
                ' True; critical SQL, or any other message, sets the failure flag.
                If CritialSQL = False AndAlso (InStr(ErrorMessage.ToLower, "Time out".ToLower) <> 0 Or InStr(ErrorMessage.ToLower, "Timeout".ToLower) <> 0) Then
                    LogEvent("ConnectionFailureCheck", "Time out so ignor" & vbLf & ErrNumber & " " & ErrorMessage & vbLf & vbLf & SQLcmd, LS_LOG_CATEGORY.IS_ERROR)
                Else
                    LogEvent("ConnectionFailureCheck", ErrNumber & " " & ErrorMessage & vbLf & vbLf & SQLcmd, LS_LOG_CATEGORY.IS_ERROR)
                    ec.ConnectionFailure = True
                End If
                Return True

            Case -2147217843
                LogEvent("ConnectionFailureCheck", ErrNumber & " " & ErrorMessage & vbLf & vbLf & SQLcmd, LS_LOG_CATEGORY.IS_ERROR)
                ec.ConnectionFailure = True
                Return True

            Case -2146824579
                LogEvent("ConnectionFailureCheck", ErrNumber & " " & ErrorMessage & vbLf & vbLf & SQLcmd, LS_LOG_CATEGORY.IS_ERROR)
                ec.ConnectionFailure = True
                Return True

        End Select
    End Function

    ''' <summary>
    ''' Uses an inverted result: False means the description was read and assigned, True means the
    ''' header did not match or an error occurred, and in both of those cases Description is left
    ''' unchanged.
    ''' </summary>
    Public Function ConnectionProductDescriptionGet(ByRef Filename As String, ByRef Description As String) As Boolean

        Dim Desc As LE_ALCHEMY_PRODUCT_STRUCT
        Dim DescHeader As LE_ALCHEMY_PRODUCT_HEADER_STRUCT
        ' Starts at -1 so the error handler closes the file only when FreeFile has handed out a
        ' number.
        Dim File As Short = -1
        Dim result As Boolean
        DescHeader = New LE_ALCHEMY_PRODUCT_HEADER_STRUCT
        Desc = New LE_ALCHEMY_PRODUCT_STRUCT
        On Error GoTo fail

        Err.Clear()
        result = True

        File = FreeFile()
        FileOpen(File, Filename, OpenMode.Binary, OpenAccess.Read)
        ' Record number -1 reads at the current position, so the header is read first and the
        ' description record is read directly after it.
        FileGet(File, DescHeader, -1)
        ' A file without the expected header tag is closed and reported as failure (result is
        ' True) before the description record is read.
        If Not DescHeader.HeaderTag = "RENVEREX ALCHEMY PRODUCT DEF" Then
            FileClose(File)
            Return result
        End If

        FileGet(File, Desc, -1)
        FileClose(File)

        Description = Desc.Description

        LogMessage("ConnectionProductDescriptionGet", "FileName=" & Filename & " Description=" & Description)

        Return False

fail:

        LogMessage("ConnectionProductDescriptionGet", "Error " & Err.Number & " " & Err.Description & vbLf & "FileName=" & Filename)
        If File <> -1 Then FileClose(File)
        Return result
    End Function
    Public Sub ConnectRefesh()
        ConnectCloseAllAndClear()
        ConnectSettingsLoad()
    End Sub


    Public Function ConnectOLAP(ByRef Mode As LS_CONNECT_OLAP_GEN, ByRef ConIndex As Short, ByRef DbList() As String, ByRef Count As Short) As Boolean

        Dim Version As String = ""
        Dim obj As Object
        Dim Server As String = ""

        ' From here on, runtime errors do not stop the method; execution continues with the next
        ' statement, so only the CreateObject failure is checked explicitly.
        On Error Resume Next
        Err.Clear()
        obj = CreateObject("LsAgCbGn.RenverexCubeAlchemyGenerator")

        If Err.Number <> 0 Then
            LogMessage("ConnectOLAP", "ERROR can't create LsAgCbGn.RenverexCubeAlchemyGenerator Error=" & Err.Number & " " & Err.Description)
            Return True
        End If


        With obj

            ' Members below are late-bound on the COM object. IS_SETUP returns True when
            ' CubeAlchemySetup returns True, and IS_TABLE_CHECK returns True when the generator
            ' reports the table check; other outcomes reach the end and return False.
            Select Case Mode
                Case LS_CONNECT_OLAP_GEN.IS_SETUP
                    If .CubeAlchemySetup Then
                        obj = Nothing
                        Return True
                    End If
                Case LS_CONNECT_OLAP_GEN.IS_TABLE_CHECK
                    If curcon.Item(ConIndex).SQL.TableCheck <> "" Then
                        Server = curcon.Item(ConIndex).db.ConnectionString
                        ' Keeps the value of the first key in the connection string, e.g. "Data
                        ' Source=SRV1;Initial Catalog=Sales" becomes "Data Source=SRV1" and then
                        ' "SRV1".
                        Server = Left(Server, InStr(Server, ";") - 1)
                        Server = Mid(Server, InStr(Server, "=") + 1)
                        If .ProductTableExistsCheck(curcon.Item(ConIndex).DSN, Server, curcon.Item(ConIndex).Database, curcon.Item(ConIndex).SQL.TableCheck, Version) Then
                            LogMessage("ConnectOLAP.ProductTableExistsCheck", Version)
                            Return True
                        End If
                    End If
                Case LS_CONNECT_OLAP_GEN.IS_DATABASE
                    ' DbList is resized to two elements before the call; the generator receives
                    ' DbList and Count by reference, and its return value is passed straight back.
                    ReDim DbList(1)
                    Return .GetCubeDatabasesForServer(curcon.Item(ConIndex).DSN, DbList, Count)

            End Select

        End With
        obj = Nothing
    End Function


    ''' <summary>
    ''' Scans primary connections in order and returns UserMax(18) of the first LS_CUSTOM module
    ''' found; returns 0 when there is none.
    ''' </summary>
    Public Function ConnectionCustomAlrivikMaxCount() As Integer
        Dim c As Integer
        Dim cc As Integer
        ConnectionCustomAlrivikMaxCount = 0
        With curcon
            For c = 1 To .Count
                If .Item(c).UseAsPrimary = True Then
                    For cc = 1 To .Item(c).Serial.Modules.Count
                        If .Item(c).Serial.Modules.Item(cc).ModuleId = LS_ALCHEMY_MODULES_ENUM.LS_CUSTOM Then
                            Return .Item(c).Serial.Modules.Item(cc).UserMax(18)
                        End If
                    Next
                End If
            Next
        End With
    End Function
    ''' <summary>
    ''' Only the first LS_CUSTOM module on a primary connection is judged; Exit Function stops at it
    ''' whatever the outcome. It counts as expired when flagged Expired, or when its key is
    ''' non-empty but invalid; an empty invalid key does not count.
    ''' </summary>
    Public Function ConnectionCustomAlrivikExpired() As Boolean
        If curSerialisation.NoBullShit Then Return False
        Dim c As Integer
        Dim cc As Integer
        ConnectionCustomAlrivikExpired = False
        With curcon
            For c = 1 To .Count
                If .Item(c).UseAsPrimary = True Then
                    For cc = 1 To .Item(c).Serial.Modules.Count
                        If .Item(c).Serial.Modules.Item(cc).ModuleId = LS_ALCHEMY_MODULES_ENUM.LS_CUSTOM Then
                            If .Item(c).Serial.Modules.Item(cc).Expired Or (.Item(c).Serial.Modules.Item(cc).SerialKeyInvalid And .Item(c).Serial.Modules.Item(cc).SerialKey <> "") Then
                                ConnectionCustomAlrivikExpired = True
                            End If
                            Exit Function
                        End If
                    Next
                End If
            Next
        End With
    End Function
    Public Function ConnectionCustomAlrivikIsDemo() As Boolean
        If curSerialisation.NoBullShit Then Return False
        Dim c As Integer
        Dim cc As Integer
        ' Defaults to demo, so having no primary LS_CUSTOM module means demo. For the first such
        ' module: expired or non-empty invalid key gives False, an empty key keeps True, and any
        ' other non-empty key gives False.
        ConnectionCustomAlrivikIsDemo = True
        With curcon
            For c = 1 To .Count
                If .Item(c).UseAsPrimary = True Then
                    For cc = 1 To .Item(c).Serial.Modules.Count
                        If .Item(c).Serial.Modules.Item(cc).ModuleId = LS_ALCHEMY_MODULES_ENUM.LS_CUSTOM Then
                            If .Item(c).Serial.Modules.Item(cc).Expired Or (.Item(c).Serial.Modules.Item(cc).SerialKeyInvalid And .Item(c).Serial.Modules.Item(cc).SerialKey <> "") Then
                                ConnectionCustomAlrivikIsDemo = False
                            ElseIf .Item(c).Serial.Modules.Item(cc).SerialKey = "" Then
                            Else
                                ConnectionCustomAlrivikIsDemo = False
                            End If
                            Exit Function
                        End If
                    Next
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' Checks run in priority order: the global NoBullShit flag and a denied connection both give
    ''' False, global demo mode gives True, and a serial Id of 0 gives False. Otherwise the
    ''' connection's own serial DemoMode decides, subject to the two overrides below.
    ''' </summary>
    Public Function ConnectSerialListDemoMode(ByVal ConIndex As Short) As Boolean
        ConnectSerialListDemoMode = False
        If curSerialisation.NoBullShit Then Return False
        If ConnectSerialAccessDenied(ConIndex) Then Return False
        If curSerialisation.DemoMode Then Return True

        With curcon.Item(ConIndex)
            If .Serial.Id = 0 Then Exit Function
            ConnectSerialListDemoMode = .Serial.DemoMode
        End With

        If ConnectSerialListDemoMode Then
            ' With product flag 4 set, the custom-module demo check replaces the serial result,
            ' but only when the serial already reported demo mode.
            If curcon.Item(ConIndex).ProductFlags(4) Then
                ConnectSerialListDemoMode = ConnectionCustomAlrivikIsDemo()
            End If
            ' UCase on both sides makes the product code comparison case-insensitive.
            If UCase(curcon.Item(ConIndex).ProductCode) = UCase("Vision") Then ConnectSerialListDemoMode = False 'Hack as this wont update its lib reference
        End If
    End Function
    ''' <summary>
    ''' Unlike ConnectSerialAccessDenied, there is no NoBullShit bypass, and it uses the serial's
    ''' AccessDeniedToUser rather than AccessDenied. Product flag 4 adds the custom-module expiry
    ''' check, and product flag 1 denies every application except the warehouse one.
    ''' </summary>
    Public Function ConnectSerialListAccessDeniedToUser(ByVal ConIndex As Short) As Boolean
        If curSerialisation.ApplicationAccessDenied Then Return True

        With curcon.Item(ConIndex)
            If .Serial.AccessDeniedToUser Then Return True
            If .ProductFlags(4) Then
                If ConnectionCustomAlrivikExpired() Then Return True
            End If
            If .ProductFlags(1) And Not ec.Application = LS_APPLICATION.IS_WAREHOUSE Then Return True
        End With
    End Function
    ''' <summary>
    ''' Global application denial is tested before the NoBullShit bypass, so it wins even when the
    ''' bypass is set.
    ''' </summary>
    Public Function ConnectSerialAccessDenied(ByRef ConIndex As Short) As Boolean


        If curSerialisation.ApplicationAccessDenied Then Return True
        If curSerialisation.NoBullShit Then Return False

        With curcon.Item(ConIndex)
            If .Serial.AccessDenied Then Return True
            If .ProductFlags(4) Then
                If ConnectionCustomAlrivikExpired() Then Return True
            End If
            If .ProductFlags(1) And Not ec.Application = LS_APPLICATION.IS_WAREHOUSE Then Return True
        End With

    End Function
    ''' <summary>
    ''' Returns True only when the check table is missing, after marking the connection IS_FAILED. A
    ''' blank TableCheck returns False, and so do the MSOLAP and MISAG engines, whose branch runs no
    ''' table test.
    ''' </summary>
    Public Function ConnectCheckIsReallyCorrectProduct(ByRef ConIndex As Short, Optional ByRef TestCubeAsWell As Boolean = False) As Boolean
        Dim mes As String
        Dim title As String

        With curcon.Item(ConIndex)
            If .SQL.TableCheck = "" Then Exit Function
            Select Case .Engine

                Case LS_CONNECTION.IS_MSOLAP, LS_CONNECTION.IS_MISAG
                    If Not TestCubeAsWell Then Exit Function

                Case Else

                    LogMessage("ConnectCheckIsReallyCorrectProduct", "Product=" & .ProductCode & " CheckTable=" & .SQL.TableCheck)
                    ' A TableCheck holding a "SELECT * FROM" query instead of a table name is
                    ' skipped and treated as passing.
                    If InStr(UCase(.SQL.TableCheck), "SELECT * FROM") > 0 Then Exit Function

                    If Not InstallDoesTableExist(ConIndex, .SQL.TableCheck) Then
                        ' if not using the cube test then use the primary database test 
                        System.Windows.Forms.Application.DoEvents()
                        LogMessage("", "Table not found in this DSN " & .DSN)
                        ' The message box is shown only when not running silently; the status
                        ' change and the True result happen either way.
                        If ec.SilentRunning = False Then
                            Beep()
                            mes = TranslateMes("@DSN_CHECK", .DSN, .ProductDesc, Nothing, Nothing, Nothing)
                            title = TranslateMes("@TEST_CONNECT", Nothing, Nothing, Nothing, Nothing, Nothing)
                            MsgBox(mes, MsgBoxStyle.Critical, title)
                        End If
                        .Status = LS_CONNECTION_STATUS.IS_FAILED
                        Return True
                    End If
            End Select

        End With
    End Function
    ''' <summary>
    ''' Any open reader passed in is closed first, and errors from closing are ignored. The SQL is
    ''' passed through sql_TableSchemaResolve before it is run on the primary connection's
    ''' IdbConnection.
    ''' </summary>
    Public Sub ConnectOpenIDataReaderPrimary(ByRef MyDataReader As IDataReader, ByRef SQLcmd As String)
        Try
            If Not MyDataReader Is Nothing Then
                If Not MyDataReader.IsClosed = True Then
                    MyDataReader.Close()
                End If
            End If

        Catch ex As Exception
        End Try

        sql_TableSchemaResolve(SQLcmd)
        MyDataReader = sql_IDataReaderOpen(curcon.Item(curcon.PrimaryIndex).db.IdbConnection, SQLcmd)
    End Sub
    ''' <summary>
    ''' Closes the incoming reader as the other open methods do, then runs the SQL on the indexed
    ''' connection.
    ''' </summary>
    Public Sub ConnectOpenIDataReader(ByVal ConIndex As Short, ByRef MyDataReader As IDataReader, ByRef SQLcmd As String)

        Try
            If Not MyDataReader Is Nothing Then
                If Not MyDataReader.IsClosed = True Then
                    MyDataReader.Close()
                End If
            End If

        Catch ex As Exception
        End Try

        Try
            MyDataReader = sql_IDataReaderOpen(curcon.Item(ConIndex).db.IdbConnection, SQLcmd)
        Catch nx As Exception

            ' If opening on the stored connection throws, the connection details are cloned and a
            ' new connection is opened for the reader. A failure there is rethrown to the caller.
            Try
                ' its trying to open an connection when in fact the base connection is open!
                Dim x As New csConnectionDetails
                x.Clone(curcon.Item(ConIndex).db, False)
                ec.dbLib.sql_IDbConnectionOpen(x)
                MyDataReader = sql_IDataReaderOpen(x.IdbConnection, SQLcmd)
            Catch ex As Exception
                Throw ex
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Same close-then-open sequence, but on a connection object supplied by the caller; no schema
    ''' resolution is applied.
    ''' </summary>
    Public Sub ConnectOpenIDataReaderWithConObject(ByRef MyConnectionObject As IDbConnection, ByRef MyDataReader As IDataReader, ByRef SQLcmd As String)

        Try
            If Not MyDataReader Is Nothing Then
                If Not MyDataReader.IsClosed = True Then
                    MyDataReader.Close()
                End If
            End If

        Catch ex As Exception
        End Try
        MyDataReader = sql_IDataReaderOpen(MyConnectionObject, SQLcmd)
    End Sub

    Public Function ConnectGetEnginePrimary() As LS_CONNECTION
        ' PrimaryIndex 0 means no primary connection; after the warning the function returns the
        ' enum's default value.
        If curcon.PrimaryIndex = 0 Then
            SystemWarning("ConnectGetEnginePrimary", "No primary set")
        Else
            ConnectGetEnginePrimary = curcon.Item(curcon.PrimaryIndex).Engine
        End If
    End Function
    ''' <summary>
    ''' Maps the connection's engine to its platform tag constant; an engine not listed yields "??".
    ''' </summary>
    Public Function ConnectGetEngineNameTag(ByRef ConIndex As Short) As String
        Select Case curcon.Item(ConIndex).Engine
            Case LS_CONNECTION.IS_MSSQL
                Return LS_CONNECTION_PLATFORM_MSSQL
            Case LS_CONNECTION.IS_MSOLAP
                Return LS_CONNECTION_PLATFORM_MSOLAP
            Case LS_CONNECTION.IS_DB2
                Return LS_CONNECTION_PLATFORM_DB2
            Case LS_CONNECTION.IS_ORACLE
                Return LS_CONNECTION_PLATFORM_ORACLE
            Case LS_CONNECTION.IS_ACCESS
                Return LS_CONNECTION_PLATFORM_ACCESS
            Case LS_CONNECTION.IS_DBASE
                Return LS_CONNECTION_PLATFORM_DBASE
            Case LS_CONNECTION.IS_FOXPRO
                Return LS_CONNECTION_PLATFORM_FOXPRO
            Case LS_CONNECTION.IS_SYBASE
                Return LS_CONNECTION_PLATFORM_SYBASE
            Case LS_CONNECTION.IS_CACHE
                Return LS_CONNECTION_PLATFORM_CACHE
            Case LS_CONNECTION.IS_CONCORDE
                Return LS_CONNECTION_PLATFORM_CONCORDE
            Case LS_CONNECTION.IS_BTRIEVE
                Return LS_CONNECTION_PLATFORM_BTRIEVE
            Case LS_CONNECTION.IS_RETRIEVE
                Return LS_CONNECTION_PLATFORM_RETRIEVE
            Case LS_CONNECTION.IS_MICROFOCUS
                Return LS_CONNECTION_PLATFORM_MICROFOCUS
            Case LS_CONNECTION.IS_XL
                Return LS_CONNECTION_PLATFORM_XL
            Case LS_CONNECTION.IS_TEXT
                Return LS_CONNECTION_PLATFORM_TEXT
            Case LS_CONNECTION.IS_PLUGIN
                Return LS_CONNECTION_PLATFORM_PLUGIN
            Case LS_CONNECTION.IS_MISAG
                Return LS_CONNECTION_PLATFORM_MISAG
            Case LS_CONNECTION.IS_MYSQL
                Return LS_CONNECTION_PLATFORM_MYSQL
            Case LS_CONNECTION.IS_OTHER
                Return LS_CONNECTION_PLATFORM_OTHER
            Case LS_CONNECTION.IS_VISION_CACHE
                Return LS_CONNECTION_PLATFORM_VISION_CACHE
            Case Else
                Return "??"
        End Select
    End Function

End Class
