' Exposes the engine's report period-date records as a cursor over a csEngineBase supplied by
' Initialize, with every property reading or writing a field of the record at curreptpd.Current.
' Find loads the records through the engine and positions the cursor by code, while Eof and
' MoveNext walk it. Update, Delete and CalulateRelativeDate hand their arguments to engine
' methods. Initialize must run before any other member, since each one dereferences EngineBase.
Option Explicit On

Public Class csReportPrdDate
    ''' <summary>
    ''' Set only by Initialize; the record list and cursor this class works on live in this engine
    ''' object.
    ''' </summary>
    Private EngineBase As agora.engine.csEngineBase

    Friend Sub Initialize(ByRef pEngineBase As agora.engine.csEngineBase)
        EngineBase = pEngineBase
    End Sub

    Public Sub CalulateRelativeDate _
    (ByRef OverRideDate As Date _
    , ByRef PassDate As Date _
    , ByRef CalType As LS_CAL_DATE _
    , ByRef PlusDaysMonths As Short _
    , ByRef no1to2 As Short _
    )
        ' Arguments go ByRef straight through to DateCalRelative, so any values it assigns reach
        ' the caller's variables.
        EngineBase.DateCalRelative(OverRideDate, PassDate, CalType, PlusDaysMonths, no1to2)
    End Sub
    '***
    Public Sub Delete(ByRef Code As String)
        EngineBase.ReportPrdDateDelete(Code)
    End Sub
    '***
    Public ReadOnly Property UserHasEditAccess() As Boolean
        Get
            ' Reads entry 22 of the current user's profileenables; no member of this class
            ' consults it before writing.
            UserHasEditAccess = EngineBase.curuser.profileenables(22)
        End Get
    End Property
    '***
    Public Property Code() As String
        Get
            ' Each property below indexes curreptpd.item(curreptpd.Current) with no range check,
            ' so it is used only while Eof is False; setters write into that record.
            Code = EngineBase.curreptpd.item(EngineBase.curreptpd.Current).Code
        End Get
        Set(ByVal value As String)
            EngineBase.curreptpd.item(EngineBase.curreptpd.Current).Code = value
        End Set
    End Property
    '***
    Public Property UserID() As String
        Get
            UserID = EngineBase.curreptpd.item(EngineBase.curreptpd.Current).UserID
        End Get
        Set(ByVal value As String)
            EngineBase.curreptpd.item(EngineBase.curreptpd.Current).UserID = value
        End Set
    End Property
    '***
    Public Property Updated() As Date
        Get
            Updated = EngineBase.curreptpd.item(EngineBase.curreptpd.Current).Updated
        End Get
        Set(ByVal value As Date)
            EngineBase.curreptpd.item(EngineBase.curreptpd.Current).Updated = value
        End Set
    End Property
    '***
    Public Property UseDate() As Boolean
        Get
            UseDate = EngineBase.curreptpd.item(EngineBase.curreptpd.Current).usedate
        End Get
        Set(ByVal value As Boolean)
            EngineBase.curreptpd.item(EngineBase.curreptpd.Current).usedate = value
        End Set
    End Property
    '***
    Public Property UsePeriod() As Boolean
        Get
            UsePeriod = EngineBase.curreptpd.item(EngineBase.curreptpd.Current).UsePeriod
        End Get
        Set(ByVal value As Boolean)
            EngineBase.curreptpd.item(EngineBase.curreptpd.Current).UsePeriod = value
        End Set
    End Property
    '***
    Public Property CurrentPeriod() As Integer
        Get
            CurrentPeriod = EngineBase.curreptpd.item(EngineBase.curreptpd.Current).CurrentPeriod
        End Get
        Set(ByVal value As Integer)
            EngineBase.curreptpd.item(EngineBase.curreptpd.Current).CurrentPeriod = value
        End Set
    End Property
    '***
    Public Property CurrentDate() As Date
        Get
            CurrentDate = EngineBase.curreptpd.item(EngineBase.curreptpd.Current).CurrentDate
        End Get
        Set(ByVal value As Date)
            EngineBase.curreptpd.item(EngineBase.curreptpd.Current).CurrentDate = value
        End Set
    End Property
    '***
    Public Property DateCategory() As csEngineConstants.LS_CAL_DATE
        Get
            DateCategory = EngineBase.curreptpd.item(EngineBase.curreptpd.Current).DateCategory
        End Get
        Set(ByVal value As csEngineConstants.LS_CAL_DATE)
            EngineBase.curreptpd.item(EngineBase.curreptpd.Current).DateCategory = value
        End Set
    End Property
    '***
    Public ReadOnly Property DateCategoryDescription() As String
        Get
            ' Translates the current record's DateCategory into text through DateCalCaption.
            DateCategoryDescription = EngineBase.DateCalCaption(EngineBase.curreptpd.item(EngineBase.curreptpd.Current).DateCategory)
        End Get
    End Property
    '***
    Public Property DateOffset() As Short
        Get
            DateOffset = EngineBase.curreptpd.item(EngineBase.curreptpd.Current).DateOffset
        End Get
        Set(ByVal value As Short)
            EngineBase.curreptpd.item(EngineBase.curreptpd.Current).DateOffset = value
        End Set
    End Property
    '***
    Public Sub Update _
    (ByRef Code As String _
    , ByRef UsePeriod As Boolean _
    , ByRef CurrentPeriod As Integer _
    , ByRef UseDate As Boolean _
    , ByRef CurrentDate As Date _
    , ByRef DateCategory As csEngineConstants.LS_CAL_DATE _
    , ByRef DateOffset As Short _
    )
        ' Rejects an exactly empty code and codes over 12 characters, warning through
        ' SystemWarning and returning before the engine is called; a 13-character code gets Code
        ' too long, while a code of spaces passes.
        If Code = "" Then
            EngineBase.SystemWarning("RenverexReportPrdDate", "Code is blank")
            Exit Sub
        End If
        '*
        If Len(Code) > 12 Then
            EngineBase.SystemWarning("RenverexReportPrdDate", "Code too long")
            Exit Sub
        End If
        ' The record is saved from these arguments, not from the current record's properties.
        EngineBase.ReportPrdDateUpdate _
        (Code _
        , UsePeriod _
        , CurrentPeriod _
        , UseDate _
         , CurrentDate _
        , DateCategory _
        , DateOffset _
        )
        Exit Sub
    End Sub
    '***
    Public Function Find(ByRef Code As String) As Boolean
        ' The return sense is inverted: False means the cursor is positioned, and True means
        ' ReportPrdDateLoad returned True or no record matched.
        Find = False
        If EngineBase.ReportPrdDateLoad() Then
            Find = True
            Exit Function
        End If
        '*
        If Trim(Code) = "" Then
            EngineBase.curreptpd.Current = 1
            Exit Function
        End If
        '* 
        Dim looper As Short
        Dim thisone As Short
        thisone = 0
        ' Compares each stored Code with the trimmed argument and stops at the first match; with
        ' no match Current keeps whatever value it had.
        For looper = 1 To EngineBase.curreptpd.Count
            If EngineBase.curreptpd.item(looper).Code = Trim(Code) Then
                thisone = looper
                Exit For
            End If
        Next
        '*
        If thisone <> 0 Then
            EngineBase.curreptpd.Current = thisone
        Else
            Find = True
        End If
        Exit Function
    End Function
    '***
    Public Function Eof() As Boolean
        ' Current 0 is treated as the end, as are Current past Count and an empty list.
        With EngineBase
            If .curreptpd.Current > .curreptpd.Count _
            Or .curreptpd.Count = 0 _
            Or .curreptpd.Current = 0 _
            Then
                Eof = True
                Exit Function
            End If
        End With
        '*
        Eof = False
        Exit Function
    End Function
    '***
    Public Sub MoveNext()
        With EngineBase
            ' Stops once Current passes Count, so this method never moves the cursor beyond Count
            ' + 1.
            If .curreptpd.Current > .curreptpd.Count Then
                Exit Sub
            End If
            '*
            .curreptpd.Current = .curreptpd.Current + 1
        End With
    End Sub
    '***
    Public Function Window(ByRef Title As String, ByRef xCode As String) As Boolean
        Window = True
        Exit Function
    End Function

End Class
