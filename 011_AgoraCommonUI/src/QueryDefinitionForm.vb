Imports Agora.Common.UI.Controls
Imports Agora.Common.UI
Imports Agora.Common.Base
Imports System.Xml
Imports Agora.Gateway
Imports Agora.Engine

Public Class QueryDefinitionForm

  Private _agora As Gateway.csAgora
  Private _referenceProvider As CommonUIReferenceProvider

  Private _querySql As String = ""
  Private _query As New csDtoQueryItem
  Private _sqlTabChange As String
  Private _controlQueryTabChange As Control
  Private _controlSqlTabChange As Control
  Private _cancelled As Boolean = True
  ''' <summary>
  ''' 0 means no key has been handled yet. Other values are Stopwatch timestamps.
  ''' </summary>
  Private _lastKeyHandled As Int64 = 0
  Private _settings As String
  Private WithEvents wmRecorder As New WindowMetricRecorder(Me)
  Private _windowMetrics As WindowMetrics
  Private _isShown As Boolean

  Public Sub New()

    InitializeComponent()

    Initialise()

  End Sub

  Public ReadOnly Property Cancelled() As Boolean
    Get

      Return _cancelled

    End Get
  End Property

  Public Property SQL() As String
    Get

      Return _querySql

    End Get
    Set(ByVal value As String)

      ' Make sure we use the right char
      _querySql = value.Replace(Chr(13) & Chr(10), Chr(10))

    End Set
  End Property

  Private Property Query() As csDtoQueryItem
    Get
      Return _query
    End Get
    Set(ByVal value As csDtoQueryItem)
      _query = value
    End Set
  End Property

  Public Property Settings() As String
    Get
      Return _settings
    End Get
    Set(ByVal value As String)
      _settings = value
      ' Setting this before the form is shown restores only the window metrics.
      Restore()
    End Set
  End Property

  Private Sub Initialise()

    ' Keep track of the agora object
    _agora = CommonUIBase.oAgora
    _referenceProvider = CommonUIBase.ReferenceProvider

    ' Initialise the common UI base class
    Agora.Common.UI.CommonUiBase.Initialise()

    ' Initialise the query definition control and pass in the Agora server object
    ucQueryDefinition.Initialise(_agora)
    ucQueryDefinition.ReferenceProvider = CommonUIBase.ReferenceProvider

    ' These are the default focus targets until a tab switch records the real active control.
    _controlQueryTabChange = ucQueryDefinition.dgvFilter

    'SQL ----------------------------------------------------------------------
    ' Initialise the SQL control
    ucQuerySql.Initialise(_agora)

    _controlSqlTabChange = ucQuerySql.rtbQuerySql

    InitialiseKeyDownHandler()

    ' Load the query icon
    Me.Icon = CommonBase.Resources.GetIcon(Agora.Common.UI.CommonUiBase.Icons, "query", CommonIconStyle.Xp32)

    ' Autotranslate the form
    CommonUIBase.TranslateForm(Me)

    ' Make the cancel button non validating
    Me.CancelButton = Nothing
    ' Cancel skips validation so the user can leave while input is invalid. Without a
    ' CancelButton, Esc does not close the dialog.
    cmdCancel.CausesValidation = False

  End Sub

  ' OK button click
  ' Check that the user has entered a valid SQL before accepting the result
  Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
    Try
      Dim sql As String = ""

      ' Get the right sql dependanding on which tab is being used
      Select Case Me.tabQuery.SelectedIndex
        ' QUERY TAB ----------------------------------------------------------
        Case 0
          ' Check the query is valid
          If Not Me.ucQueryDefinition.ValidateQuery() Then
            ' An invalid designer query keeps the dialog open.
            Return
          End If
          sql = ucQueryDefinition.SQL
          ' Case 0
        Case 1
          sql = Me.ucQuerySql.SQL
          ' Case 1
      End Select

      ' Check that the SQL validates OK at the server
      If CommonUIBase.CheckFeedback(_agora.Fenteno.Query.ValidateSQL(sql)) Then 'Check server feedback
        Return
      End If

      Me._querySql = sql
      Me._cancelled = False
      Me.Close()
      Persist()
    Catch ex As Exception
      SafeMessage(ex.Message)
    End Try

  End Sub

  ' Cancel button click
  Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click

    Me._cancelled = True
    Me.Close()

  End Sub

  Private Sub frmQueryDefinition_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    Try
      _isShown = True

      ' If we don't have a form title, then assign one
      If Me.Text = "" Then
        Me.Text = CommonUIBase.Translate("@QUERY_DESIGNER")
      End If

      ' _isShown is now True, so this pass restores the Definition and Sql sections from the same
      ' settings.
      Restore()

      ' Restore the query from the SQL
      ucQueryDefinition.SQL = _querySql

      ' Make sure we know which tab we are starting with
      Me.tabQuery.SelectedIndex = 0

    Catch ex As Exception

    End Try
  End Sub


  Private Sub tabQuery_Selecting(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabQuery.Selecting
    Try
      Select Case e.TabPageIndex
        Case 0
          ' QUERY TAB selected
          ' Validate the SQL so that we know that if we parse it into the
          ' query definition if will be as accurate as we can get it. We
          ' know that the SQL hasn't changed because we'd update this control
          ' every time that changed. However, the one thing that could have 
          ' happened is that the field definitions could have changed somehow
          ' we'll catch inconsistencies this way.

          Dim serverSqlFeedback As csDtoQueryFeedBackList = Nothing
          Dim forcedUpdate As Boolean = False

          If Not ucQuerySql.ValidateSql(serverSqlFeedback) Then
            ' Display the error to the user
            ucQuerySql.DisplaySqlError(serverSqlFeedback)

            ' Warn about data loss from the query definition
            If SafeMessage(CommonUIBase.Translate("@SQL_ERROR") & "  " & _
                           CommonUIBase.Translate("@DATA_LOSS_PROC") & Chr(13) & Chr(10) & _
                           CommonUIBase.Translate("@CONTINUE?"), _
                           Me.Text, _
                           MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> Windows.Forms.DialogResult.Yes Then

              ' Answering No keeps the SQL tab selected and its text untouched.
              e.Cancel = True
              Return
            End If

            ' The user accepted the data loss, so the designer is updated even though the SQL did
            ' not validate.
            forcedUpdate = True
          End If

          ' clear any errors
          ucQuerySql.ClearError()

          Dim SqlTextBox As String = ucQuerySql.SQL

          ' An unchanged or empty SQL text leaves the designer as it is.
          If _sqlTabChange = SqlTextBox Or SqlTextBox = "" Then
            'if nothing has changed, 
            'def tab control gets updated later
            Exit Sub
          End If

          'assign new SQL
          _sqlTabChange = SqlTextBox ' store SQL for future checks

          ' and update the Query Definition UC

          ucQueryDefinition.UpdateSql(_sqlTabChange, forcedUpdate)
        Case 1
          ' SQL TAB selected:
          ' Update the sql text box with sql from query grid
          Me._sqlTabChange = ucQueryDefinition.SQL
          ' The SQL tab is always refreshed from the designer, so edits are only carried back
          ' through the Selecting check on tab 0.
          ucQuerySql.SQL = _sqlTabChange
      End Select

    Catch

    End Try

  End Sub


  Private Sub InitialiseKeyDownHandler()

    AddHandler Me.KeyDown, AddressOf KeyDownHandler
    InitialiseKeyDownHandlerHelper(Me.Controls)

  End Sub

  Private Sub InitialiseKeyDownHandlerHelper(ByVal controls As Control.ControlCollection)

    For Each c As Control In controls
      AddHandler c.KeyDown, AddressOf KeyDownHandler
      If Not c.Controls.Count = 0 Then
        InitialiseKeyDownHandlerHelper(c.Controls)
      End If
    Next

  End Sub

  Private Sub KeyDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    'If we are already executing a query just return
    If Me.ucQuerySql.IsExecuteInProgress Then
      Return
    End If

    'If a keydown event has already been handled in the last 0.2 seconds, ignore this one
    If _lastKeyHandled <> 0 Then
      ' Stopwatch ticks divided by Frequency give seconds. For example, at 10,000,000 ticks per
      ' second a gap of 1,500,000 ticks is 0.15 s, so the key is ignored. The handler is attached
      ' to the form and to every nested control, and this gap keeps repeated events from running
      ' twice.
      If (CDbl(System.Diagnostics.Stopwatch.GetTimestamp - _lastKeyHandled) / CDbl(System.Diagnostics.Stopwatch.Frequency)) < 0.2 Then
        Return
      End If
    End If

    Select Case e.KeyCode
      Case Windows.Forms.Keys.F5
        If (tabQuery.SelectedIndex = 0) Then
          ' F5 on the designer tab first switches to the SQL tab. The Selecting handler then
          ' copies the designer's SQL into ucQuerySql before Execute runs.
          TabChange()
        End If
        Me.ucQuerySql.Execute()
        _lastKeyHandled = System.Diagnostics.Stopwatch.GetTimestamp

      Case Windows.Forms.Keys.F6
        ' Only Ctrl+F6 toggles the tabs. A plain F6 does nothing.
        If e.Control Then
          TabChange()
          _lastKeyHandled = System.Diagnostics.Stopwatch.GetTimestamp
        End If
    End Select


  End Sub

  Private Sub TabChange()

    If (tabQuery.SelectedIndex = 0) Then
      'Currently Query designer, swap to SQL
      _controlQueryTabChange = Me.ActiveControl
      ' When the user control itself is active, descend to its innermost focused control so focus
      ' returns there after the switch.
      If _controlQueryTabChange Is ucQueryDefinition Then
        _controlQueryTabChange = GetActiveControl(ucQueryDefinition, ucQueryDefinition.ActiveControl)
      End If
      tabQuery.SelectedIndex = 1
      _controlSqlTabChange.Focus()
    Else
      'Currently SQL, swap to Query Designer
      _controlSqlTabChange = Me.ActiveControl
      If _controlSqlTabChange Is ucQuerySql Then
        _controlSqlTabChange = GetActiveControl(ucQuerySql, ucQuerySql.ActiveControl)
      End If
      tabQuery.SelectedIndex = 0
      _controlQueryTabChange.Focus()
    End If

  End Sub

  Private Function GetActiveControl(ByVal mainContainer As Control, ByVal c As Control) As Control


    Try
      If Not c.Controls.Count = 0 Then
        ' A control with children that is not a ContainerControl fails the cast, and the Catch
        ' returns that control.
        Return GetActiveControl(mainContainer, CType(c, Windows.Forms.ContainerControl).ActiveControl)
      Else
        Return c
      End If
    Catch
      Return c
    End Try

  End Function


#Region "Form and Query state save and restore"

  Private Sub wmRecorder_LoadState(ByVal sender As Object, ByRef data As Agora.Common.Base.WindowMetrics) Handles wmRecorder.LoadState
    ' When no metrics were restored, the recorder keeps its own data.
    If _windowMetrics Is Nothing Then
      Exit Sub
    End If
    data = _windowMetrics

  End Sub

  Private Sub wmRecorder_SaveState(ByVal sender As Object, ByRef data As Agora.Common.Base.WindowMetrics) Handles wmRecorder.SaveState

    ' A cancelled dialog does not overwrite the stored window metrics.
    If Me._cancelled Then
      Exit Sub
    End If
    _windowMetrics = data

  End Sub

  Private Sub Restore()

    ' Empty settings, or Nothing, restore nothing.
    If _settings = "" Then
      Exit Sub
    End If
    Dim xmlReader As XmlTextReader
    Dim sr As New System.IO.StringReader(_settings.Trim().TrimStart(ChrW(&HFEFF)))

    xmlReader = New XmlTextReader(sr)
    Restore(xmlReader)
    xmlReader.Close()

  End Sub

  Private Sub Restore(ByVal r As XmlTextReader)

    While r.Read
      Select Case r.NodeType
        Case XmlNodeType.Element
          Select Case r.Name
            Case "Definition"
              ' Before the form is shown, only WindowMetrics is read and the query sections are
              ' skipped. After it is shown, only the query sections are read.
              If _isShown Then
                Me.ucQueryDefinition.Restore(r)
              Else
                r.ReadSubtree().Close()

              End If
            Case "Sql"
              If _isShown Then
                Me.ucQuerySql.Restore(r)
              Else
                r.ReadSubtree().Close()
              End If
            Case "WindowMetrics"
              If Not _isShown Then
                _windowMetrics = New WindowMetrics
                _windowMetrics.Restore(r)

              Else
                r.ReadSubtree().Close()
              End If
          End Select

        Case XmlNodeType.EndElement
          Select Case r.Name
            Case "Definition"
              Exit Select
            Case "WindowMetrics"
              Exit Select
            Case Else
              ' Any end tag other than Definition or WindowMetrics stops reading, including the
              ' end of Sql. Sql must therefore stay the last section that Persist writes.
              Exit While
          End Select

      End Select
    End While

  End Sub

  Private Sub Persist()

    Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream()
    ' The writer encodes UTF-16, and the same encoding decodes the buffer below.
    Dim w As New XmlTextWriter(ms, System.Text.Encoding.Unicode)
    w.WriteStartDocument()
    w.Formatting = Formatting.Indented
    Persist(w)
    w.WriteEndDocument()
    w.Flush()
    w.Close()
    _settings = System.Text.Encoding.Unicode.GetString(ms.ToArray())

  End Sub

  Private Sub Persist(ByVal w As XmlTextWriter)

    w.WriteStartElement("QueryDefinitionForm")

    ' Write order is WindowMetrics, then Definition, then Sql. Restore depends on Sql being last.
    w.WriteStartElement("WindowMetrics")
    w.WriteAttributeString("version", "1")
    _windowMetrics.Persist(w)
    w.WriteEndElement()

    w.WriteStartElement("Definition")
    w.WriteAttributeString("version", "1")
    Me.ucQueryDefinition.Persist(w)
    w.WriteEndElement()

    w.WriteStartElement("Sql")
    w.WriteAttributeString("version", "1")
    Me.ucQuerySql.Persist(w)
    w.WriteEndElement()

    w.WriteEndElement()

  End Sub

#End Region

#Region "Messagebox With base information"

  Private Sub SafeMessage(ByVal text As String)

    Me.SafeMessage(text, "", MessageBoxButtons.OK, MessageBoxIcon.Error)

  End Sub

  Private Function SafeMessage(ByVal text As String, ByVal caption As String, ByVal buttons As MessageBoxButtons, ByVal icon As MessageBoxIcon) As DialogResult

    If caption = "" Then caption = Me.Text
    Return CommonUIBase.CommonMessageBox(text, caption, buttons, icon)

  End Function

#End Region

End Class
