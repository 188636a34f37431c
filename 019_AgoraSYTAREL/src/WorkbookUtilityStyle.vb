''' <summary>
''' Offers four utility styles numbered 0 to 3, and an unset variable defaults to
''' RecalculateAllFormulas.
''' </summary>
Public Enum WorkbookUtilityStyle
    RecalculateAllFormulas = 0
    RecalculateVisionFormulas = 1
    RecalculateVisionFormulasNot = 2
    LinkFormulas = 3
End Enum
