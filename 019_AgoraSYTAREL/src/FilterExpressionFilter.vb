
''' <summary>
''' Holds one leaf condition of a filter tree: a style that picks the field to test, an operator,
''' and a comparison value whose type follows the style's data type. Evaluate runs the condition
''' over budget files, groups and budgets, and records a pass or fail per Guid. It reaches each
''' item's related data (contacts, profiles, statuses, groups, user-defined fields) through the
''' connection found at the stored index. The condition can be shown as plain or RTF text, written
''' to and read back from XML, optionally filled in by a prompt dialog before use, and wrapped into
''' a new logical node with InsertLeft or InsertRight.
''' </summary>
Public Class FilterExpressionFilter
    Implements System.ICloneable


#Region " Class variables "

  ''' <summary>
  ''' Index into SytarelMain.ConnectionData. Connection reads it again on every access, so the filter
  ''' always works against whatever connection sits at that index.
  ''' </summary>
  Private _ConnectionIndex As Integer

  ''' <summary>
  ''' Selects which field is tested, and through its DataType decides how Value is converted,
  ''' displayed, compared and persisted.
  ''' </summary>
  Public Style As FilterExpressionFilterStyle
  ''' <summary>
  ''' Only the Date and String overloads of Resolve handle ordering operators; the Boolean overload
  ''' accepts only Equals and NotEqualTo.
  ''' </summary>
  Public [Operator] As FilterExpressionFilterOperator

  ''' <summary>
  ''' Holds a Boolean, a Date or a String according to Style.DataType, but it is typed Object, so
  ''' every use converts it first with CBool, CDate or ToString.
  ''' </summary>
  Public Value As Object


  ''' <summary>
  ''' When set, PromptForValues asks the user for Value before the filter runs; it is persisted, but
  ''' Restore reads it back only when BackupVersion is above 1.
  ''' </summary>
  Public IsPromptUser As Boolean
  ''' <summary>
  ''' Filled only by ApplyGlobalFilterProperties for the SecurityUserName style; the Evaluate
  ''' methods do not read it.
  ''' </summary>
  Public LastVbmUser As VbmUser

#End Region


  ''' <summary>
  ''' A new filter defaults to a Name test with Equals against an empty string, so every field is
  ''' usable before the caller sets it.
  ''' </summary>
  Public Sub New(ByVal ConnectionIndex As Integer)

    _ConnectionIndex = ConnectionIndex

    Style = New FilterExpressionFilterStyle
    Style.Value = FilterExpressionFilterStyleValue.Name

    [Operator] = New FilterExpressionFilterOperator
    [Operator].Value = FilterExpressionFilterOperatorValue.Equals

    Value = ""

  End Sub


#Region " Properties "

  Private ReadOnly Property Connection() As TreeItemConnection
    Get
      Return SytarelMain.ConnectionData(_ConnectionIndex)
    End Get
  End Property

#End Region

  ''' <summary>
  ''' Produces the bracketed form "[&lt;style text&gt; &lt;operator text&gt; &lt;value text&gt;]";
  ''' the style text can differ per connection because it is given Connection.
  ''' </summary>
  Public Function DisplayText() As String

    Return "[" & Style.DisplayText(Connection) & " " & Me.Operator.DisplayText & " " & GetValueText() & "]"


  End Function

  ''' <summary>
  ''' Builds the same five segments as DisplayText in a temporary RichTextBox, each in its own
  ''' colour, and returns the RTF markup before the Using block disposes the box.
  ''' </summary>
  Public Function DisplayTextRtf(ByVal Colours As FilterExpressionColours) As String

    Using o As New RichTextBox
      Me.Connection.Filter.AppendText(o, "[", Colours.Brace, True)
      Me.Connection.Filter.AppendText(o, Style.DisplayText(Connection) & " ", Colours.LeftExpression, False)
      Me.Connection.Filter.AppendText(o, Me.Operator.DisplayText & " ", Colours.Operator, True)
      Me.Connection.Filter.AppendText(o, GetValueText, Colours.RightExpression, False)
      Me.Connection.Filter.AppendText(o, "]", Colours.Brace, True)
      Return o.Rtf
    End Using

  End Function

  ''' <summary>
  ''' Turns Value into display text by the style's data type, falling back to a default when
  ''' conversion fails, so that display never raises an error for a badly typed Value.
  ''' </summary>
  Public Function GetValueText() As String

    Select Case Style.DataType

      Case FilterExpressionFilterStyleDataType.Boolean

        Dim d As Boolean
        ' A Value that CBool cannot convert shows as "False" rather than raising an error.
        Try : d = CBool(Value) : Catch ex As Exception : Return "False" : End Try
        Return d.ToString

      Case FilterExpressionFilterStyleDataType.DateTime

        Dim d As Date
        Try
          d = CDate(Value)
        Catch ex As Exception
          ' A Value that CDate cannot convert is shown as DateTimeDefault.
          d = DateTimeDefault
        End Try
        ' OnDate compares only the calendar day, so the time part is dropped from the display; any
        ' other operator shows the full date and time.
        If Me.Operator.Value = FilterExpressionFilterOperatorValue.OnDate Then Return d.Date.ToShortDateString
        Return d.ToString

      Case FilterExpressionFilterStyleDataType.String

        Dim s As String = Value.ToString
        Return s.ToString

      Case Else

        ' Data types not handled above display as an empty string.
        Return ""

    End Select

  End Function

  ''' <summary>
  ''' MemberwiseClone copies every field, including _ConnectionIndex, IsPromptUser and LastVbmUser;
  ''' the three lines below then set Style, Operator and Value to this instance's values again.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone

    Dim o As FilterExpressionFilter = Me.MemberwiseClone
    o.Style = Style
    o.Operator = Me.Operator
    o.Value = Me.Value

    Return o

  End Function

  ''' <summary>
  ''' Overloads Equals by parameter type rather than overriding Object.Equals; two filters match
  ''' when style and operator agree and the values agree under the style's data type.
  ''' </summary>
  Public Function Equals(ByVal o As FilterExpressionFilter) As Boolean

    If Me.Style.Value <> o.Style.Value Then Return False
    If Me.Operator.Value <> o.Operator.Value Then Return False

    ' Any data type other than the three cases below compares only style and operator, so the
    ' result is True once those agree.
    Select Case Style.DataType

      Case FilterExpressionFilterStyleDataType.Boolean

        Try
          If CBool(Value) <> CBool(o.Value) Then Return False
        Catch ex As Exception
          ' If either Value cannot be converted to Boolean, the filters count as different.
          Return False
        End Try

      Case FilterExpressionFilterStyleDataType.DateTime

        Dim d As Date = CDate(Value)
        ' Formatting both dates to whole seconds ignores fractions, so 10:15:30.2 and 10:15:30.9
        ' on the same day compare equal.
        If d.ToString("yyyyMMddHHmmss") <> CDate(o.Value).ToString("yyyyMMddHHmmss") Then Return False

      Case FilterExpressionFilterStyleDataType.String

        ' Compares this Value's ToString with CStr of the other, so the string "5" matches the
        ' integer 5.
        If Me.Value.ToString <> CStr(o.Value) Then Return False

      Case Else

    End Select

    Return True

  End Function

  ''' <summary>
  ''' Runs this one condition over every item in the three result lists and writes True or False
  ''' into the matching Guid-keyed map, adding or overwriting entries; it always returns True, and
  ''' the caller reads the outcomes from the maps.
  ''' </summary>
  Public Function Evaluate(ByVal ResultFile As SortedList(Of String, VbmBudgetFileItem), _
                  ByVal ResultGroup As SortedList(Of String, VbmBudgetGroupItem), _
                  ByVal ResultBudget As SortedList(Of String, VbmBudgetItem), _
                  ByRef FilteredGuidsFile As SortedList(Of String, Boolean), _
                  ByRef FilteredGuidsGroup As SortedList(Of String, Boolean), _
                  ByRef FilteredGuidsBudget As SortedList(Of String, Boolean) _
                  ) As Boolean


    For Each bf As VbmBudgetFileItem In ResultFile.Values
      FilteredGuidsFile(bf.Guid) = EvaluateFile(bf)
    Next
    For Each bg As VbmBudgetGroupItem In ResultGroup.Values
      FilteredGuidsGroup(bg.Guid) = EvaluateGroup(bg)
    Next
    For Each bb As VbmBudgetItem In ResultBudget.Values
      FilteredGuidsBudget(bb.Guid) = EvaluateBudget(bb)
    Next

    Return True

  End Function

  ''' <summary>
  ''' Uses the file's type to fetch its Workbook or StoredFile helper from the table handlers by
  ''' Guid; each helper type has its own evaluator because they expose different data.
  ''' </summary>
  Public Function EvaluateFile(ByVal Item As VbmBudgetFileItem) As Boolean

    Select Case Item.FileType
      Case VbmBudgetFileType.Workbook
        Return EvaluateFileWorkbook(Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Item.Guid))
      Case VbmBudgetFileType.StoredFile
        Return EvaluateFileStoredFile(Connection.Database.TableHandlers.BudgetFileStoredFile.FindByGuid(Item.Guid))
      Case Else
        ' A file of any other type is logged as a warning and fails the filter.
        oAgora.Debug.Warning("Unhandled Filter File Type", Item.FileType.ToString)
        Return False
    End Select

  End Function

  ''' <summary>
  ''' Maps each style to the workbook's own field or to a helper that loads related data; styles
  ''' this item cannot answer fall to Case Else and fail.
  ''' </summary>
  Public Function EvaluateFileWorkbook(ByVal Item As VbmBudgetFileItemHelperWorkbook) As Boolean
    Dim i As Integer
    Select Case Style.Value

      Case FilterExpressionFilterStyleValue.BudgetVersion, FilterExpressionFilterStyleValue.BudgetIsAudit
        Return EvaluateHelperBudget(New SytarelBudgetObject(Item))
      Case FilterExpressionFilterStyleValue.ContactName, FilterExpressionFilterStyleValue.ContactEmail, FilterExpressionFilterStyleValue.ContactDescription, FilterExpressionFilterStyleValue.ContactTelephone, FilterExpressionFilterStyleValue.ContactFacsimile
        Return EvaluateHelperContact(Item.File.ContactGuid)
      Case FilterExpressionFilterStyleValue.DataSendFileName, FilterExpressionFilterStyleValue.WorksheetTransferFileName
        ' The file passes when any worksheet's transfer file name satisfies the operator.
        ' If none does, the file fails.
        For i = 0 To Item.Workbook.Worksheets.Count - 1
          If Resolve(Item.Workbook.Worksheets(i).TransferFileName, Value.ToString, Me.Operator) Then Return True
        Next
        Return False
      Case FilterExpressionFilterStyleValue.DateDue
        ' Value must hold something CDate accepts; the date styles below share this requirement.
        Return Resolve(Item.File.DateDue, CDate(Value), Me.Operator)
      Case FilterExpressionFilterStyleValue.DispatchPath
        Return Resolve(Item.File.DispatchPath, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.FileComments
        Return Resolve(Item.File.Comments, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.FileDateDispatched
        Return Resolve(Item.File.DateDispatched, CDate(Value), Me.Operator)
      Case FilterExpressionFilterStyleValue.FileDateReceived
        Return Resolve(Item.File.DateReceived, CDate(Value), Me.Operator)
      Case FilterExpressionFilterStyleValue.FileDateValidated
        Return Resolve(Item.File.DateValidated, CDate(Value), Me.Operator)
      Case FilterExpressionFilterStyleValue.FileDateTransferred
        Return Resolve(Item.File.DateTransferred, CDate(Value), Me.Operator)
      Case FilterExpressionFilterStyleValue.FileStatus
        Return EvaluateHelperFileStatus(Item.File.FileStatusGuid)
      Case FilterExpressionFilterStyleValue.FileProcessingStatus
        ' Compares against FilterValueProcessingStatus as text, so Value must be written the way
        ' that property renders it.
        Return Resolve(Item.File.FilterValueProcessingStatus, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.GroupIsAdjustment
        Return EvaluateHelperGroup(Item.File.BudgetGroupGuid)
      Case FilterExpressionFilterStyleValue.Name
        Return Resolve(Item.File.Name, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ProfileName, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName1, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName2, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName3, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue1, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue2, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue3, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue4, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue5
        Return EvaluateHelperProfile(Item.File.ProfileGuid)
      Case FilterExpressionFilterStyleValue.SecurityUserName
        ' SecurityUserName never excludes an item here; that style is handled by
        ' ApplyGlobalFilterProperties instead.
        Return True
      Case FilterExpressionFilterStyleValue.Type
        ' The Type style compares a one-letter code per item kind: W for workbooks, S for stored
        ' files, G for groups and B for budgets. For example, Value "W" with Equals passes only
        ' workbook files.
        Return Resolve("W", Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.UserDefinedField
        Return EvaluateHelperUdf(New SytarelBudgetObject(Item))

      Case Else
        oAgora.Debug.Warning("Unhandled Filter Style", Style.Value.ToString)
        Return False

    End Select

  End Function

  ''' <summary>
  ''' For stored files, only the budget, group, name, type and security-user styles give a
  ''' data-based or fixed True result; each other listed style returns False, so a stored file never
  ''' passes a contact, date, path, status, profile or UDF condition.
  ''' </summary>
  Public Function EvaluateFileStoredFile(ByVal Item As VbmBudgetFileItemHelperStoredFile) As Boolean

    Select Case Style.Value

      Case FilterExpressionFilterStyleValue.BudgetVersion, FilterExpressionFilterStyleValue.BudgetIsAudit
        Return EvaluateHelperBudget(New SytarelBudgetObject(Item))
      Case FilterExpressionFilterStyleValue.ContactName, FilterExpressionFilterStyleValue.ContactEmail, FilterExpressionFilterStyleValue.ContactDescription, FilterExpressionFilterStyleValue.ContactTelephone, FilterExpressionFilterStyleValue.ContactFacsimile
        Return False
      Case FilterExpressionFilterStyleValue.DataSendFileName, FilterExpressionFilterStyleValue.WorksheetTransferFileName
        Return False
      Case FilterExpressionFilterStyleValue.DateDue
        Return False
      Case FilterExpressionFilterStyleValue.DispatchPath
        Return False
      Case FilterExpressionFilterStyleValue.FileComments
        Return False
      Case FilterExpressionFilterStyleValue.FileDateDispatched
        Return False
      Case FilterExpressionFilterStyleValue.FileDateReceived
        Return False
      Case FilterExpressionFilterStyleValue.FileDateValidated
        Return False
      Case FilterExpressionFilterStyleValue.FileDateTransferred
        Return False
      Case FilterExpressionFilterStyleValue.FileStatus
        Return False
      Case FilterExpressionFilterStyleValue.FileProcessingStatus
        Return False
      Case FilterExpressionFilterStyleValue.GroupIsAdjustment
        Return EvaluateHelperGroup(Item.File.BudgetGroupGuid)
      Case FilterExpressionFilterStyleValue.Name
        Return Resolve(Item.File.Name, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ProfileName, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName1, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName2, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName3, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue1, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue2, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue3, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue4, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue5
        Return False
      Case FilterExpressionFilterStyleValue.SecurityUserName
        Return True
      Case FilterExpressionFilterStyleValue.Type
        ' Uses the stored-file code S in the same Type scheme as the other evaluators.
        Return Resolve("S", Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.UserDefinedField
        Return False

      Case Else
        oAgora.Debug.Warning("Unhandled Filter Style", Style.Value.ToString)
        Return False

    End Select

  End Function

  ''' <summary>
  ''' Groups answer from their own contact, profile, dispatch path, name and adjustment flag;
  ''' file-only styles return False.
  ''' </summary>
  Public Function EvaluateGroup(ByVal Item As VbmBudgetGroupItem) As Boolean

    Select Case Style.Value

      Case FilterExpressionFilterStyleValue.BudgetVersion, FilterExpressionFilterStyleValue.BudgetIsAudit
        Return EvaluateHelperBudget(New SytarelBudgetObject(Item))
      Case FilterExpressionFilterStyleValue.ContactName, FilterExpressionFilterStyleValue.ContactEmail, FilterExpressionFilterStyleValue.ContactDescription, FilterExpressionFilterStyleValue.ContactTelephone, FilterExpressionFilterStyleValue.ContactFacsimile
        Return EvaluateHelperContact(Item.ContactGuid)
      Case FilterExpressionFilterStyleValue.DataSendFileName, FilterExpressionFilterStyleValue.WorksheetTransferFileName
        Return False
      Case FilterExpressionFilterStyleValue.DateDue
        ' Nothing converts to False in a Boolean function, so a DateDue condition never passes for
        ' a group.
        Return Nothing
      Case FilterExpressionFilterStyleValue.DispatchPath
        Return Resolve(Item.DispatchPath, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.FileComments
        Return False
      Case FilterExpressionFilterStyleValue.FileDateDispatched
        Return False
      Case FilterExpressionFilterStyleValue.FileDateReceived
        Return False
      Case FilterExpressionFilterStyleValue.FileDateValidated
        Return False
      Case FilterExpressionFilterStyleValue.FileDateTransferred
        Return False
      Case FilterExpressionFilterStyleValue.FileStatus
        Return False
      Case FilterExpressionFilterStyleValue.FileProcessingStatus
        Return False
      Case FilterExpressionFilterStyleValue.GroupIsAdjustment
        ' Groups read the adjustment flag directly from the item, while files go through
        ' EvaluateHelperGroup to reach their owning group.
        Return Resolve(Item.IsAdjustmentGroup, CBool(Value), Me.Operator)
      Case FilterExpressionFilterStyleValue.Name
        Return Resolve(Item.Name, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ProfileName, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName1, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName2, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName3, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue1, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue2, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue3, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue4, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue5
        Return EvaluateHelperProfile(Item.ProfileGuid)
      Case FilterExpressionFilterStyleValue.SecurityUserName
        Return True
      Case FilterExpressionFilterStyleValue.Type
        Return Resolve("G", Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.UserDefinedField
        Return EvaluateHelperUdf(New SytarelBudgetObject(Item))

      Case Else
        oAgora.Debug.Warning("Unhandled Filter Style", Style.Value.ToString)
        Return False
    End Select

  End Function

  ''' <summary>
  ''' Budgets test version and audit flag on the item itself rather than through
  ''' EvaluateHelperBudget; file-only styles and GroupIsAdjustment return False.
  ''' </summary>
  Public Function EvaluateBudget(ByVal Item As VbmBudgetItem) As Boolean

    Select Case Style.Value

      Case FilterExpressionFilterStyleValue.BudgetVersion
        ' Version is compared as text, so with GreaterThan the string "10" is less than "9",
        ' because the character 1 sorts before 9.
        Return Resolve(Item.Version.ToString, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.BudgetIsAudit
        Return Resolve(Item.IsAudit, CBool(Value), Me.Operator)
      Case FilterExpressionFilterStyleValue.ContactName, FilterExpressionFilterStyleValue.ContactEmail, FilterExpressionFilterStyleValue.ContactDescription, FilterExpressionFilterStyleValue.ContactTelephone, FilterExpressionFilterStyleValue.ContactFacsimile
        Return EvaluateHelperContact(Item.ContactGuid)
      Case FilterExpressionFilterStyleValue.DataSendFileName, FilterExpressionFilterStyleValue.WorksheetTransferFileName
        Return False
      Case FilterExpressionFilterStyleValue.DateDue
        Return Resolve(Item.DateDue, CDate(Value), Me.Operator)
      Case FilterExpressionFilterStyleValue.DispatchPath
        Return Resolve(Item.DispatchPath, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.FileComments
        Return False
      Case FilterExpressionFilterStyleValue.FileDateDispatched
        Return False
      Case FilterExpressionFilterStyleValue.FileDateReceived
        Return False
      Case FilterExpressionFilterStyleValue.FileDateValidated
        Return False
      Case FilterExpressionFilterStyleValue.FileDateTransferred
        Return False
      Case FilterExpressionFilterStyleValue.FileStatus
        Return False
      Case FilterExpressionFilterStyleValue.FileProcessingStatus
        Return False
      Case FilterExpressionFilterStyleValue.GroupIsAdjustment
        Return False
      Case FilterExpressionFilterStyleValue.Name
        Return Resolve(Item.Name, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ProfileName, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName1, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName2, _
              FilterExpressionFilterStyleValue.ProfileSuperfieldName3, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue1, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue2, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue3, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue4, _
              FilterExpressionFilterStyleValue.ProfileFentenoValue5
        Return EvaluateHelperProfile(Item.ProfileGuid)
      Case FilterExpressionFilterStyleValue.SecurityUserName
        Return True
      Case FilterExpressionFilterStyleValue.Type
        Return Resolve("B", Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.UserDefinedField
        Return EvaluateHelperUdf(New SytarelBudgetObject(Item))

      Case Else
        oAgora.Debug.Warning("Unhandled Filter Style", Style.Value.ToString)
        Return False
    End Select

  End Function

#Region " Filter Evaluate Helper Functions "

  ''' <summary>
  ''' Loads the profile by Guid and returns False when it is absent; superfield names 1 to 3 read
  ''' SuperFieldValue(0) to (2), and the Fenteno values read the extension detail.
  ''' </summary>
  Private Function EvaluateHelperProfile(ByVal ProfileGuid As String) As Boolean

    Dim p As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(ProfileGuid)
    If p Is Nothing Then Return False
    Dim e As SytarelExtensionModuleProfileDetail

    Select Case Style.Value

      Case FilterExpressionFilterStyleValue.ProfileName
        Return Resolve(p.Name, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ProfileSuperfieldName1
        Return Resolve(p.SuperFieldValue(0), Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ProfileSuperfieldName2
        Return Resolve(p.SuperFieldValue(1), Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ProfileSuperfieldName3
        Return Resolve(p.SuperFieldValue(2), Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ProfileFentenoValue1, _
           FilterExpressionFilterStyleValue.ProfileFentenoValue2, _
           FilterExpressionFilterStyleValue.ProfileFentenoValue3, _
           FilterExpressionFilterStyleValue.ProfileFentenoValue4, _
           FilterExpressionFilterStyleValue.ProfileFentenoValue5

        ' The Fenteno values live in the profile's extension detail for the connection's
        ' FentenoProductCode. Values 1 to 5 map to items 0 to 4, and a missing detail gives False.
        e = Connection.Database.TableHandlers.ProfileExtend.GetDetail(p.Guid, Connection.FentenoProductCode)
        ' A profile with no extension detail for this connection's product code fails every
        ' Fenteno condition.
        If e Is Nothing Then Return False
        Select Case Style.Value
          Case FilterExpressionFilterStyleValue.ProfileFentenoValue1
            Return Resolve(e.Item(0).Value, Value.ToString, Me.Operator)
          Case FilterExpressionFilterStyleValue.ProfileFentenoValue2
            Return Resolve(e.Item(1).Value, Value.ToString, Me.Operator)
          Case FilterExpressionFilterStyleValue.ProfileFentenoValue3
            Return Resolve(e.Item(2).Value, Value.ToString, Me.Operator)
          Case FilterExpressionFilterStyleValue.ProfileFentenoValue4
            Return Resolve(e.Item(3).Value, Value.ToString, Me.Operator)
          Case FilterExpressionFilterStyleValue.ProfileFentenoValue5
            Return Resolve(e.Item(4).Value, Value.ToString, Me.Operator)
          Case Else
            oAgora.Debug.Warning("Unhandled Filter Style (Superfield)", Style.Value.ToString)
            Return False
        End Select

      Case Else
        oAgora.Debug.Warning("Unhandled Filter Style (Profile)", Style.Value.ToString)
        Return False

    End Select

  End Function

  ''' <summary>
  ''' Loads the contact by Guid and returns False when none is found, then compares the one contact
  ''' field that the style names.
  ''' </summary>
  Private Function EvaluateHelperContact(ByVal ContactGuid As String) As Boolean

    Dim c As VbmContact = Connection.Database.TableHandlers.Contact.FindByGuid(ContactGuid)
    If c Is Nothing Then Return False

    Select Case Style.Value

      Case FilterExpressionFilterStyleValue.ContactName
        Return Resolve(c.Name, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ContactEmail
        Return Resolve(c.Email, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ContactDescription
        Return Resolve(c.Description, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ContactTelephone
        Return Resolve(c.Telephone, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.ContactFacsimile
        Return Resolve(c.Facsimile, Value.ToString, Me.Operator)
      Case Else
        oAgora.Debug.Warning("Unhandled Filter Style (Contact)", Style.Value.ToString)
        Return False
    End Select

  End Function

  ''' <summary>
  ''' Looks through all UDF values stored for the object and tests the first whose field name equals
  ''' Style.AdditionalValue; the loop returns at that first match even when it fails, so later
  ''' entries are never tested.
  ''' </summary>
  Private Function EvaluateHelperUdf(ByVal o As SytarelBudgetObject) As Boolean

    Dim l As List(Of VbmUserDefinedFieldBudgetItemValue)
    Dim i As Integer

    l = Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.FindListByObject(o)
    For i = 0 To l.Count - 1

      If Connection.Database.TableHandlers.UserDefinedFields.FindByGuid(l(i).UdfGuid).UdfName = Style.AdditionalValue Then

        Return Resolve(l(i).UdfValue, Value.ToString, Me.Operator)

      End If
    Next
    ' No UDF value with the requested name means the condition fails.
    Return False

  End Function

  ''' <summary>Evaluate a filter on a File Status Code.</summary>
  ''' <param name="FileStatusGuid">The Guid of the file status code to
  ''' check the filter against</param>
  Private Function EvaluateHelperFileStatus(ByVal FileStatusGuid As String) As Boolean

    ' A missing status fails the filter; otherwise FilterCode is compared as text against Value.
    Dim s As VbmStatusCodeItem = Connection.Database.TableHandlers.FileStatus.FindByGuid(FileStatusGuid)
    If s Is Nothing Then
      Return False
    Else
      Return Resolve(s.FilterCode, Value.ToString, Me.Operator)
    End If

  End Function

  ''' <summary>
  ''' Lets workbook, stored file and group items be filtered on the budget they belong to;
  ''' Item.Budget resolves it through this connection, and a missing budget fails.
  ''' </summary>
  Private Function EvaluateHelperBudget(ByVal Item As SytarelBudgetObject) As Boolean

    Dim b As VbmBudgetItem = Item.Budget(Connection)

    If b Is Nothing Then Return False

    Select Case Style.Value

      Case FilterExpressionFilterStyleValue.BudgetVersion
        Return Resolve(b.Version.ToString, Value.ToString, Me.Operator)
      Case FilterExpressionFilterStyleValue.BudgetIsAudit
        Return Resolve(b.IsAudit, CBool(Value), Me.Operator)
      Case Else
        oAgora.Debug.Warning("Unhandled Filter Style (Budget)", Style.Value.ToString)
        Return False
    End Select

  End Function

  ''' <summary>
  ''' Lets a file be filtered on its group's adjustment flag; a group that cannot be found fails the
  ''' condition.
  ''' </summary>
  Private Function EvaluateHelperGroup(ByVal GroupGuid As String) As Boolean

    Dim g As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(GroupGuid)
    If g Is Nothing Then Return False

    Select Case Style.Value

      Case FilterExpressionFilterStyleValue.GroupIsAdjustment
        Return Resolve(g.IsAdjustmentGroup, CBool(Value), Me.Operator)
      Case Else
        oAgora.Debug.Warning("Unhandled Filter Style (Group)", Style.Value.ToString)
        Return False
    End Select

  End Function

#End Region

  ''' <summary>
  ''' Boolean comparison supports only Equals and NotEqualTo; ordering operators are logged and
  ''' fail.
  ''' </summary>
  Private Function Resolve(ByVal a As Boolean, ByVal b As Boolean, ByVal o As FilterExpressionFilterOperator) As Boolean

    Select Case o.Value
      Case FilterExpressionFilterOperatorValue.Equals
        Return a = b
      Case FilterExpressionFilterOperatorValue.NotEqualTo
        Return a <> b
      Case Else
        oAgora.Debug.Warning("Unhandled Filter Operator", o.Value.ToString)
        Return False
    End Select

  End Function

  ''' <summary>
  ''' Compares two dates by the chosen operator; every operator except OnDate includes the time of
  ''' day.
  ''' </summary>
  Private Function Resolve(ByVal a As Date, ByVal b As Date, ByVal o As FilterExpressionFilterOperator) As Boolean

    Select Case o.Value
      Case FilterExpressionFilterOperatorValue.Equals
        Return a = b
      Case FilterExpressionFilterOperatorValue.NotEqualTo
        Return a <> b
      Case FilterExpressionFilterOperatorValue.GreaterThan
        Return a > b
      Case FilterExpressionFilterOperatorValue.LessThan
        Return a < b
      Case FilterExpressionFilterOperatorValue.GreaterThanOrEqual
        Return a >= b
      Case FilterExpressionFilterOperatorValue.LessThanOrEqual
        Return a <= b
      Case FilterExpressionFilterOperatorValue.OnDate
        ' OnDate ignores time, so 10:00 and 23:59 on the same day count as a match.
        Return (a.Year = b.Year And a.Month = b.Month And a.Day = b.Day)
      Case Else
        oAgora.Debug.Warning("Unhandled Filter Operator", o.Value.ToString)
        Return False
    End Select

  End Function

  ''' <summary>
  ''' Compares strings with VB operators, so Equals and the ordering tests follow the project's
  ''' Option Compare setting, while Contains uses String.IndexOf.
  ''' </summary>
  Private Function Resolve(ByVal a As String, ByVal b As String, ByVal o As FilterExpressionFilterOperator) As Boolean

    Select Case o.Value
      Case FilterExpressionFilterOperatorValue.Equals
        Return a = b
      Case FilterExpressionFilterOperatorValue.NotEqualTo
        Return a <> b
      Case FilterExpressionFilterOperatorValue.GreaterThan
        Return a > b
      Case FilterExpressionFilterOperatorValue.LessThan
        Return a < b
      Case FilterExpressionFilterOperatorValue.Contains
        ' IndexOf returns -1 when b does not occur, and an empty b is found at position 0, so an
        ' empty Value makes Contains pass for any string.
        Return a.IndexOf(b) <> -1
      Case FilterExpressionFilterOperatorValue.GreaterThanOrEqual
        Return a >= b
      Case FilterExpressionFilterOperatorValue.LessThanOrEqual
        Return a <= b
      Case FilterExpressionFilterOperatorValue.Like
        ' VB Like treats * as any run of characters, ? as one character, # as one digit and [..]
        ' as a character set, so "Bud*" matches "Budget".
        Return a Like b
      Case Else
        oAgora.Debug.Warning("Unhandled Filter Operator", o.Value.ToString)
        Return False
    End Select

  End Function

  ''' <summary>
  ''' Builds a new logical node for the same connection with a copy of Parent as its right operand;
  ''' the left operand stays as InitialiseExpressions set it.
  ''' </summary>
  Public Function InsertLeft(ByVal Parent As FilterExpression) As FilterExpression

    '  Start at bottom of the tree and build up

    Dim o As New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Logical)
    o.ExpressionLogical.InitialiseExpressions()
    o.ExpressionLogical.ExpressionRight = Parent.Clone
    Return o

  End Function

  ''' <summary>
  ''' Mirror of InsertLeft: the copy of Parent becomes the left operand and the right one is left as
  ''' InitialiseExpressions set it.
  ''' </summary>
  Public Function InsertRight(ByVal Parent As FilterExpression) As FilterExpression

    '  Start at bottom of the tree and build up

    Dim o As New FilterExpression(_ConnectionIndex, FilterExpressionStyleValue.Logical)
    o.ExpressionLogical.InitialiseExpressions()
    o.ExpressionLogical.ExpressionLeft = Parent.Clone
    Return o

  End Function

#Region " Persistence "

  ''' <summary>
  ''' Writes one Filter element whose children come in a fixed order (Style, StyleAdditional,
  ''' Operator, Value, IsPromptUser); Restore reads them back by position, so both methods must keep
  ''' the same order.
  ''' </summary>
  Public Sub Persist(ByVal Writer As System.Xml.XmlTextWriter)

    Writer.WriteStartElement("Filter")
    ' Style and Operator are stored as their integer enum values, so the numbering of those enums
    ' must stay stable for saved filters to reload.
    Writer.WriteElementString("Style", CInt(Style.Value).ToString)
    Writer.WriteElementString("StyleAdditional", Style.AdditionalValue)
    Writer.WriteElementString("Operator", CInt(Me.Operator.Value).ToString)

    Select Case Style.DataType
      Case FilterExpressionFilterStyleDataType.Boolean
        Dim b As Boolean
        ' A Value that CBool cannot convert is written as False, the Boolean default.
        Try : b = CBool(Value) : Catch ex As Exception : End Try
        Writer.WriteElementString("Value", b.ToString)
      Case FilterExpressionFilterStyleDataType.DateTime
        ' The fixed digit format is the one Restore parses with ParseExact, so any change must be
        ' made in both places.
        Writer.WriteElementString("Value", CDate(Value).ToString("yyyyMMddHHmmss"))
      Case FilterExpressionFilterStyleDataType.String
        ' A data type outside these three writes no Value element; Restore likewise reads none for
        ' it, which keeps the element order aligned.
        Writer.WriteElementString("Value", Value.ToString)
    End Select

    Writer.WriteElementString("IsPromptUser", IsPromptUser.ToString)
    Writer.WriteEndElement()

  End Sub

  ''' <summary>
  ''' Moves forward to the first Filter element, reads its children in the order Persist wrote them,
  ''' and stops after that one element; BackupVersion 1 data lacks StyleAdditional and IsPromptUser.
  ''' </summary>
  Public Sub Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer)

    Do While Reader.Read()
      Select Case Reader.NodeType
        Case System.Xml.XmlNodeType.Element
          Select Case Reader.Name
            Case "Filter"
              ' Steps past the Filter start tag so that ReadElementString lands on the Style
              ' child.
              Reader.Read()
              Style.Value = CType(Reader.ReadElementString("Style"), FilterExpressionFilterStyleValue)

              ' Account for pre-release data
              If Style.Value = FilterExpressionFilterStyleValue.DataSendFileName Then Style.Value = FilterExpressionFilterStyleValue.WorksheetTransferFileName

              If BackupVersion > 1 Then
                Style.AdditionalValue = Reader.ReadElementString("StyleAdditional")
              End If
              Me.Operator.Value = CType(Reader.ReadElementString("Operator"), FilterExpressionFilterOperatorValue)
              ' The Value read must follow the restored Style's data type, which is why Style is
              ' set before this point.
              Select Case Style.DataType
                Case FilterExpressionFilterStyleDataType.Boolean
                  Value = CBool(Reader.ReadElementString("Value"))
                Case FilterExpressionFilterStyleDataType.DateTime
                  Value = Date.ParseExact(Reader.ReadElementString("Value"), "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture)
                Case FilterExpressionFilterStyleDataType.String
                  Value = Reader.ReadElementString("Value")
              End Select
              If BackupVersion > 1 Then
                IsPromptUser = CBool(Reader.ReadElementString("IsPromptUser"))
              End If
              ' Consumes the closing Filter tag so the reader is left after this filter for the
              ' caller.
              Reader.ReadEndElement()
              ' Leaving the loop after one filter stops the reader from reading past this element
              ' into sibling data.
              Exit Do
          End Select
      End Select
    Loop

  End Sub

#End Region

  ''' <summary>
  ''' For SecurityUserName, looks up the user named by Value and keeps it in LastVbmUser; the lookup
  ''' uses the SiteId of a newly created VbmUser, whatever that type sets by default.
  ''' </summary>
  Public Sub ApplyGlobalFilterProperties()

    Select Case Style.Value
      Case FilterExpressionFilterStyleValue.SecurityUserName
        Dim u As VbmUser = New VbmUser
        u.UserName = CStr(Value)
        LastVbmUser = Connection.Database.TableHandlers.User.FindByNameAndSiteId(u.UserName, u.SiteId)
    End Select

  End Sub

  ''' <summary>
  ''' Returns False only when the user cancels the prompt, leaving Value unchanged; a filter that
  ''' does not prompt, or an accepted prompt, returns True.
  ''' </summary>
  Public Function PromptForValues() As Boolean

    If IsPromptUser Then
      Using f As FilterPrompt = New FilterPrompt(Me.Connection.ConnectionIndex, Me)
        f.ShowDialog()
        If f.IsOkClicked Then
          ' The dialog's result replaces Value, so the prompt is expected to give a value of the
          ' style's data type.
          Value = f.Result
          Return True
        Else
          Return False
        End If
      End Using
    Else
      Return True
    End If

  End Function

  Public Function IsAllowed() As Boolean

    ' Whether this filter may be used is left wholly to the style, judged against the current
    ' connection.
    Return Style.IsAllowed(Connection)

  End Function

End Class
