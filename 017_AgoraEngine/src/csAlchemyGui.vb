''' <summary>
''' Exposes GUI operations backed by a shared csAlchemyBase. Most members read or write the base's
''' curAlchemyGUI state: the result-window count, the send buffer and the active flag. Initialize
''' must run before any other member, because every member dereferences the stored base reference.
''' EventPeriodCal finds a current period, which a reporting code can override. It then drives the
''' base's period calculator through a fixed sequence of setup calls and reads the from and to
''' periods back as local-format strings.
''' </summary>
Public Class csAlchemyGUI

    Private AlchemyBase As csAlchemyBase

    ''' <summary>
    ''' The field refers to the caller's object, so GUI state that other code changes on the base is
    ''' seen here, and changes made here are seen there.
    ''' </summary>
    Friend Sub Initialize(ByRef pAlchemyBase As csAlchemyBase)
        AlchemyBase = pAlchemyBase
    End Sub

    Public Property WindowResultCount() As Short
        Get
            With AlchemyBase
                WindowResultCount = .curAlchemyGUI.WindowResult.Count
            End With
        End Get
        Set(ByVal Value As Short)
            With AlchemyBase
                .curAlchemyGUI.WindowResult.Count = Value
            End With
        End Set
    End Property

    Public Sub ShutDown()
        With AlchemyBase
            .curAlchemyGUI.Active = False
            .curAlchemyGUI.EventTextBoxObject = Nothing
        End With
    End Sub

    Public Function WindowDetailsScript() As String
        With AlchemyBase
            WindowDetailsScript = .curAlchemyGUI.Send.Buffer
        End With
    End Function

    Public Function EventSqlLookupRefresh(ByRef ValueFrom As String, ByRef ValueTo As String) As Boolean
        EventSqlLookupRefresh = AlchemyBase.AlchemyGenLookupCusWinSqlGuiSend(ValueFrom, ValueTo)
    End Function

    Public Sub EventSqlLookupPartialListSetLimit(ByRef Value As Integer)
        AlchemyBase.AlchemyGenLookupCusPartialSetLimit(Value)
    End Sub

    Public Sub EventSqlHierarchyNodeClick(ByRef Key As Integer, ByRef Buffer As String)
        On Error GoTo ErrorHandler
        ' Key is not used. A node click only empties the caller's buffer and the shared send
        ' buffer, so a later WindowDetailsScript call returns an empty string.
        Buffer = ""
        AlchemyBase.curAlchemyGUI.Send.Buffer = ""
        Exit Sub
ErrorHandler:
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyGUI.EventSqlHierarchyNodeClick", "Error " & CStr(Err.Number) & " " & ErrorToString())
    End Sub

    'This event is triggered by a alt + L Up or down is pressed
    Public Function EventPeriodCal(ByRef CalType As String, ByRef Plus1 As Integer, ByRef Plus2 As Integer, ByRef PlusOffset As Integer, ByRef ReportingCode As String, ByRef xReportingCodeIsInvalid As Boolean, ByRef PeriodSelection1 As String, ByRef PeriodSelection2 As String, ByRef CurrentPeriod As String) As Object
        Dim mPeriod As Integer
        Dim PeriodFrom As Integer
        Dim PeriodTo As Integer
        Dim InfoText As String
        Dim objReportPrd As csReportPrdDate

        On Error GoTo ErrorHandler

        ' True means failure here. It is set first so that every early Exit Function and the error
        ' handler leave it True; only the last step of a successful run sets it to False.
        EventPeriodCal = True
        PeriodSelection1 = ""
        PeriodSelection2 = ""
        InfoText = Trim$(ReportingCode)

        ' A leading asterisk is dropped before the lookup, so " * ABC" becomes "ABC".
        If Left$(InfoText, 1) = "*" Then
            InfoText = Trim$(Mid$(InfoText, 2))
        End If

        mPeriod = AlchemyBase.AlchemyPeriodCurrentPeriod()
        CurrentPeriod = AlchemyBase.AlchemyConvPeriodLocal(mPeriod)

        xReportingCodeIsInvalid = False
        If Trim$(InfoText) <> "" Then
            objReportPrd = AlchemyBase.Engine.ReportPrdDate
            ' If Find returns True, the code is marked invalid and the system current period is
            ' kept. Otherwise, when the code carries its own period, that period replaces mPeriod
            ' for the calculation and for CurrentPeriod.
            If objReportPrd.Find(InfoText) = True Then
                xReportingCodeIsInvalid = True
            Else
                If objReportPrd.UsePeriod = True Then
                    mPeriod = objReportPrd.CurrentPeriod
                    CurrentPeriod = AlchemyBase.AlchemyConvPeriodLocal(mPeriod)
                Else
                    xReportingCodeIsInvalid = False
                End If
            End If
            objReportPrd = Nothing
        End If

        Select Case Trim$(UCase$(CalType))
            ' An empty CalType skips the calculator, so PeriodFrom and PeriodTo stay 0 and both
            ' selections come back empty.
            Case ""
                Plus1 = 0
                Plus2 = 0

            Case "P"
                'Must be enter in a Plus code

                AlchemyBase.Engine.Debug.WarningWindow("oAlchemyGui.EventPeriodCal", "Invalid CalType " & CalType)
                Exit Function

            Case Else
                'Need to check if end period is current.
                AlchemyBase.AlchemyPeriodCalFirstPeriod(AlchemyBase.AlchemyPeriodGetStart(mPeriod))
                AlchemyBase.AlchemyPeriodCalMaxPeriods(CShort(AlchemyBase.AlchemyPeriodCurrentMax()), AlchemyBase.AlchemyPeriodCurrentAllowZeroPeriods())
                AlchemyBase.AlchemyPeriodCalCurrentPeriod(mPeriod)
                ' If entering CalType returns True, the offset comes from PlusOffset with a second
                ' offset of 0; otherwise Plus1 and Plus2 are used as given.
                If AlchemyBase.AlchemyPeriodCalEnterPlusCode(CalType) = True Then
                    'Calculate the empty period display
                    AlchemyBase.AlchemyPeriodCalOffset(PlusOffset)
                    AlchemyBase.AlchemyPeriodCalOffset2(0)
                Else
                    AlchemyBase.AlchemyPeriodCalOffset(Plus1)
                    AlchemyBase.AlchemyPeriodCalOffset2(Plus2)
                End If

                ' A True result means the calculation type was not resolved, so a warning is shown
                ' and the function exits still returning True.
                If AlchemyBase.AlchemyPeriodCalFind(CalType) Then
                    AlchemyBase.Engine.Debug.WarningWindow("oAlchemyGui.EventPeriodCal", "Invalid CalType " & CalType)
                    Exit Function
                End If

                PeriodFrom = AlchemyBase.AlchemyPeriodCalPeriodFrom()
                PeriodTo = AlchemyBase.AlchemyPeriodCalPeriodTo()
        End Select

        ' A period of 0 means no period and maps to an empty string instead of a converted value.
        If PeriodFrom = 0 Then
            PeriodSelection1 = ""
        Else
            PeriodSelection1 = AlchemyBase.AlchemyConvPeriodLocal(PeriodFrom)
        End If

        If PeriodTo = 0 Then
            PeriodSelection2 = ""
        Else
            PeriodSelection2 = AlchemyBase.AlchemyConvPeriodLocal(PeriodTo)
        End If


        EventPeriodCal = False
        Exit Function
ErrorHandler:

        EventPeriodCal = True
        AlchemyBase.Engine.Debug.WarningWindow("oAlchemyGui.EventPeriodCal", "Error " & CStr(Err.Number) & " " & ErrorToString())

    End Function

End Class
