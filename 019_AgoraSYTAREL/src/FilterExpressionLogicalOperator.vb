''' <summary>
''' Holds the And/Or choice that joins two filter expressions and turns it into translated display
''' text; any other value shows as an empty string. FilterExpressionLogical saves this value as its
''' integer.
''' </summary>
Public Structure FilterExpressionLogicalOperator
    Private _Value As FilterExpressionLogicalOperatorValue
    Public Property Value() As FilterExpressionLogicalOperatorValue
        Get
            Value = _Value
        End Get
        Set(ByVal NewValue As FilterExpressionLogicalOperatorValue)
            _Value = NewValue
        End Set
    End Property

    Public Function DisplayText() As String
        Select Case _Value
            Case FilterExpressionLogicalOperatorValue.And
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPAND")
            Case FilterExpressionLogicalOperatorValue.Or
                DisplayText = SytarelMain.oAgora.Translate("@BGT_OPOR")
            Case Else
                DisplayText = ""
        End Select
    End Function
End Structure
