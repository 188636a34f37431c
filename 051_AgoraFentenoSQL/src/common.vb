''' <summary>
''' Values shared by the query tool's forms: the engine session id, the superfield picked when a
''' product is expanded (clsCommon.GetTableListNEW), and frmLookup's selection modes.
''' </summary>
Public Module common
    Public SessionID As String = ""
    Public SuperField As String = ""
    Public SuperFieldValues As String = ""

    ''' <summary>
    ''' How the rows picked in frmLookup lie: one row (an equals filter), a run of neighbours
    ''' (BETWEEN) or rows with gaps (IN).
    ''' </summary>
    Public Enum SelectedMode
        MODE_SINGLE
        MODE_CONTIGUOUS
        MODE_NONCONTIGUOUS
    End Enum
End Module
