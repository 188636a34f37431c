' Keeps the basic filters for one connection, stores them as XML in client settings, and applies
' the selected filter to decide which budget file, group and budget GUIDs are visible. Restore
' runs at construction and always puts a translated "@ALL" filter at index 0, so stored filters
' sit at index 1 and up, and Persist writes only those. Click turns a description into an index
' and falls back to the "all" entry when a permission or prompt check fails. It then runs
' Evaluate, which fills the visibility map read by the default indexer, and refreshes the three
' filter combos. Save, Update, Add and Delete each rewrite the stored XML.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Agora.SYTAREL.SytarelMain
Imports Agora.Console

Public Class Filter

#Region "Declarations"
	''' <summary>
	''' Position in _Filters of the applied filter. Index 0 is the "all" entry, which is also the
	''' fallback when a description is not found.
	''' </summary>
	Private _CurrentIndex As Integer
	Private _Filters As List(Of VbmFilterBasic) = New List(Of VbmFilterBasic)
	Private _ConnectionIndex As Integer
	''' <summary>
	''' User recorded from the last applied filter. When it is set, CurrentUser uses it instead of
	''' the signed-in user.
	''' </summary>
	Private _LastVbmUser As VbmUser
	''' <summary>
	''' Written as the DefinitionVersion attribute by Persist. On restore, the version read back is
	''' passed to each filter's Restore.
	''' </summary>
	Public Const FilterVersionCurrentlySupported As Integer = 2
    ''' <summary>
    ''' GUID to visibility map. Evaluate replaces it and the current filter fills it in.
    ''' </summary>
    Private _FilteredGuids As SortedList(Of String, Boolean)
#End Region

#Region "Constructor"
	''' <summary>
	''' _ConnectionIndex must be set before Restore, because Restore reaches the connection through
	''' it.
	''' </summary>
	Public Sub New(ByVal ConnectionIndex As Integer)
		_ConnectionIndex = ConnectionIndex
		Restore()
	End Sub
#End Region

#Region "Properties"
	Public ReadOnly Property CurrentIndex() As Integer
		Get
			Return _CurrentIndex
		End Get
	End Property

	Private ReadOnly Property FilterCurrent() As FilterExpression
		Get
			Return _Filters(_CurrentIndex).Expression
		End Get
	End Property

    ''' <summary>
    ''' Unknown GUIDs count as hidden. The map only exists once Evaluate has run, so the indexer
    ''' depends on Evaluate being called first.
    ''' </summary>
    Default Public ReadOnly Property IsGuidVisible(ByVal Guid As String) As Boolean
        Get
            Dim Result As Boolean
            If _FilteredGuids.TryGetValue(Guid, Result) Then
                Return Result
            End If
            Return False
        End Get
    End Property
#End Region

#Region "Current Vbm"
	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Return ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Private ReadOnly Property FilterCombo() As ConsoleMenuBarItemComboBox
		Get
			Return FilterComboMenu(_ConnectionIndex)
		End Get
	End Property
#End Region

#Region "Initialise"
	Public Sub Initialise(ByVal VbmUser As VbmUser)
		_LastVbmUser = VbmUser
	End Sub
#End Region

#Region "Current VbmUser"
	Public ReadOnly Property CurrentUser() As VbmUser
		Get
			' Starts from the signed-in user. If anything below throws, the values gathered so far
			' are returned and the failure is only logged.
			Dim VbmUserCurrent As New VbmUser
			VbmUserCurrent.UserName = SytarelMain.User.UserName
			VbmUserCurrent.SiteId = SytarelMain.User.SiteId
			Try
                ' is there is a user being examined for this connection (Eg Security Access Report)
				If Not _LastVbmUser Is Nothing Then
					VbmUserCurrent.UserName = _LastVbmUser.UserName
					VbmUserCurrent.SiteId = _LastVbmUser.SiteId
				End If
				Dim VbmUserLookup As VbmUser
				' A matching record in the connection's database replaces the name-and-site stub,
				' which brings along its stored permissions.
				VbmUserLookup = Connection.Database.TableHandlers.User.FindByNameAndSiteId(VbmUserCurrent.UserName, VbmUserCurrent.SiteId)
				If VbmUserLookup IsNot Nothing Then
					VbmUserCurrent = VbmUserLookup
				End If
                ' always give superuser rights to the system administrator
                If oAgora.User.ProfileGrantsAccessTo(VbmUserCurrent.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                    VbmUserCurrent.Permissions = SecuritySettings.VbmSecuritySettingsStyle.All
                End If
			Catch ex As Exception
				oNeedle.Debug.Diagnostic("Failed to get current user", ex.Message)
			End Try
			Return VbmUserCurrent
		End Get
	End Property
#End Region

#Region "Evaluate"
	''' <summary>
	''' Loads the secured file, group and budget lists, marks every key visible, and then lets the
	''' current filter decide the final visibility in _FilteredGuids. Its Boolean result is passed
	''' straight through.
	''' </summary>
	Public Function Evaluate() As Boolean
		Dim ResultFile As SortedList(Of String, VbmBudgetFileItem) = Connection.Database.TableHandlers.BudgetFile.FindListSecureForFilter
		Dim ResultGroup As SortedList(Of String, VbmBudgetGroupItem) = Connection.Database.TableHandlers.BudgetGroup.FindListSecureForFilter
		Dim ResultBudget As SortedList(Of String, VbmBudgetItem) = Connection.Database.TableHandlers.Budget.FindListSecureForFilter

        Dim FilteredGuidsFile As New SortedList(Of String, Boolean)
        Dim FilteredGuidsGroup As New SortedList(Of String, Boolean)
        Dim FilteredGuidsBudget As New SortedList(Of String, Boolean)
        _FilteredGuids = New SortedList(Of String, Boolean)
        InitialiseFilteredGuids(ResultFile, ResultGroup, ResultBudget, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget)

		Return _Filters(_CurrentIndex).Evaluate(_FilteredGuids, ResultFile, ResultGroup, ResultBudget, FilteredGuidsFile, FilteredGuidsGroup, FilteredGuidsBudget)
	End Function

    ''' <summary>
    ''' Resets each output map to hold every key of its source list as True. For example, three
    ''' budget files give three True entries in FilteredGuidsFile.
    ''' </summary>
    Private Sub InitialiseFilteredGuids(ByVal ResultFile As SortedList(Of String, VbmBudgetFileItem), _
            ByVal ResultGroup As SortedList(Of String, VbmBudgetGroupItem), _
            ByVal ResultBudget As SortedList(Of String, VbmBudgetItem), _
            ByRef FilteredGuidsFile As SortedList(Of String, Boolean), _
            ByRef FilteredGuidsGroup As SortedList(Of String, Boolean), _
            ByRef FilteredGuidsBudget As SortedList(Of String, Boolean))
        FilteredGuidsFile.Clear()
        For Each Guid As String In ResultFile.Keys
            FilteredGuidsFile.Add(Guid, True)
        Next
        FilteredGuidsGroup.Clear()
        For Each Guid As String In ResultGroup.Keys
            FilteredGuidsGroup.Add(Guid, True)
        Next
        FilteredGuidsBudget.Clear()
        For Each Guid As String In ResultBudget.Keys
            FilteredGuidsBudget.Add(Guid, True)
        Next
    End Sub
#End Region

#Region "Colour Text"
	Public Sub AppendText(ByVal rtb As RichTextBox, ByVal Text As String, ByVal Colour As Color, ByVal IsBold As Boolean)
		' Puts a zero-length selection at the end of the text. The colour and font set next then
		' apply to the text inserted by SelectedText, so earlier text keeps its formatting.
		rtb.SelectionStart = rtb.TextLength
		rtb.SelectionLength = 0
		rtb.SelectionColor = Colour
		If IsBold Then
			rtb.SelectionFont = New Font(rtb.SelectionFont, FontStyle.Bold)
		Else
			rtb.SelectionFont = New Font(rtb.SelectionFont, FontStyle.Regular)
		End If
		rtb.SelectedText = Text
	End Sub
#End Region

#Region "Filters to List"
	''' <summary>
	''' Descriptions come out in index order, so position N in this list matches _Filters(N),
	''' including the "all" entry at 0.
	''' </summary>
	Public Function ConvertFiltersToList() As List(Of String)
		Dim FiltersAsList As New List(Of String)
		Dim i As Integer
		For i = 0 To _Filters.Count - 1
			FiltersAsList.Add(_Filters(i).Description)
		Next
		Return FiltersAsList
	End Function
#End Region

#Region "Retrieve Instantiated Filters"
	Public ReadOnly Property Filters() As List(Of VbmFilterBasic)
		Get
			Return _Filters
		End Get
	End Property
#End Region

#Region "Restore"
	Public Sub Restore()
		Dim ValidVersion As Boolean = True
        Dim Filter As VbmFilterBasic
        Dim FiltersRestored As New List(Of VbmFilterBasic)
		' Each connection has its own key in the "SYTAREL" client settings section, matching the
		' one Persist writes.
		Dim DefinitionXml As String = oAgora.Client.GetValue("SYTAREL", "wmFilterBasic" & Connection.AlchemyConnectionIndex.ToString)
		If Not (DefinitionXml = "") Then
			Dim DefinitionVersion As Integer
			Dim DefinitionReader As StringReader = New System.IO.StringReader(DefinitionXml)
			Dim xreader As XmlTextReader = New XmlTextReader(DefinitionReader)
			Try
				' Skips forward to the Filters element. Its first attribute is DefinitionVersion,
				' because Persist writes that attribute first.
				Do While Not (xreader.Name = "Filters")
                    xreader.Read()
                Loop
				DefinitionVersion = xreader.GetAttribute(0)
				Do While xreader.Read()
					Select Case xreader.NodeType
						Case Xml.XmlNodeType.Element
							Select Case xreader.Name
								Case "Filter"
									' The two reads step past the Filter start tag and the
									' whitespace before its first child in the indented form
									' Persist writes. This leaves the reader where
									' VbmFilterBasic.Restore expects it.
									xreader.Read()
                                    xreader.Read()
                                    Filter = New VbmFilterBasic 'restore in local instance
                                    Filter.Restore(Connection, xreader, DefinitionVersion)
                                    ' ReadEndElement after the restore consumes the closing Filter
                                    ' tag so the loop resumes at the next sibling.
                                    FiltersRestored.Add(Filter.Clone)
                                    xreader.ReadEndElement()
                            End Select            ' Comments, attributes, etc.
					End Select
				Loop
			Catch ex As Exception
				oAgora.Debug.Warning(ex.Message)
				ValidVersion = False
			End Try
			xreader.Close()
		End If
        ' make the 1st Filter Basic a Noop Filter
        _Filters.Clear()
        ' The "all" entry is rebuilt on every restore and is never stored, so two stored filters
        ' give a list of three.
        Filter = New VbmFilterBasic
		Filter.Description = oAgora.Translate("@ALL")
		_Filters.Add(Filter)
		For i As Integer = 0 To FiltersRestored.Count - 1
			_Filters.Add(FiltersRestored(i))
		Next i

		' Pushes the descriptions to the connection so its filter combos show the same list and
		' order.
		Connection.SynchroniseFilterBasic(ConvertFiltersToList)
	End Sub
#End Region

#Region "Persist"
	Private Function Persist() As Boolean
		Dim ValidVersion As Boolean = True
		Dim builder As StringBuilder = New StringBuilder
		Dim sWriter As StringWriter = New StringWriter(builder)
		Dim xWriter As XmlTextWriter = New XmlTextWriter(sWriter)
		Dim i As Integer
		Try
			xWriter.WriteStartDocument()
			xWriter.Formatting = Formatting.Indented
			xWriter.WriteComment("Filters for Connection " & Connection.AlchemyConnectionIndex)
			xWriter.WriteComment("Connection Name : " & Connection.Text)
			xWriter.WriteStartElement("Filters")
			xWriter.WriteAttributeString("DefinitionVersion", FilterVersionCurrentlySupported)
			xWriter.WriteAttributeString("VisionVersion", oAgora.Direct.System.AssemblyDetailsGet.Version)
			' The timestamp has 17 digits, ending in milliseconds, and comes from the connection's
			' clock.
			xWriter.WriteAttributeString("GenerationDate", Connection.GetDateTime.ToString("yyyyMMddHHmmssfff"))
			' Starts at 1 so the built-in "all" entry is never written. Restore adds it back.
			For i = 1 To _Filters.Count - 1
				xWriter.WriteStartElement("Filter")
				_Filters(i).Persist(xWriter)
				xWriter.WriteEndElement()
			Next
			xWriter.WriteEndElement()
			xWriter.WriteEndDocument()
		Catch ex As Exception
			oAgora.Debug.Warning(ex.Message)
			ValidVersion = False
		End Try
		xWriter.Close()
		' Settings are written only when the whole XML document was built without error. The
		' method returns False if either building or storing fails.
		If ValidVersion = False Then Return False
		Try
            oAgora.Client.SetValue("SYTAREL", "wmFilterBasic" & Connection.AlchemyConnectionIndex.ToString, builder.ToString)
		Catch Ex As Exception
			oNeedle.Debug.Diagnostic(Ex.Message)
			Return False
		End Try
		Return True
	End Function
#End Region

#Region "Filter CRUD"
	''' <summary>
	''' Adopts the caller's list itself, not a copy, and inserts a new "all" entry at its front. The
	''' list passed in should therefore hold only the user-defined filters.
	''' </summary>
	Public Function Save(ByVal Filters As List(Of VbmFilterBasic)) As Boolean
		'make the 1st filter basic expression a Noop filter
		_Filters = Filters
		Dim Filter As VbmFilterBasic = New VbmFilterBasic
		Filter.Description = oAgora.Translate("@ALL")
		_Filters.Insert(0, Filter)
		Return Persist()
	End Function

	Public Sub Update(ByVal Index As Integer, ByVal Item As VbmFilterBasic)
		' Index counts the "all" entry at 0. A clone is stored so that later changes to Item do
		' not alter the kept filter.
		_Filters(Index) = Item.Clone
		Dim Result As Boolean
		Result = Persist()
    End Sub

    Public Function Add(ByVal Item As VbmFilterBasic) As Boolean
        _Filters.Add(Item.Clone)
        Return Persist()
    End Function

	Public Sub Delete(ByVal Index As Integer)
        _Filters.RemoveAt(Index)
        Dim Result As Boolean
        Result = Persist()
    End Sub

	''' <summary>
	''' Returns the first match, so duplicate descriptions resolve to the lowest index. No match
	''' gives 0, the "all" entry.
	''' </summary>
	Private Function FindIndexByDescription(ByVal Description As String) As Integer
		Dim i As Integer
		Dim Filter As VbmFilterBasic
		For i = 0 To _Filters.Count - 1
			Filter = _Filters(i)
			If Filter.Description = Description Then Return i
		Next
		Return 0
	End Function
#End Region

#Region "Handle on Filter Click"
	Public Sub Click(ByVal FilterDescription As String)
		SynchroniseFilterCurrent(FilterDescription)
        If Not (FilterCurrent Is Nothing) Then
            ' A filter the user may not use is replaced by the "all" entry after the message.
            If FilterCurrent.IsAllowed Then
            Else
                SytarelMain.SafeMessage("@SEC_PERM_NOFNC", "", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Hand, Nothing)
                SynchroniseFilterCurrent(oAgora.Translate("@ALL"))
            End If
        End If
		If Not Connection.IsIgnoreFilterPrompting Then
			If FilterCurrent IsNot Nothing Then ' no promptable fields for noop filter
				' If PromptForValues returns False, the filter is dropped in favour of "all"
				' instead of being applied partly.
				If FilterCurrent.PromptForValues Then ' ensure that all promptable records can be loaded
				Else
					SynchroniseFilterCurrent(oAgora.Translate("@ALL"))
				End If
			End If
        End If

        ' finally apply the filter
        _LastVbmUser = Nothing
        If Not FilterCurrent Is Nothing Then
            FilterCurrent.ApplyGlobalFilterProperties()
            ' The user recorded by the applied filter is kept for CurrentUser, for example during
            ' a security access report.
            _LastVbmUser = FilterCurrent.LastVbmUser
        End If

        Evaluate()
        Connection.Reset(True)
        ' The combos are refreshed by index, not by the clicked text, so they show the fallback
        ' "all" entry when one was chosen.
        FilterComboMenu(_ConnectionIndex).Refresh(_CurrentIndex)
		FilterComboToolbar(_ConnectionIndex).Refresh(_CurrentIndex)
        FilterComboPopup(_ConnectionIndex).Refresh(_CurrentIndex)
    End Sub

	Private Sub SynchroniseFilterCurrent(ByVal FilterDescription As String)
		_CurrentIndex = FindIndexByDescription(FilterDescription)
	End Sub
#End Region

#Region "Synchronise"
	Public Sub Refresh()
		' Applies again whatever description the menu combo is showing.
		Click(FilterCombo.Extender.Text)
	End Sub

	Public Sub Refresh(ByVal CurrentDescription As String)
		Click(CurrentDescription)
	End Sub
#End Region

    ''' <summary>
    ''' The rows of the lookup dialog: the basic filters, by description.
    ''' </summary>
    Public Sub GetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic)
        ' Each row pairs a description with its index in Filters, so row 0 is always the "all"
        ' entry.
        LookupDataFill(Detail, Filters.ConvertAll(Function(i) i.Description), Enumerable.Range(0, Filters.Count).ToList, Nothing)
    End Sub


End Class
