' Describes which field of a budget item a filter condition looks at, and derives three things
' from it: the kind of data compared, a translated label for the UI, and whether the field may be
' offered for a given connection. DataType depends only on the stored value, while DisplayText and
' IsAllowed also read the connection's super-field list and, for the Fenteno values, the active
' profile detail reached through Connection.GEM. Some labels index into those lists by position
' without bounds checks, so IsAllowed is the gate a caller should consult before asking for
' DisplayText. AdditionalValue carries extra text that only the user-defined-field style uses.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports System.Runtime.CompilerServices


Public Structure FilterExpressionFilterStyle
    Private _Value As FilterExpressionFilterStyleValue
    ''' <summary>
    ''' Free text set by the caller; only the UserDefinedField style reads it, appending it after
    ''' its label in DisplayText.
    ''' </summary>
    Private _AdditionalValue As String
    Public Property AdditionalValue() As String
        Get
            AdditionalValue = _AdditionalValue
        End Get
        Set(ByVal NewValue As String)
            _AdditionalValue = NewValue
        End Set
    End Property

    Public Property Value() As FilterExpressionFilterStyleValue
        Get
            Value = _Value
        End Get
        Set(ByVal NewValue As FilterExpressionFilterStyleValue)
            _Value = NewValue
        End Set
    End Property

    ''' <summary>
    ''' Tells the comparison logic how to treat the field: the five date styles are DateTime,
    ''' BudgetIsAudit and GroupIsAdjustment are Boolean, and every other style, including ones added
    ''' later without a case here, falls back to String.
    ''' </summary>
    Public ReadOnly Property DataType() As FilterExpressionFilterStyleDataType
        Get
            Select Case _Value
                Case FilterExpressionFilterStyleValue.DateDue, FilterExpressionFilterStyleValue.FileDateDispatched, FilterExpressionFilterStyleValue.FileDateReceived, FilterExpressionFilterStyleValue.FileDateTransferred, FilterExpressionFilterStyleValue.FileDateValidated
                    Return FilterExpressionFilterStyleDataType.DateTime
                Case FilterExpressionFilterStyleValue.BudgetIsAudit, FilterExpressionFilterStyleValue.GroupIsAdjustment
                    Return FilterExpressionFilterStyleDataType.Boolean
                Case Else
                    Return FilterExpressionFilterStyleDataType.String
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Builds the label shown for this field, usually a translated category and a translated field
    ''' name joined by " - ", for example the profile text followed by the name text for
    ''' ProfileName.
    ''' </summary>
    Public Function DisplayText(ByVal Connection As TreeItemConnection) As String
        Dim Profile As SytarelExtensionModuleProfileDetail

        Select Case _Value
            Case FilterExpressionFilterStyleValue.Name
                Return SytarelMain.oAgora.Translate("@NAME")

            Case FilterExpressionFilterStyleValue.Type
                Return SytarelMain.oAgora.Translate("@BUDGET_ITEMTYP")

            Case FilterExpressionFilterStyleValue.DataSendFileName
                Return SytarelMain.oAgora.Translate("@TRANSFER_NAME")

            Case FilterExpressionFilterStyleValue.DispatchPath
                Return SytarelMain.oAgora.Translate("@DISPATCH_FP")

            Case FilterExpressionFilterStyleValue.DateDue
                Return SytarelMain.oAgora.Translate("@DUE_DATE")

            Case FilterExpressionFilterStyleValue.ProfileName
                Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & SytarelMain.oAgora.Translate("@NAME")

            ' The three superfield styles map to positions 0, 1 and 2 of
            ' Connection.DtoSuperField.Item and read them without a length check, so the matching
            ' IsAllowed test must have passed first.
            Case FilterExpressionFilterStyleValue.ProfileSuperfieldName1
                Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & Connection.DtoSuperField.Item(0).Description

            Case FilterExpressionFilterStyleValue.ProfileSuperfieldName2
                Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & Connection.DtoSuperField.Item(1).Description

            Case FilterExpressionFilterStyleValue.ProfileSuperfieldName3
                Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & Connection.DtoSuperField.Item(2).Description

            Case FilterExpressionFilterStyleValue.ProfileFentenoValue1, FilterExpressionFilterStyleValue.ProfileFentenoValue2, FilterExpressionFilterStyleValue.ProfileFentenoValue3, FilterExpressionFilterStyleValue.ProfileFentenoValue4, FilterExpressionFilterStyleValue.ProfileFentenoValue5
                ' The profile detail is fetched first, and ConnectionPrimarySet is called on both
                ' branches below, whether or not a profile was found.
                Profile = Connection.GEM.Active.ProfileDetailGet
                SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
                ' With no active profile there are no item names, so a generic numbered label is
                ' used instead. For example, ProfileFentenoValue3 passes "3" to the @ADD_ITEM#
                ' text.
                If Profile Is Nothing Then
                    Select Case _Value
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue1 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & SytarelMain.oAgora.Translate("@ADD_ITEM#", "1")
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue2 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & SytarelMain.oAgora.Translate("@ADD_ITEM#", "2")
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue3 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & SytarelMain.oAgora.Translate("@ADD_ITEM#", "3")
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue4 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & SytarelMain.oAgora.Translate("@ADD_ITEM#", "4")
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue5 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & SytarelMain.oAgora.Translate("@ADD_ITEM#", "5")
                    End Select
                Else
                    ' With an active profile, each Fenteno value maps to a position in the
                    ' profile's item list, so ProfileFentenoValue1 uses Item(0).Name and
                    ' ProfileFentenoValue5 uses Item(4).Name; IsAllowed checks that the list is
                    ' long enough.
                    Select Case _Value
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue1 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & Profile.Item(0).Name
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue2 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & Profile.Item(1).Name
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue3 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & Profile.Item(2).Name
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue4 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & Profile.Item(3).Name
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue5 : Return SytarelMain.oAgora.Translate("@PROFILE") & " - " & Profile.Item(4).Name
                    End Select
                End If
                Return ""
            Case FilterExpressionFilterStyleValue.ContactName
                Return SytarelMain.oAgora.Translate("@CONTACT") & " - " & SytarelMain.oAgora.Translate("@NAME")

            Case FilterExpressionFilterStyleValue.ContactEmail
                Return SytarelMain.oAgora.Translate("@CONTACT") & " - " & SytarelMain.oAgora.Translate("@EMAIL")

            Case FilterExpressionFilterStyleValue.ContactDescription
                Return SytarelMain.oAgora.Translate("@CONTACT") & " - " & SytarelMain.oAgora.Translate("@DESCRIPTION")

            Case FilterExpressionFilterStyleValue.ContactTelephone
                Return SytarelMain.oAgora.Translate("@CONTACT") & " - " & SytarelMain.oAgora.Translate("@TELEPHONE")

            Case FilterExpressionFilterStyleValue.ContactFacsimile
                Return SytarelMain.oAgora.Translate("@CONTACT") & " - " & SytarelMain.oAgora.Translate("@FACSIMILE")

            Case FilterExpressionFilterStyleValue.BudgetVersion
                Return SytarelMain.oAgora.Translate("@BGT_BUDGET") & " - " & SytarelMain.oAgora.Translate("@VERSION")

            Case FilterExpressionFilterStyleValue.BudgetIsAudit
                Return SytarelMain.oAgora.Translate("@BGT_BUDGET") & " - " & SytarelMain.oAgora.Translate("@BGT_AUDITING")

            Case FilterExpressionFilterStyleValue.GroupIsAdjustment
                Return SytarelMain.oAgora.Translate("@BGT_CCENTRE") & " - " & SytarelMain.oAgora.Translate("@BGT_GRP_ADJ")

            Case FilterExpressionFilterStyleValue.FileStatus
                Return SytarelMain.oAgora.Translate("@WORKBOOK") & " - " & SytarelMain.oAgora.Translate("@BGT_STATUS")
            Case FilterExpressionFilterStyleValue.FileComments
                Return SytarelMain.oAgora.Translate("@WORKBOOK") & " - " & SytarelMain.oAgora.Translate("@COMMENTS")
            Case FilterExpressionFilterStyleValue.FileDateDispatched
                Return SytarelMain.oAgora.Translate("@WORKBOOK") & " - " & SytarelMain.oAgora.Translate("@DISPATCH_DATE")
            Case FilterExpressionFilterStyleValue.FileDateReceived
                Return SytarelMain.oAgora.Translate("@WORKBOOK") & " - " & SytarelMain.oAgora.Translate("@BGT_DATERECD")
            Case FilterExpressionFilterStyleValue.FileDateValidated
                Return SytarelMain.oAgora.Translate("@WORKBOOK") & " - " & SytarelMain.oAgora.Translate("@BGT_LASTVALID")
            Case FilterExpressionFilterStyleValue.FileDateTransferred
                Return SytarelMain.oAgora.Translate("@WORKBOOK") & " - " & SytarelMain.oAgora.Translate("@BGT_LASTTFER")
            Case FilterExpressionFilterStyleValue.FileProcessingStatus
                Return SytarelMain.oAgora.Translate("@WORKBOOK") & " - " & SytarelMain.oAgora.Translate("@PROC_STATUS")

            Case FilterExpressionFilterStyleValue.WorksheetTransferFileName
                Return SytarelMain.oAgora.Translate("@WORKSHEET") & " - " & SytarelMain.oAgora.Translate("@TRANSFER_NAME")

            Case FilterExpressionFilterStyleValue.SecurityUserName
                Return SytarelMain.oAgora.Translate("@SECURITY") & " - " & SytarelMain.oAgora.Translate("@USER_NAME")

            ' The label comes from a translated prefix followed by whatever text the caller put in
            ' AdditionalValue; an unset AdditionalValue leaves only the prefix and separator.
            Case FilterExpressionFilterStyleValue.UserDefinedField
                Return SytarelMain.oAgora.Translate("@BGT_UDF& &-") & " - " & _AdditionalValue

            ' Styles without a case here get an empty label rather than an exception.
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Declared as the default property, so a caller can write Style(Connection) to ask whether
    ''' this field may be offered for that connection.
    ''' </summary>
    Default Public ReadOnly Property IsAllowed(ByVal Connection As TreeItemConnection) As Boolean
        Get
            Dim Profile As SytarelExtensionModuleProfileDetail

            Select Case _Value
                ' Each superfield style needs at least as many superfield entries as its number;
                ' with one entry, ProfileSuperfieldName1 is allowed and ProfileSuperfieldName2
                ' returns False.
                Case FilterExpressionFilterStyleValue.ProfileSuperfieldName1
                    Return (Connection.DtoSuperField.Item.Length >= 1)
                Case FilterExpressionFilterStyleValue.ProfileSuperfieldName2
                    Return (Connection.DtoSuperField.Item.Length >= 2)
                Case FilterExpressionFilterStyleValue.ProfileSuperfieldName3
                    Return (Connection.DtoSuperField.Item.Length >= 3)
                Case FilterExpressionFilterStyleValue.ProfileFentenoValue1, FilterExpressionFilterStyleValue.ProfileFentenoValue2, FilterExpressionFilterStyleValue.ProfileFentenoValue3, FilterExpressionFilterStyleValue.ProfileFentenoValue4, FilterExpressionFilterStyleValue.ProfileFentenoValue5
                    Profile = Connection.GEM.Active.ProfileDetailGet
                    ' Without an active profile none of the five Fenteno fields can be offered,
                    ' matching the generic labels DisplayText falls back to.
                    If Profile Is Nothing Then Return False
                    Select Case _Value
                        ' The item count must reach the field's number, so a profile with three
                        ' items allows values 1 to 3 and refuses 4 and 5.
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue1 : Return (Profile.Item.Count >= 1)
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue2 : Return (Profile.Item.Count >= 2)
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue3 : Return (Profile.Item.Count >= 3)
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue4 : Return (Profile.Item.Count >= 4)
                        Case FilterExpressionFilterStyleValue.ProfileFentenoValue5 : Return (Profile.Item.Count >= 5)
                    End Select

                    'Security Profile
                Case FilterExpressionFilterStyleValue.SecurityUserName
                    ' Only a user whose profile grants the generic super-user profile may filter
                    ' on user names.
                    Return SytarelMain.oAgora.User.ProfileGrantsAccessTo(SytarelMain.User.UserName, Agora.Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER)
                    'Data send profile
                Case FilterExpressionFilterStyleValue.DataSendFileName
                    ' This style is never offered, whatever the connection.
                    Return False
                Case Else
                    ' Every style without a rule above is allowed.
                    Return True
            End Select
        End Get
    End Property

End Structure
