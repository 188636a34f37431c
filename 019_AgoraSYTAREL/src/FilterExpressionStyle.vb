''' <summary>
''' Records whether a filter expression node is a logical join or a single filter, and returns the
''' translated label for either; any other value shows as "??" rather than as an empty string.
''' </summary>
Public Structure FilterExpressionStyle
    Private _Value As FilterExpressionStyleValue
    Public Property Value() As FilterExpressionStyleValue
        Get
            Value = _Value
        End Get
        Set(ByVal NewValue As FilterExpressionStyleValue)
            _Value = NewValue
        End Set
    End Property

    Public Function DisplayText() As String
        Select Case _Value
            Case FilterExpressionStyleValue.Logical
                DisplayText = SytarelMain.oAgora.Translate("@LOGICAL")
            Case FilterExpressionStyleValue.Filter
                DisplayText = SytarelMain.oAgora.Translate("@FILTER")
            Case Else
                DisplayText = "??"
        End Select
    End Function
End Structure
