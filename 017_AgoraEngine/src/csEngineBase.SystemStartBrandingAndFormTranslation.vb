' Brings the engine up at program start and translates menu and combo text on forms. SystemStart
' runs a fixed sequence: client settings database checks, opening each eligible product
' connection, creating or altering tables, a read-write permission check, system info, an
' auto-update check and serial checks. It reports the outcome as an LS_START value, and
' ec.SilentRunningErrorMessage holds the text for callers that show no dialogs.
' JetEngineDatabaseOpen, ClientSystemDataRead, ConnectOpen and SystemCheckProductSerialIDAreUnique
' signal failure by returning True, while ClientRegisterExists signals it with False. The branding
' helpers supply the name used in dialog titles, and the Translate routines replace '@' keys in
' menu items, sub-menus and combo items with text from TranslateGetText.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Security
Imports System.IO
Imports System.Math
Imports Xceed.Zip
Imports System.Runtime.InteropServices
Imports System.Drawing.Text
Imports System.ComponentModel

Partial Friend Class csEngineBase
    Inherits csEngineBaseGlobals


#Region "System Start"


    ''' <summary>
    ''' Every failure path ends in one of three ways: a direct Return of a specific LS_START, a jump
    ''' to EndWithFailure, or a jump to ErrorHandler. ConnectionOnlyToPrimary is only read, never
    ''' assigned, and limits the connection pass to connections flagged UseAsPrimary. Only the
    ''' success path increments ec.Start, so it counts completed starts.
    ''' </summary>
    Public Function SystemStart(ByRef ConnectionOnlyToPrimary As Boolean) As LS_START
        ' What records the stage reached (Con_, Miss_, Alter_ and so on), and the abort branch of
        ' ErrorHandler appends it to the error message. It is not reset at Start2, so each retry
        ' appends more connection codes.
        Dim What As String
        Dim ConnectCount As Short
        Dim UserId As String = ""

        Dim ErrorMessage As String
        Dim OK As Boolean
        Dim DSN As String
        Dim str As String = ""
        Dim Visual As String

        Dim aid As Integer
        Dim res As Boolean

        ErrorMessage = ""
        ec.SilentRunningErrorMessage = ""

        On Error GoTo ErrorHandler

        ec.ConnectionFailure = False

        ' In web service mode a per-user application data directory must be off. This is checked
        ' before anything else and returns IS_OTHER_ERROR without any dialog.
        If (ec.WebServiceMode) Then
            If (UserAppDataDirActive()) Then
                ec.SilentRunningErrorMessage = "Application User Profiling is ON but should be turned OFF for this service to work correctly." & vbNewLine & "Please turn off this option, then redo the connection details in Client Setup and restart this service using iisreset on the command line."
                ec.ConnectionFailure = True
                LogEvent("Web Services SystemStart", ec.SilentRunningErrorMessage, LS_LOG_CATEGORY.IS_ERROR)
                Return LS_START.IS_OTHER_ERROR
            End If
        End If

        ' Check that the Client Register database is in existence to carry out this program
        If ClientRegisterExists() = False Then
            ec.SilentRunningErrorMessage = "Installation Error, must abort program as client settings database was not located"
            LogEvent("SystemStart", ec.SilentRunningErrorMessage, LS_LOG_CATEGORY.IS_WARNING)
            If ec.SilentRunning = False Then MessageBox.Show(ec.SilentRunningErrorMessage, "Installation Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GoTo EndWithFailure
        End If

        ' JetEngineDatabaseOpen returns True on failure. This path returns IS_PERMISSIONS_PROBLEM
        ' directly rather than going through EndWithFailure, which gives callers a distinct result
        ' for this case.
        If JetEngineDatabaseOpen() Then
            ec.SilentRunningErrorMessage = "Can't open client settings database, most likey permissions problem." & vbNewLine & _
                                           "Read Write Access is required for user " & WindowsGetUserName() & " to the directory" & vbNewLine & jet.AccessFileName
            LogEvent("SystemStart", ec.SilentRunningErrorMessage, LS_LOG_CATEGORY.IS_ERROR)
            ' If running as service then setup problem window never displayed and gets incorrectly called.
            If ec.SilentRunning = False Then
                MessageBox.Show(ec.SilentRunningErrorMessage, "Installation Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return LS_START.IS_PERMISSIONS_PROBLEM
        End If

        ' Collect all the system default details from the client.mdb file (which has now already been verified to exist)
        If ClientSystemDataRead() Then
            ec.SilentRunningErrorMessage = "Failed to read client settings database values"
            LogEvent("SystemStart", ec.SilentRunningErrorMessage, LS_LOG_CATEGORY.IS_ERROR)
            GoTo EndWithFailure
        End If

        ' Each opened product then appends Con_<code>_. For example, with products A and B, What
        ' reads Con_Con_A_Con_B_ by the end of the loop.
        What = "Con_"

Start2:

        'This will allow connection to product if can at all get in to they check if the product is valid
        ec.SilentRunningErrorMessage = ""
        ' PrimaryIndex is zeroed before every pass, including restarts from Start2. Later, the
        ' read-write message reads curcon.Item(curcon.PrimaryIndex).
        curcon.PrimaryIndex = 0
        ' Connections are indexed from 1. Each one is closed first, so a restart reopens from a
        ' clean state. Only enabled, visible connections are opened, and when
        ' ConnectionOnlyToPrimary is True, only those with UseAsPrimary.
        For ConnectCount = 1 To curcon.Count
            Call ConnectClose(ConnectCount)
            If curcon.Item(ConnectCount).Enabled And curcon.Item(ConnectCount).Visible And ((ConnectionOnlyToPrimary And curcon.Item(ConnectCount).UseAsPrimary) Or ConnectionOnlyToPrimary = False) Then
                What = What & "Con_" & curcon.Item(ConnectCount).ProductCode & "_"
                ' ConnectOpen returns True on failure. Silent callers get IS_CONNECTION_ERROR at
                ' once. Interactive users see the details and then the setup window. If
                ' ClientSetupWindow returns True, the start is abandoned through ErrorHandler with
                ' Err.Number 0, which counts as aborted. Otherwise the connections are refreshed
                ' and the whole pass restarts at Start2, closing and reopening every connection.
                If ConnectOpen(ConnectCount) Then
                    ' This should be changed to allow the program to continue for a product not running
                    IsMonoDebug(curcon.Item(ConnectCount).ErrorMessage & vbCrLf & curcon.Item(ConnectCount).db.ConnectionString & vbCrLf & curcon.Item(ConnectCount).db.Provider, "CONNECTION OPEN " & curcon.Item(ConnectCount).ProductCode)

                    aid = ConnectCount
                    ec.SilentRunningErrorMessage = SystemConnectionFailedMessage(curcon.Item(aid).ErrorMessage, curcon.Item(aid).ProductDesc, curcon.Item(aid).SubConnection.Code, curcon.Item(aid).Engine)
                    LogEvent("SystemStart", ec.SilentRunningErrorMessage, LS_LOG_CATEGORY.IS_WARNING)
                    If ec.SilentRunning Then Return LS_START.IS_CONNECTION_ERROR
                    aid = ConnectCount
                    ' Plugin connections show no user id, and the user id line is left out of the
                    ' dialog whenever UserId is empty.
                    If (curcon.Item(aid).Engine = LS_CONNECTION.IS_PLUGIN) Then
                        UserId = ""
                    Else
                        UserId = curcon.Item(aid).UserID
                    End If

                    If ec.SilentRunning = False Then
                        Beep()
                        MsgBox(TranslateMes("@SETUP_PROBLEM", curcon.Item(aid).ErrorMessage & vbNewLine & vbNewLine & _
                              TranslateMes("@CONNECT_DETAIL") & "=" & TranslateMes(curcon.Item(aid).ProductDesc) & xif(curcon.Item(aid).SubConnection.Code <> "", " (" & curcon.Item(aid).SubConnection.Code & ")", "") & vbNewLine & vbNewLine & _
                              TranslateMes("@DSN") & "=" & curcon.Item(aid).DSN & vbNewLine & xif(UserId <> "", TranslateMes("@USERID") & "=" & UserId, "")), MsgBoxStyle.Critical, TranslateMes("@SETUP_ERROR") & ": " & TranslateMes(curcon.Item(aid).ProductDesc))
                    End If
                    ' If the tidyup routine as stopped all then we don't want to continue to the setup problem window
                    If ec.SilentRunning Then GoTo ErrorHandler
                    ' If an ok is performed from the setup screen that changes something then the program can continue
                    If ClientSetupWindow(False) Then GoTo ErrorHandler

                    ConnectRefesh()

                    GoTo Start2

                Else
                    ' The connection opened, but ConnectCheckIsReallyCorrectProduct returned True,
                    ' meaning it is not the expected product. Silent runs end via EndWithFailure
                    ' with the not-found message. Otherwise the same setup-window retry as for a
                    ' failed open applies.
                    If (ConnectCheckIsReallyCorrectProduct(ConnectCount)) Then
                        ec.SilentRunningErrorMessage = TranslateMes("@CONNECT_NOTFND") & vbNewLine & TranslateMes("@CONNECT_DETAIL") & "=" & TranslateMes(curcon.Item(ConnectCount).ProductDesc)
                        If ec.SilentRunning Then GoTo EndWithFailure
                        If ClientSetupWindow(False) Then GoTo ErrorHandler
                        ConnectRefesh()
                        GoTo Start2
                    End If
                End If

            End If
        Next ConnectCount
        What = "Miss_"
        ' Install_CheckForMissingTables returns True when tables are missing. If creating them
        ' also returns True, the system is shut down and Reset closes files opened with VB file
        ' I/O before IS_CONNECTION_ERROR is returned.
        If Install_CheckForMissingTables() Then
            If Install_CreateMissingTables() Then
                SystemShutdown(ec.Application)
                Reset()
                ec.SilentRunningErrorMessage = "Failed to install vision tables"
                Return LS_START.IS_CONNECTION_ERROR
            End If
        End If
        What = "Alter_"
        Install_AlterTablesCheck()

        Dim rwErrorMessage As String = ""
        What = "RW_"
        ' A failed read-write check ends silently via EndWithFailure. Interactively, it shows the
        ' primary connection's DSN and user id, plus the schema owner for Oracle. It then jumps to
        ' ErrorHandler, whose Err.Number 0 branch appends the aborted text to this message.
        If ServerRegisterReadWriteCheckFailed(rwErrorMessage) Then
            If ec.SilentRunning Then
                ec.SilentRunningErrorMessage = TranslateMes("@USER_WRT_PERM2") & " " & curcon.Item(curcon.PrimaryIndex).ProductDesc & vbNewLine & vbNewLine & rwErrorMessage
                LogEvent("SystemStart", ec.SilentRunningErrorMessage, LS_LOG_CATEGORY.IS_WARNING)
                GoTo EndWithFailure
            End If

            Dim primaryIndex As Integer = curcon.PrimaryIndex
            If ConnectGetEnginePrimary() = LS_CONNECTION.IS_ORACLE Then
                ec.SilentRunningErrorMessage = TranslateMes("@USER_WRT_PERM2") & " " & curcon.Item(primaryIndex).ProductDesc & vbNewLine & vbNewLine & _
                curcon.Item(primaryIndex).DSN & "   " & curcon.Item(primaryIndex).UserID & vbNewLine & vbNewLine & _
                TranslateMes("@OWNER") & "     " & ServerRegisterOracleDBOwnerGet() & vbNewLine & vbNewLine & _
                rwErrorMessage

                MsgBox(ec.SilentRunningErrorMessage, MsgBoxStyle.OkOnly, TranslateMes("@ODBC_CONNECT"))
            Else
                ec.SilentRunningErrorMessage = TranslateMes("@USER_WRT_PERM2") & " " & curcon.Item(primaryIndex).ProductDesc & vbNewLine & vbNewLine & _
                curcon.Item(primaryIndex).DSN & "   " & curcon.Item(primaryIndex).UserID & vbNewLine & vbNewLine & _
                rwErrorMessage

                MsgBox(ec.SilentRunningErrorMessage, MsgBoxStyle.OkOnly, TranslateMes("@ODBC_CONNECT"))
            End If

            GoTo ErrorHandler
        End If

        What = "Sys_"
        ServerRegisterReadSystemInfo()

        ' Will check for a new program release, and ask the user if now is a convenient time to install it.
        ' If this function returns TRUE then must stop running this program as alchdn2.exe as System must be shutdown
        What = "Alc_"
        ' When an update was applied, all connections are closed and cleared and the client
        ' settings are reread before the connection pass repeats, so the start behaves like a
        ' fresh launch. The return value of ClientSystemDataRead is not checked here.
        If InstallAutoUpdateCheck() Then
            ConnectCloseAllAndClear()
            '    Simulate how a program would initialise after a fresh start
            Call ClientSystemDataRead()
            GoTo Start2
        End If

        ' A True result means two connections share a serial id.
        If SystemCheckProductSerialIDAreUnique() Then
            ec.SilentRunningErrorMessage = "More than one Fenteno has the same serial id!"
            LogEvent("SystemStart", ec.SilentRunningErrorMessage, LS_LOG_CATEGORY.IS_ERROR)
            Return LS_START.IS_OTHER_ERROR
        End If

        What = "Slog_"
        UserSystemLoggingStateGet(True)

        What = "Ser_"
        Call SerialOverallCheck()

        ' This is the only place the return variable becomes IS_OK; every other exit returns an
        ' error value.
        SystemStart = LS_START.IS_OK
        ec.Start = ec.Start + 1
        Exit Function


' ErrorHandler is reached both by runtime errors and by explicit GoTo statements. Err.Number is 0
' only in the GoTo case, which is treated as an abort requested by the user.
ErrorHandler:
        IsMonoDebug("SystemStart ERROR " & Err.Number & " " & Err.Description & vbNewLine & str, "MONO")

        If Err.Number = 0 Then
            ' Abort from user request.
            LogMessage("SystemStart", "Aborted")
            ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & TranslateMes("@SETUP_PROBLEM", "@ABORTED") & vbNewLine & What & vbNewLine
            If ec.SilentRunning = False Then
                Beep()
                MsgBox(TranslateMes("@SETUP_PROBLEM", "@ABORTED"), MsgBoxStyle.OkOnly, TranslateMes("@SETUP_ERROR"))
            End If

        Else
            LogEvent("SystemStart", "Error " & Err.Number & " " & Err.Description, LS_LOG_CATEGORY.IS_ERROR)

            ec.SilentRunningErrorMessage = ec.SilentRunningErrorMessage & TranslateMes("@SETUP_PROBLEM", Err.Number & " " & Err.Description) & vbNewLine
            If ec.SilentRunning = False Then
                Beep()
                MsgBox(TranslateMes("@SETUP_PROBLEM", Err.Number & " " & Err.Description), MsgBoxStyle.OkOnly, TranslateMes("@SETUP_ERROR"))
            End If
        End If

        ' On both branches, this file in the directory from AlchemyDirectoryGet is deleted before
        ' IS_CONNECTION_ERROR is returned.
        Visual = AlchemyDirectoryGet(False) & "LsAgAlchDN2.M00"
        FileDeleteSuper(Visual)

        Return LS_START.IS_CONNECTION_ERROR
' The return variable is assigned IS_OK only just before Exit Function, so on these paths it still
' holds its default. If that equals IS_OK, it is replaced with IS_OTHER_ERROR, so a failure never
' reports success.
EndWithFailure:
        If SystemStart = LS_START.IS_OK Then SystemStart = LS_START.IS_OTHER_ERROR
        Return SystemStart

    End Function
#End Region


#Region "SystemCheckProductSerialIDAreUnique"
    ''' <summary>
    ''' This function does not when run on one client as it only checks there own products and not another clients. 
    ''' This would be best done in server manager product admin areas.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function SystemCheckProductSerialIDAreUnique() As Boolean
        Dim idx As Integer
        Dim idxin As Integer
        Dim Checking As String, FoundIt As String
        Dim strTotal As String = ""

        Checking = ""
        FoundIt = ""
        ' The function returns True on the first duplicate and otherwise falls through to False,
        ' the Boolean default. Each non-zero id of a connection without a sub-connection code is
        ' wrapped in braces and appended to strTotal, and the braces stop {5} from matching inside
        ' {15}. Example: ids 5, 7, 5 give strTotal {5}, then {5}{7}, and the third connection
        ' finds {5} and reports a duplicate.
        For idx = 1 To curcon.Count
            ' SubConnections that are identical do not matter just different db's
            If curcon.Item(idx).Serial.Id <> 0 And curcon.Item(idx).SubConnection.Code = "" Then
                Checking = "{" & curcon.Item(idx).Serial.Id & "}"
                If strTotal <> "" Then
                    If InStr(strTotal, Checking) Then
                        ' This inner loop only builds the message text: it finds another
                        ' connection with the same id. It does not skip sub-connections, so
                        ' FoundIt may name one.
                        For idxin = 1 To curcon.Count
                            If curcon.Item(idx).Serial.Id = curcon.Item(idxin).Serial.Id And idx <> idxin Then
                                FoundIt = curcon.Item(idxin).ProductCode & ":" & curcon.Item(idxin).ProductDesc
                                Exit For
                            End If
                        Next
                        LogMessage("ERROR", "SystemCheckProductSerialIDAreUnique Duplicate ID " & curcon.Item(idx).ProductDesc & " = " & FoundIt & vbNewLine & "Current=" & Checking & " List=" & strTotal)
                        Beep()
                        If ec.SilentRunning = False Then
                            MsgBox("Multiple DataLinks with the same DataLink Serialisation Registration ID have been detected." & vbNewLine & "Will Abort Program." & vbNewLine & "Product is " & curcon.Item(idx).ProductCode & ":" & curcon.Item(idx).ProductDesc & " and " & FoundIt, MsgBoxStyle.Critical, BrandingAppNameGet())
                        End If
                        Return True
                    End If
                End If
                strTotal = strTotal & Checking
            End If
        Next
    End Function

#End Region

#Region "Version"

    ''' <summary>
    ''' Reads AppVersion from the LS_SYS section of the client settings through ClientFind. Returns
    ''' 10.?.? when the client database is not open or has no command object, and 10.0.0 when
    ''' ProgramVersion is blank after the lookup.
    ''' </summary>
    Public Function ApplicationVersion() As String
        Dim ProgramVersion As String

        ProgramVersion = ("10.0.0")
        If jet.IsOpen = False Or jet.db.IdbCommand Is Nothing Then Return "10.?.?"

        ClientFind("LS_SYS", "AppVersion", ProgramVersion)
        If Trim(ProgramVersion) = "" Then Return ("10.0.0")


        ApplicationVersion = ProgramVersion
    End Function

#End Region


#Region "Branding"

    ''' <summary>
    ''' True only when branding is enabled and icon remapping is also switched on.
    ''' </summary>
    Public Function BrandingIconRemappingOn() As Boolean
        With ec
            If .Branding.Enabled And .Branding.IconRemapping Then
                Return True
            Else
                Return False
            End If
        End With
    End Function

    Public Sub BrandingIconRemappingLoad()

    End Sub

    ''' <summary>
    ''' Falls back to Vision when branding is off or the brand name is blank or whitespace.
    ''' Otherwise the name is returned untrimmed.
    ''' </summary>
    Public Function BrandingAppNameGet() As String
        With ec
            If .Branding.Enabled And Trim(.Branding.Name) <> "" Then
                Return .Branding.Name
            End If
        End With
        Return "Vision"
    End Function
#End Region

#Region "Translation Utilities"


    Public Sub TranslateFormActiveBar(ByRef ActiveBar As Object)

    End Sub

    Public Function TranslateFormNETFontSet(ByRef oFont As System.Drawing.Font) As Boolean
        On Error GoTo ErrorHandler

        Return Nothing

ErrorHandler:
        ClearErrors()
        Return True
    End Function
    Public Sub TranslateFormNETSubMenuSet(ByRef ParentMenu As System.Windows.Forms.MenuItem)
        Dim mi As System.Windows.Forms.MenuItem
        Dim Txt As String

        For Each mi In ParentMenu.MenuItems
            ' An item with no Tag falls back to its Text, and its submenus are still visited.
            ' if the tag has the @ symbol then the string is stored and retrieved with Tag in this language
            If mi.Tag IsNot Nothing AndAlso mi.Tag.ToString() Like "@*" Then
                Txt = TranslateGetText(mi.Tag.ToString())
                If Txt <> "" Then mi.Text = Txt
            ElseIf mi.Text Like "@*" Then
                Txt = TranslateGetText(mi.Text)
                If Txt <> "" Then mi.Text = Txt
            End If

            If mi.MenuItems.Count > 0 Then TranslateFormNETSubMenuSet(mi)

        Next mi


    End Sub
    ''' <summary>
    ''' Applies the same rules as the sub-menu routine at the top level and hands nested items to
    ''' TranslateFormNETSubMenuSet. Any exception, including one from the nested walk, stops the
    ''' remaining items and is reported through WindowDebug with the class and method name.
    ''' </summary>
    Public Sub TranslateFormNETContextMenuSet(ByRef cm As System.Windows.Forms.ContextMenu)

        Dim mi As System.Windows.Forms.MenuItem, Txt As String, TagText As String
        Try
            For Each mi In cm.MenuItems
                ' TagText is reset for each item, so an item whose Tag is Nothing is compared as
                ' an empty string instead of carrying over the previous item's tag.
                TagText = ""
                If mi.Tag IsNot Nothing Then TagText = mi.Tag.ToString()
                ' if the tag has the @ symbol then the string is stored and retrieved with Tag in this language
                If TagText Like "@*" Then
                    Txt = TranslateGetText(mi.Tag.ToString())
                    If Txt <> "" Then mi.Text = Txt
                ElseIf mi.Text Like "@*" Then
                    Txt = TranslateGetText(mi.Text)
                    If Txt <> "" Then mi.Text = Txt
                End If

                If mi.MenuItems.Count > 0 Then TranslateFormNETSubMenuSet(mi)
            Next mi
        Catch ex As Exception
            WindowDebug([GetType]().FullName & "." & System.Reflection.MethodBase.GetCurrentMethod().Name, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Works like the context menu version but has no exception handling, so errors from any level
    ''' of the walk propagate to the caller.
    ''' </summary>
    Public Sub TranslateFormNETMenuSet(ByRef mn As System.Windows.Forms.Menu)

        Dim mi As MenuItem, Txt As String, TagText As String
        For Each mi In mn.MenuItems
            TagText = ""
            If mi.Tag IsNot Nothing Then TagText = mi.Tag.ToString()
            ' if the tag has the @ symbol then the string is stored and retrieved with Tag in this language
            If TagText Like "@*" Then
                Txt = TranslateGetText(mi.Tag.ToString())
                If Txt <> "" Then mi.Text = Txt
            ElseIf mi.Text Like "@*" Then
                Txt = TranslateGetText(mi.Text)
                If Txt <> "" Then mi.Text = Txt
            End If

            If mi.MenuItems.Count > 0 Then TranslateFormNETSubMenuSet(mi)
        Next mi
    End Sub
    ''' <summary>
    ''' Option Strict Off lets items be compared with Like and passed to TranslateGetText as
    ''' strings. Translated items are replaced in place, so a second call finds no @ keys. Any
    ''' exception stops the loop silently, leaving later items untranslated.
    ''' </summary>
    Public Sub TranslateFormNETComboBox(ByRef cb As System.Windows.Forms.ComboBox)
        Dim Txt As String
        Dim lp As Integer
        ' Used typically for combos in a toolbars when the combo is in the toolbar collection
        Try


            For lp = 0 To cb.Items.Count - 1
                If cb.Items.Item(lp) Like "@*" Then
                    Txt = TranslateGetText(cb.Items.Item(lp))
                    If Txt <> "" Then cb.Items.Item(lp) = Txt
                End If
            Next
        Catch

        End Try

    End Sub


#End Region

End Class
