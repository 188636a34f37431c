' Wraps the Agora gateway behind small facade classes and keeps nested ADO transactions balanced
' for each connection. AgoraFacade creates one csAgora instance and hands it to the system, debug,
' user, client and other facades. AgoraDetails and several helpers read state through the global
' NeedleMain.oAgora instead. ConnectionTransactionHandler keeps one ConnectionCounter per
' connection, so only the outermost BeginTransaction opens an ADO transaction and only the Commit
' or Rollback that brings the depth back to zero ends it. Close releases a connection and drops
' its counter; after that, Commit, Rollback and Fix on it only log a warning and exit.
Imports System.Text
Imports System.Windows.Forms
Imports Agora.Gateway
Imports Agora.Engine
''' <summary>
''' Reports session state by reading the global NeedleMain.oAgora on every access, so the values are
''' live rather than cached and need that global to be set up first.
''' </summary>
Public Class AgoraDetails
    Public ReadOnly Property IsSilentRunning() As Boolean
        Get
            Return NeedleMain.oAgora.Direct.System.SilentRunning
        End Get
    End Property
    Public ReadOnly Property IsLoggedOn() As Boolean
        Get
            Return NeedleMain.oAgora.Direct.Users.LogonDone
        End Get
    End Property
    Public ReadOnly Property IsSessionStarted() As Boolean
        Get
            Return NeedleMain.oAgora.Direct.System.SessionActive
        End Get
    End Property
    
    ''' <summary>
    ''' Builds a multi-line report with each property name on one line and its Boolean value on the
    ''' next, separated by blank lines; for example, a started session gives a leading blank line,
    ''' then "IsSessionStarted", then "True".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim oStringBuilder As New StringBuilder
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append("IsSessionStarted")
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append(IsSessionStarted.ToString)
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append("IsLoggedOn")
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append(IsLoggedOn.ToString)
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append("IsSilentRunning")
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append(IsSilentRunning.ToString)
        oStringBuilder.Append(vbCrLf)
        Return oStringBuilder.ToString
    End Function
End Class

''' <summary>
''' Pairs one ADO connection with the nesting depth of transactions begun on it; the private
''' parameterless constructor means a counter can only be created with a connection.
''' </summary>
Public Class ConnectionCounter
    Private Sub New()
    End Sub
    Sub New(ByVal Connection As ADODB.Connection)
        _Connection = Connection
    End Sub
    Public ReadOnly Property Connection() As ADODB.Connection
        Get
            Return _Connection
        End Get
    End Property
    Public Property BeginTransactionCount() As Integer
        Get
            Return _BeginTransactionCount
        End Get
        Set(ByVal value As Integer)
            _BeginTransactionCount = value
        End Set
    End Property
    ''' <summary>
    ''' Closes the connection and discards any error from Close, then clears the reference in
    ''' Finally so the counter no longer holds the connection even when closing failed.
    ''' </summary>
    Public Sub Finish()
        Try
            _Connection.Close()
        Catch
        Finally
            _Connection = Nothing
        End Try
    End Sub
    Private _Connection As ADODB.Connection
    Private _BeginTransactionCount As Integer
End Class

''' <summary>
''' Tracks connections in an untyped ArrayList of ConnectionCounter entries; a connection appears at
''' most once, because BeginTransaction adds an entry only when FindConnectionIndex finds none.
''' </summary>
Public Class ConnectionTransactionHandler
    Public Sub New()
        _Items = New ArrayList
    End Sub
    ''' <summary>
    ''' Returns -1 for a connection that never began a transaction or was removed by Close; when an
    ''' error is logged here, the function ends without a Return and yields the Integer default 0.
    ''' </summary>
    Public Function BeginTransactionCount(ByVal Connection As ADODB.Connection) As Integer
        Try
            Dim iItemIndex As Integer = FindConnectionIndex(Connection)
            If iItemIndex = -1 Then
                Return -1
            End If
            Dim oItem As ConnectionCounter = CType(_Items.Item(iItemIndex), ConnectionCounter)
            Return oItem.BeginTransactionCount
        Catch oException As Exception
            NeedleMain.Debug.Diagnostic(oException.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when this call issued the outer BeginTrans, that is, when the depth became
    ''' 1; nested calls fall through and return the default False, as does any call whose error was
    ''' logged.
    ''' </summary>
    Public Function BeginTransaction(ByVal Connection As ADODB.Connection) As Boolean
        Try
            Dim iItemIndex As Integer = FindConnectionIndex(Connection)
            If iItemIndex = -1 Then
                ' First use of a connection registers a counter, which stays in the list after the
                ' transaction ends, so later calls take the Else branch.
                Dim oItem As New ConnectionCounter(Connection)
                _Items.Add(oItem)
                ' With IsTransactionsIgnore set, the depth is still counted but no ADO transaction
                ' is started, and Commit and Rollback likewise skip their ADO calls.
                If (NeedleMain.Debug.DeveloperFile.IsTransactionsIgnore = False) Then
                    Connection.BeginTrans()
                End If
                oItem.BeginTransactionCount = 1
                Return True
            Else
                Dim oItem As ConnectionCounter = CType(_Items.Item(iItemIndex), ConnectionCounter)
                oItem.BeginTransactionCount += 1
                ' Only a reused counter that had dropped back to 0 reaches 1 here, for example
                ' after a full Commit, so a new outer transaction is begun on the existing entry.
                If oItem.BeginTransactionCount = 1 Then
                    If (NeedleMain.Debug.DeveloperFile.IsTransactionsIgnore = False) Then
                        Connection.BeginTrans()
                    End If
                    Return True
                End If
            End If
        Catch oException As Exception
            NeedleMain.Debug.Diagnostic(oException.Message)
        End Try
    End Function
    Public Sub Commit(ByVal Connection As ADODB.Connection)
        Try
            Dim oItem As ConnectionCounter = FindCounter(Connection)
            If oItem Is Nothing Then
                Exit Sub
            End If
            ' Each Commit undoes one BeginTransaction; with two nested begins the depth goes from
            ' 2 to 1 with nothing sent, then from 1 to 0, where CommitTrans runs. The clamp keeps
            ' an unmatched Commit from pushing the depth below zero.
            oItem.BeginTransactionCount -= 1
            If oItem.BeginTransactionCount < 0 Then
                oItem.BeginTransactionCount = 0
            End If
            If (oItem.BeginTransactionCount = 0) Then
                If (NeedleMain.Debug.DeveloperFile.IsTransactionsIgnore = False) Then
                    Connection.CommitTrans()
                End If
                ' After the outer commit, the connection goes through Fix, which may close and
                ' reopen it depending on the engine type.
                Fix(Connection)
            End If
        Catch oException As Exception
            NeedleMain.Debug.Diagnostic(oException.Message)
        End Try
    End Sub
    Public Sub Rollback(ByVal Connection As ADODB.Connection)
        Try
            Dim oItem As ConnectionCounter = FindCounter(Connection)
            If (oItem Is Nothing) Then
                Exit Sub
            End If
            ' Mirrors Commit, so an inner Rollback only lowers the depth; whichever call brings it
            ' to zero decides whether RollbackTrans or CommitTrans is sent.
            oItem.BeginTransactionCount -= 1
            If (oItem.BeginTransactionCount < 0) Then
                oItem.BeginTransactionCount = 0
            End If
            If (oItem.BeginTransactionCount = 0) Then
                If (NeedleMain.Debug.DeveloperFile.IsTransactionsIgnore = False) Then
                    Connection.RollbackTrans()
                End If
                Fix(Connection)
            End If
        Catch oException As Exception
            NeedleMain.Debug.Diagnostic(oException.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Reopens the connection with Close then Open only when the product's connection engine is
    ''' IS_OTHER; for any other engine it does nothing beyond the lookup, and an unregistered
    ''' connection just triggers the FindCounter warning.
    ''' </summary>
    Public Sub Fix(ByVal Connection As ADODB.Connection)
        Try
            Dim oItem As ConnectionCounter = FindCounter(Connection)
            If (oItem Is Nothing) Then
                Exit Sub
            End If
            If (NeedleMain.oAgora.Direct.LocalClient.Alchemy.Product.ConnectionEngine _
                        = csEngineConstants.LS_CONNECTION.IS_OTHER) Then
                oItem.Connection.Close()
                oItem.Connection.Open()
            End If
        Catch oException As Exception
            NeedleMain.Debug.Diagnostic(oException.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Closes through ConnectionCounter.Finish and removes the entry, so later calls for the same
    ''' connection object treat it as unregistered, and BeginTransaction would register it anew.
    ''' </summary>
    Public Sub Close(ByVal Connection As ADODB.Connection)
        Try
            Dim iItemIndex As Integer = FindConnectionIndex(Connection)
            If (iItemIndex = -1) Then
                Exit Sub
            End If
            Dim oItem As ConnectionCounter
            oItem = CType(_Items.Item(iItemIndex), ConnectionCounter)
            oItem.Finish()
            oItem = Nothing
            _Items.RemoveAt(iItemIndex)
        Catch oException As Exception
            NeedleMain.Debug.Diagnostic(oException.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shared lookup for Commit, Rollback and Fix that warns when the connection is not registered,
    ''' letting those callers simply exit on Nothing.
    ''' </summary>
    Private Function FindCounter(ByVal Connection As ADODB.Connection) As ConnectionCounter
        Dim iItemIndex As Integer = FindConnectionIndex(Connection)
        If (iItemIndex = -1) Then
            NeedleMain.oAgora.Debug.Warning("Can't find connection!")
            Return Nothing
        End If
        Return CType(_Items.Item(iItemIndex), ConnectionCounter)
    End Function
    ''' <summary>
    ''' Linear search comparing with Is, so callers must pass the very same ADODB.Connection object;
    ''' a different object opened on the same database is not found.
    ''' </summary>
    Private Function FindConnectionIndex(ByVal Item As ADODB.Connection) As Integer
        Dim iId As Integer
        For iId = 0 To _Items.Count - 1
            If (CType(_Items.Item(iId), ConnectionCounter).Connection Is Item) _
                        Then
                Return iId
            End If
        Next
        Return -1
    End Function
    Private _Items As ArrayList
End Class

Public Class AgoraClientFacade
    Private _Agora As Gateway.csAgora
    Public Sub New(ByVal Agora As Gateway.csAgora)
        _Agora = Agora
    End Sub
    ''' <summary>
    ''' Reads through the engine client's Find, which fills sValue by reference; the empty string is
    ''' returned when Find reports True, and the filled-in value when it reports False.
    ''' </summary>
    Public Function GetValue(ByVal Group As String, ByVal KeyId As String) As String
        Dim sValue As String = ""
        If _Agora.LocalClient.Engine.Client.Find(Group, KeyId, sValue) Then
            Return ""
        Else
            Return sValue
        End If
    End Function
    Public Sub SetValue(ByVal Group As String, ByVal KeyId As String, ByVal Value As String)
        _Agora.LocalClient.Engine.Client.SetData(Group, KeyId, Value)
    End Sub
End Class

Public Class AgoraDebugFacade
    Private _Agora As Gateway.csAgora
    Public Sub New(ByVal Agora As Gateway.csAgora)
        _Agora = Agora
    End Sub
    ''' <summary>
    ''' Puts the main text first and the extra strings, passed through TagText with angle-bracket
    ''' delimiters, on a second line, then shows the result through the gateway's ShowError. Any
    ''' nonzero Length counts as True in the If.
    ''' </summary>
    Public Sub Warning(ByVal ErrorText As String, ByVal ParamArray OtherText() As String)
        Dim oStringBuilder As New System.Text.StringBuilder
        oStringBuilder.Append(ErrorText)
        If OtherText.Length Then
            oStringBuilder.Append(vbCrLf)
            oStringBuilder.Append(NeedleMain.String.TagText(OtherText, "<", ">"))
        End If
        _Agora.Debug.ShowError(NeedleMain.CallStack.GetDebugMessageLocation(1), oStringBuilder.ToString)
    End Sub
    ''' <summary>
    ''' Logs at the IS_INFO level by delegating to the overload that takes an explicit level.
    ''' </summary>
    Public Sub Log(ByVal ErrorText As String, ByVal ParamArray OtherText() As String)
        Me.Log(Engine.csEngineConstants.LS_DEBUG_TYPE.IS_INFO, ErrorText, OtherText)
    End Sub
    ''' <summary>
    ''' Builds the same message shape as Warning, then appends a Time line using the 24-hour clock
    ''' with milliseconds, such as 14:05:09:123 before tagging, and sends it to the gateway log with
    ''' the chosen level.
    ''' </summary>
    Public Sub Log(ByVal Style As Engine.csEngineConstants.LS_DEBUG_TYPE, ByVal ErrorText As String, ByVal ParamArray OtherText() As String)
        Dim oStringBuilder As New System.Text.StringBuilder
        oStringBuilder.Append(ErrorText)
        If OtherText.Length Then
            oStringBuilder.Append(vbCrLf)
            oStringBuilder.Append(NeedleMain.String.TagText(OtherText, "<", ">"))
        End If
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append("Time=" + NeedleMain.String.TagText(Now.ToString("HH:mm:ss:fff"), "<", ">"))
        NeedleMain.oAgora.Direct.Debug.Log(NeedleMain.CallStack.GetDebugMessageLocation(1), oStringBuilder.ToString, Style)
    End Sub
    Public Sub Log(ByVal ErrorText As String, ByVal Strings As ArrayList)
        Me.Log(Engine.csEngineConstants.LS_DEBUG_TYPE.IS_INFO, ErrorText, Strings)
    End Sub
    ''' <summary>
    ''' Puts each ArrayList entry, converted with CType to String, on its own tagged line; an empty
    ''' list gives only the main text and the time line.
    ''' </summary>
    Public Sub Log(ByVal Style As Engine.csEngineConstants.LS_DEBUG_TYPE, ByVal ErrorText As String, ByVal Strings As ArrayList)
        Dim oStringBuilder As New System.Text.StringBuilder
        oStringBuilder.Append(ErrorText)
        Dim i As Integer
        For i = 0 To Strings.Count - 1
            oStringBuilder.Append(vbCrLf)
            oStringBuilder.Append(NeedleMain.String.TagText(CType(Strings.Item(i), String), "<", ">"))
        Next
        oStringBuilder.Append(vbCrLf)
        oStringBuilder.Append("Time=" + NeedleMain.String.TagText(Now.ToString("HH:mm:ss:fff"), "<", ">"))
        NeedleMain.oAgora.Direct.Debug.Log(NeedleMain.CallStack.GetDebugMessageLocation(1), oStringBuilder.ToString, Style)
    End Sub
    Public Sub Diagnostic(ByVal Message As String)
        NeedleMain.Debug.Diagnostic(Message)
    End Sub
End Class

Public Class AgoraFacade
    ''' <summary>
    ''' Field initializers run in declaration order, so Direct exists before it is passed to each
    ''' facade below.
    ''' </summary>
    Public Direct As New Gateway.csAgora
    Public System As New AgoraSystemFacade(Direct)
    Public Debug As New AgoraDebugFacade(Direct)
    Public User As New AgoraUserFacade(Direct)
    Public Fenteno As New AgoraFentenoFacade(Direct)
    Public Client As New AgoraClientFacade(Direct)
    ''' <summary>
    ''' AgoraDetails takes no gateway argument; it reads through NeedleMain.oAgora.
    ''' </summary>
    Public Data As New AgoraDetails()
    ''' <summary>
    ''' Shows help through the global gateway's Alchemy system; an error there is reported as a
    ''' warning carrying its message rather than being thrown.
    ''' </summary>
    Public Sub HelpDisplay(ByVal HelpKey As String)
        Try
            NeedleMain.oAgora.Direct.LocalClient.Alchemy.System.HelpDisplay(HelpKey)
        Catch oException As Exception
            Debug.Warning("Error calling Help", oException.Message) 'translation: english only
        End Try
    End Sub
    ''' <summary>
    ''' Falls back to the untranslated key when the program is not initialised, when the gateway or
    ''' its Culture is missing, when a call throws, or when more than five extra strings are passed,
    ''' since TransMes is only called for zero to five. For example, Translate("Key", "a", "b")
    ''' calls TransMes("Key", "a", "b").
    ''' </summary>
    Public Function Translate(ByVal LanguageKey As String, ByVal ParamArray OtherText() As String) As String
        If NeedleMain.IsInitialised = False Then
            Return LanguageKey
        End If
        Try
            If (NeedleMain.oAgora Is Nothing) Then
                Return LanguageKey
            End If
            If (NeedleMain.oAgora.Direct Is Nothing) Then
                Return LanguageKey
            End If
            If (NeedleMain.oAgora.Direct.Culture Is Nothing) Then
                Return LanguageKey
            End If
            Select Case OtherText.Length
                Case 0 : Return NeedleMain.oAgora.Direct.Culture.TransMes(LanguageKey)
                Case 1 : Return NeedleMain.oAgora.Direct.Culture.TransMes(LanguageKey, OtherText(0))
                Case 2 : Return NeedleMain.oAgora.Direct.Culture.TransMes(LanguageKey, OtherText(0), OtherText(1))
                Case 3 : Return NeedleMain.oAgora.Direct.Culture.TransMes(LanguageKey, OtherText(0), OtherText(1) _
                                                                                   , OtherText(2))
                Case 4 : Return NeedleMain.oAgora.Direct.Culture.TransMes(LanguageKey, OtherText(0), OtherText(1) _
                                                                                   , OtherText(2), OtherText(3))
                Case 5 : Return NeedleMain.oAgora.Direct.Culture.TransMes(LanguageKey, OtherText(0), OtherText(1) _
                                                                                   , OtherText(2), OtherText(3), OtherText(4))
            End Select
        Catch
        End Try
        Return LanguageKey
    End Function
    ''' <summary>
    ''' Forwards the gateway library's IsMONO flag.
    ''' </summary>
    Public Function IsRunningOnMONO() As Boolean
        Return (NeedleMain.oAgora.Direct.Library.IsMONO)
    End Function
    ''' <summary>
    ''' Turns off automatic scaling on the form and its container children, translates the controls
    ''' inside each child that casts to ContainerControl, then translates the form itself and hides
    ''' the size grip. Children that are not ContainerControl throw on the cast and are skipped by
    ''' the empty Catch, so their contents are not passed to TransWindowsControls in this loop.
    ''' </summary>
    Public Sub FormTranslate(ByVal frm As Global.System.Windows.Forms.Form)
        frm.AutoScaleMode = AutoScaleMode.None
        Dim i As Integer
        For i = 0 To frm.Controls.Count - 1
            Try
                Dim oChild As ContainerControl
                oChild = CType(frm.Controls(i), ContainerControl)
                oChild.AutoScaleMode = AutoScaleMode.None
                NeedleMain.oAgora.Direct.Culture.TransWindowsControls(oChild.Controls)
            Catch
                ' cast error
            End Try
        Next

        NeedleMain.oAgora.Direct.Culture.TransWindowsForm(frm)
        frm.SizeGripStyle = Global.System.Windows.Forms.SizeGripStyle.Hide
    End Sub
End Class
