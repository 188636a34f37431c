' Provides the status, file browse, language and range-entry window calls used by the engine. The
' status subs and StatusCancel return at once when ec.SilentRunning is set, and StatusCancel
' reports False either way. FileBrowseWindow, LangWindow and WindowEnterRange return True without
' displaying anything. StatusWindowOpened, WindowEnterRangeInputFrom and WindowEnterRangeInputTo
' read back state held in PassWin.
Partial Class csEngineBase
    Inherits csEngineBaseGlobals

    Function WindowOnTop(ByRef hwnd As Integer, ByRef SetToTop As Boolean) As Integer

    End Function
    Function WindowSetForeGround(ByRef hwnd As Integer) As Integer

    End Function

    Function FileBrowseWindow(ByRef Mode As String, ByRef Title As String, ByRef Comment As String, ByRef FileNameOrDirectory As String, ByRef Filter As String, ByRef BrowseStraightAway As Boolean, Optional ByRef MultipleFileSelect As Boolean = False, Optional ByRef SaveFileMode As Boolean = False) As Boolean

        FileBrowseWindow = True


        Exit Function

    End Function

    Sub StatusWindowOpen(ByRef Title As String, ByRef EnableCancelButton As Boolean)

        If ec.SilentRunning Then Exit Sub

    End Sub
    ''' <summary>
    ''' Reads the Opened flag kept in PassWin.Status; StatusWindowOpen and StatusWindowClose in this
    ''' file don't change it.
    ''' </summary>
    Function StatusWindowOpened() As Boolean
        StatusWindowOpened = PassWin.Status.Opened
    End Function
    Sub StatusWindowClose(ByRef SuppressErrorMessage As Boolean)

        If ec.SilentRunning Then Exit Sub

    End Sub
    Sub StatusTitle(ByRef Value As String)

        If ec.SilentRunning Then Exit Sub



    End Sub
    Sub StatusStage(ByRef Stage As String)

        If ec.SilentRunning Then Exit Sub

    End Sub
    Sub StatusComment(ByRef Comment As String)

        If ec.SilentRunning Then Exit Sub

    End Sub
    Sub StatusPlus(ByRef Value As Integer)

        If ec.SilentRunning Then Exit Sub


    End Sub
    Sub StatusMax(ByRef Value As Integer)

        If ec.SilentRunning Then Exit Sub

    End Sub
    Sub StatusCurrent(ByRef NewValue As Integer)

        If ec.SilentRunning Then Exit Sub


    End Sub
    Function StatusCancel() As Boolean

        If ec.SilentRunning Then Exit Function


    End Function
    ''' <summary>
    ''' Returns True on the normal path and after an error alike; the error is reported through
    ''' SystemWarning.
    ''' </summary>
    Function LangWindow(ByRef IncludeALL As Boolean, ByRef ShowLanguageCodes As Boolean, ByRef CurrentLanguage As LS_LANGUAGE, ByRef ResultLang As LS_LANGUAGE) As Boolean

        On Error GoTo LocalError

        LangWindow = True


        Exit Function
LocalError:
        Dim ErrorString As String
        LangWindow = True
        ErrorString = "Error " & Err.Number & " " & Err.Description
        SystemWarning("LangWindow", ErrorString)


    End Function
    Sub ClientRegisterWindow()

    End Sub
    ''' <summary>
    ''' The error message includes the From and To values to show which range was being entered.
    ''' </summary>
    Function WindowEnterRange(ByRef Mode As LS_ENTER_RANGE, ByRef Title As String, ByRef FromValue As Object, ByRef ToValue As Object, ByRef MaxLength As Short, ByRef SingleValueOnly As Boolean, Optional ByRef TextBoxWidth As Integer = 0) As Boolean
        On Error GoTo LocalError

        WindowEnterRange = True


        Exit Function
LocalError:
        Dim ErrorString As String
        ErrorString = "Error " & Err.Number & " " & Err.Description & vbLf & "From=" & FromValue & " To=" & ToValue
        SystemWarning("WindowEnterRange", ErrorString)


    End Function
    ''' <summary>
    ''' The range values come back as Object from PassWin.VariantFrom and VariantTo, so callers
    ''' convert them themselves.
    ''' </summary>
    Function WindowEnterRangeInputFrom() As Object
        WindowEnterRangeInputFrom = PassWin.VariantFrom
    End Function
    Function WindowEnterRangeInputTo() As Object
        WindowEnterRangeInputTo = PassWin.VariantTo
    End Function


End Class
