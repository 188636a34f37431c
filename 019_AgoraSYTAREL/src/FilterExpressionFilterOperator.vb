''' <summary>
''' Wraps a comparison operator value and turns it into a user-facing label by looking up a
''' translation key through SytarelMain.oAgora for each known operator, so the UI shows localised
''' text rather than the enum name. The structure holds no other state, and the Value setter stores
''' whatever enum value it is given without checking it.
''' </summary>
Public Structure FilterExpressionFilterOperator
    Private _Value As FilterExpressionFilterOperatorValue
    Public Property Value() As FilterExpressionFilterOperatorValue
        Get
            Value = _Value
        End Get
        Set(ByVal NewValue As FilterExpressionFilterOperatorValue)
            _Value = NewValue
        End Set
    End Property

    Public Function DisplayText() As String
        Select Case _Value
            Case FilterExpressionFilterOperatorValue.Equals
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPEQ")
            Case FilterExpressionFilterOperatorValue.NotEqualTo
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPNE")
            Case FilterExpressionFilterOperatorValue.GreaterThan
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPG")
            Case FilterExpressionFilterOperatorValue.LessThan
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPL")
            Case FilterExpressionFilterOperatorValue.Contains
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPCONTAINS")
            Case FilterExpressionFilterOperatorValue.GreaterThanOrEqual
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPGE")
            Case FilterExpressionFilterOperatorValue.LessThanOrEqual
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPLE")
            Case FilterExpressionFilterOperatorValue.Like
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPLIKE")
            Case FilterExpressionFilterOperatorValue.OnDate
                DisplayText = SytarelMain.oAgora.Translate("@DATE_ON")
            ' Any value outside the nine handled operators yields an empty label instead of
            ' raising, so text built from it gets a blank gap rather than an error.
            Case Else
                DisplayText = ""
        End Select
    End Function

End Structure
