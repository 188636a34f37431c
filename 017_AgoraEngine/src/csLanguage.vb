' Wraps the engine's language support: choosing and reading the current translation and its fonts,
' converting yes/no codes between English and the local language, walking a list of configured
' languages, and translating forms, controls and tagged messages. The current translation index
' held by the engine selects which EngineBase.Lang entry the font and yes/no members read.
' mLanguageListConfigMax and mLanguageListConfigCount form a cursor: ConfigFind sets it, ConfigEOF
' and ConfigMoveNext step it, and the Config properties read the entry at its current position.
' TransForm and TransControls hold EngineBase.ec.TransFormFlag at -1 while translating and return
' it to 0 afterwards, even on error.
Option Strict Off
Option Explicit On
Imports Agora.Engine.csEngineConstants
<System.Runtime.InteropServices.ProgId("RenverexLanguage_NET.csLanguage")> Public Class csLanguage
    Private EngineBase As csEngineBase
    Friend Sub Initialize(ByRef pEngineBase As csEngineBase)
        EngineBase = pEngineBase
    End Sub
    Public Function Window(ByRef IncludeALL As Boolean, ByRef ShowLanguageCodes As Boolean, ByRef CurrentLanguage As LS_LANGUAGE) As Boolean
        ' LS_LANGUAGE.ENGLISH is always supplied as the fourth argument; callers cannot change it.
        Return EngineBase.LangWindow(IncludeALL, ShowLanguageCodes, CurrentLanguage, LS_LANGUAGE.ENGLISH)
    End Function
    Public ReadOnly Property WindowLangTransCode() As Short
        Get
            Return EngineBase.PassWin.CodeMode
        End Get
    End Property
    Public Property CurrentFont() As String
        Get
            ' Reads the font of the Lang entry selected by the current translation number.
            Return EngineBase.Lang.Item(EngineBase.ec.Translation).Font
        End Get
        Set(ByVal value As String)
            ' Blank or whitespace-only values are ignored, so the stored font cannot be cleared
            ' through this setter.
            If Trim(value) <> "" Then
                EngineBase.Lang.Item(EngineBase.ec.Translation).Font = value
            End If
        End Set
    End Property
    Public Property CurrentFontP() As String
        Get
            Return EngineBase.Lang.Item(EngineBase.ec.Translation).FontP
        End Get
        Set(ByVal value As String)
            If Trim(value) <> "" Then
                EngineBase.Lang.Item(EngineBase.ec.Translation).FontP = value
            End If
        End Set
    End Property
    Public ReadOnly Property CurrentDefaultTranslation() As LS_LANGUAGE
        Get
            ' When ec.Start is still 0, ClientSystemDataRead runs first so that the translation
            ' returned reflects the loaded client data.
            If EngineBase.ec.Start = 0 Then EngineBase.ClientSystemDataRead()
            Return EngineBase.ec.Translation
        End Get
    End Property

    ''' <summary>
    ''' Returns the cursor position itself, typed as a language number, not a count of entries.
    ''' </summary>
    Public ReadOnly Property ConfigCount() As LS_LANGUAGE
        Get
            Return mLanguageListConfigCount
        End Get
    End Property
    Public ReadOnly Property ConfigName() As String
        Get
            Return EngineBase.LangNumberToText(mLanguageListConfigCount)
        End Get
    End Property
    Public ReadOnly Property ConfigUserName() As String
        Get
            Return EngineBase.LangNumberToText2(mLanguageListConfigCount)
        End Get
    End Property
    Public ReadOnly Property ConfigFont() As String
        Get
            ' Only positions 0 to 15 index Lang directly; any other cursor value, such as 16 after
            ' moving past the last entry, falls back to entry 0's font. ConfigName and
            ' ConfigUserName do no such range check.
            If mLanguageListConfigCount >= 0 AndAlso mLanguageListConfigCount <= 15 Then
                Return EngineBase.Lang.Item(mLanguageListConfigCount).Font
            Else
                Return EngineBase.Lang.Item(0).Font
            End If
        End Get
    End Property
    Public ReadOnly Property ConfigFontP() As String
        Get
            If mLanguageListConfigCount >= 0 AndAlso mLanguageListConfigCount <= 15 Then
                Return EngineBase.Lang.Item(mLanguageListConfigCount).FontP
            Else
                Return EngineBase.Lang.Item(0).FontP
            End If
        End Get
    End Property
    ''' <summary>
    ''' Upper bound and current position of the language cursor; ConfigFind sets both and
    ''' ConfigMoveNext advances the position.
    ''' </summary>
    Private mLanguageListConfigMax As Short
    Private mLanguageListConfigCount As Short

    Public Property CheckKeys() As Boolean
        Get
            Return EngineBase.ec.LanguageDebug
        End Get
        Set(ByVal value As Boolean)
            EngineBase.ec.LanguageDebug = value
        End Set
    End Property
    Public ReadOnly Property WorldLanguageSystemName(ByVal Translate_no As LS_LANGUAGE) As String
        Get
            Return EngineBase.LangNumberToText(Translate_no)
        End Get
    End Property
    ''' <summary>
    ''' Default property, so oLang(n) returns the same text as WorldLanguageName(n).
    ''' </summary>
    Default Public ReadOnly Property WorldLanguageName(ByVal Translate_no As LS_LANGUAGE) As String
        Get
            Return EngineBase.LangNumberToText2(Translate_no)
        End Get
    End Property
    Public Property Translation() As LS_LANGUAGE
        Get
            Return EngineBase.ec.Translation
        End Get
        Set(ByVal value As LS_LANGUAGE)
            Select Case value
                ' Only 0 to 15 are accepted; any other value raises SystemError and leaves the
                ' current translation unchanged, so setting 16 keeps the previous language.
                Case 0 To 15
                    EngineBase.ec.Translation = value
                Case Else
                    EngineBase.SystemError("oLang.Translation", "Invalid value in oLang.Translate " & CStr(value))
            End Select
        End Set
    End Property
    Public Function ConvDateDay(ByRef WeekDaySun1ToSat7 As Short, ByRef ShortFormat As Boolean) As String
        Return EngineBase.LangConvDateDay(WeekDaySun1ToSat7, ShortFormat)
    End Function
    Public Function ConvDateMonth(ByRef Month1to12 As Short, ByRef ShortFormat As Boolean) As String
        Return EngineBase.LangConvDateMonth(Month1to12, ShortFormat)
    End Function
    Public Function ConvertANSItoOEM(ByRef AnsiStr As String) As String
        If AnsiStr = "" Then
            Return ""
        Else
            Return EngineBase.ANSItoOEM(AnsiStr)
        End If
    End Function
    Public Function ConvertOEMtoANSI(ByRef OEMStr As String) As String
        If OEMStr = "" Then
            Return ""
        Else
            Return EngineBase.OEMtoANSI(OEMStr)
        End If
    End Function
    Public Function ConvIsYes(ByRef YNorSpaceInAnyLanguage As String) As Boolean
        Return EngineBase.IsYes(YNorSpaceInAnyLanguage)
    End Function
    Public Function ConvYNEnglish(ByRef YN As String) As String
        Dim s As String
        ' The trimmed, upper-cased input is compared with the first character of the local YesNo
        ' text (mapped to "Y") and then its last character (mapped to "N"); anything else falls
        ' back to IsYes. If YesNo were "JN", input " j " becomes "J" and returns "Y". Should both
        ' characters be equal, the first case always wins.
        Select Case UCase(Trim(YN))
            Case Left(EngineBase.Lang.Item(EngineBase.ec.Translation).YesNo, 1)
                s = "Y"
            Case Right(EngineBase.Lang.Item(EngineBase.ec.Translation).YesNo, 1)
                s = "N"
            Case Else
                s = EngineBase.xif(EngineBase.IsYes(YN), "Y", "N")
        End Select
        Return s
    End Function
    Public Function ConvYNLocal(ByRef YN As String) As String
        ' The yes/no meaning comes from IsYes; the result is the local yes letter (first character
        ' of YesNo) or the local no letter (last character).
        Return EngineBase.xif(EngineBase.IsYes(YN), Left(EngineBase.Lang.Item(EngineBase.ec.Translation).YesNo, 1), Right(EngineBase.Lang.Item(EngineBase.ec.Translation).YesNo, 1))
    End Function
    ''' <summary>
    ''' Returns False when the input matches either local letter and True otherwise, so True means
    ''' the input is not a recognised local Y/N; empty input returns True unless YesNo itself is
    ''' empty.
    ''' </summary>
    Public Function CheckYesNoLocal(ByRef YNInUsersLanguage As String) As Boolean
        Dim s As Boolean = True
        Select Case UCase(Trim(YNInUsersLanguage))
            Case Left(EngineBase.Lang.Item(EngineBase.ec.Translation).YesNo, 1)
                s = False
            Case Right(EngineBase.Lang.Item(EngineBase.ec.Translation).YesNo, 1)
                s = False
        End Select
        Return s
    End Function
    Public Function UniCodeStrLimitLength(ByRef Text As String, ByRef Length As Int32) As String
        Return EngineBase.UniCodeStringLimitLength(Text, Length)
    End Function
    Public Function UniCodeStrMid(ByRef Text As String, ByRef Start As Int32, ByRef Length As Int32) As String
        Return EngineBase.UniCodeStringMid(Text, Start, Length)
    End Function
    Public Function UniCodeStrLen(ByRef Text As String) As Int32
        Return EngineBase.UniCodeStringLen(Text)
    End Function
    Public Function FormulaOneCharSet(ByRef Translation As LS_LANGUAGE) As Short
        Return EngineBase.FormulaOneDefaultCharSet(Translation)
    End Function
    Public Function LocaleInfo(ByVal InfoFlag As LS_LOCALE) As String
        Return EngineBase.LangLocalInfo(InfoFlag)
    End Function

    Public Sub ConfigFind(ByRef Mode As String, ByRef no As LS_LANGUAGE)
        ' Passes IS_ALL as the upper bound when Mode is "<ALL>" and OTHER_4 otherwise; only
        ' "<SET>" starts the cursor at no, every other Mode starts it at 0.
        mLanguageListConfigMax = EngineBase.xif(Mode = "<ALL>", LS_LANGUAGE.IS_ALL, LS_LANGUAGE.OTHER_4)
        mLanguageListConfigCount = EngineBase.xif(Mode = "<SET>", no, 0)
    End Sub
    Public Function ConfigEOF() As Boolean
        ' The cursor is past the end only when its position is strictly greater than the bound, so
        ' the bound value itself is still visited.
        Return EngineBase.xif(mLanguageListConfigCount > mLanguageListConfigMax, True, False)
    End Function
    Public Sub ConfigMoveNext()
        mLanguageListConfigCount += 1
    End Sub
    Public Function TranslationRequired() As Boolean
        Return True
    End Function
    Public Function CheckYesAnyLanguage(ByRef CodeLocalOrEnglish As String) As Boolean
        Return EngineBase.IsYes(CodeLocalOrEnglish)
    End Function
    Public Function CheckYesNoAnyLanguage(ByRef CodeLocalOrEnglish As String) As Boolean
        Dim xTemp As Boolean = False
        ' Only the first character of the trimmed input is tested; a character in the list returns
        ' False, anything else, including empty input, returns True.
        Select Case UCase(Left(Trim(CodeLocalOrEnglish), 1))
            Case "N", "0", "F", "Y", "O", "S", "J", "1", "-", "T"
                xTemp = False
            Case Else
                xTemp = True
        End Select
        Return xTemp
    End Function
    Public Sub TransForm(ByRef PassForm As System.Windows.Forms.Form)
        'This code will translate the caption of a form into the current language
        Try
            ' The flag is set before translating and returned to 0 on both the normal and the
            ' exception path, so a failure never leaves it at -1.
            EngineBase.ec.TransFormFlag = -1
            EngineBase.TranslateFormNET(PassForm)
            EngineBase.ec.TransFormFlag = 0
        Catch ex As Exception
            ' Exceptions are reported through WindowDebug with the class and method name and are
            ' not rethrown to the caller.
            EngineBase.WindowDebug(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
            EngineBase.ec.TransFormFlag = 0
        End Try
    End Sub
    Public Sub TransControls(ByRef PassControl As System.Windows.Forms.Control.ControlCollection)
        Dim oControl As System.Windows.Forms.Control
        Try
            EngineBase.ec.TransFormFlag = -1
            For Each oControl In PassControl
                EngineBase.TranslateFormNETTextSet(oControl)
                EngineBase.TranslateFormNETFontSet(oControl.Font)
                ' TypeName gives the exact runtime class name, so a subclass whose own name is
                ' different skips the type-specific handling and gets only the text and font
                ' settings above.
                Select Case TypeName(oControl)
                    Case "MenuStrip" : EngineBase.TranslateFormNETMenuStripSet(oControl)
                    Case "ToolStrip" : EngineBase.TranslateFormNETToolStripSet(oControl)
                    Case "ComboBox" : EngineBase.TranslateFormNETComboBox(oControl)
                    Case "ListView" : EngineBase.TranslateFormNETListView(oControl)
                    Case Else

                End Select
                ' Only the top level is walked here; child controls are handed to
                ' TranslateFormNETNest.
                If oControl.Controls.Count > 0 Then
                    EngineBase.TranslateFormNETNest(oControl)
                End If
            Next
            EngineBase.ec.TransFormFlag = 0

        Catch ex As Exception
            ' An exception stops the loop, so controls after the failing one stay untranslated.
            EngineBase.ec.TransFormFlag = 0
            EngineBase.WindowDebug(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub
    Public Sub TransActiveBar(ByRef ActiveBar As Object)
        EngineBase.TranslateFormActiveBar(ActiveBar)
    End Sub
    Public Function TransMesPlus(ByRef TagText As String) As String
        Return EngineBase.TranslateMesPlus(TagText)
    End Function
    Public Function TransMes(ByRef TagText As String, Optional ByRef p1 As String = vbNullString, Optional ByRef p2 As String = vbNullString, Optional ByRef p3 As String = vbNullString, Optional ByRef p4 As String = vbNullString, Optional ByRef p5 As String = vbNullString) As String
        Dim ParameterText As String
        Dim PositionNext As Integer
        Dim StringOut As String
        ' A leading "@" marks TagText as a key to look up; any other text is used as the template
        ' as it stands.
        If Left(TagText, 1) = "@" Then
            StringOut = EngineBase.TranslateGetText(TagText)
        Else
            StringOut = TagText
        End If
        ' Placeholders are filled in a chain: %%2 is looked at only when %%1 was present, and so
        ' on up to %%5, so a template holding %%2 without %%1 keeps %%2 literally. Replace fills
        ' every occurrence. An omitted parameter is Nothing and becomes "???", and a parameter
        ' beginning with "@" is translated first. Example: "File %%1 of %%2" with p1 "3" and no p2
        ' gives "File 3 of ???".
        If InStr(StringOut, "%%1") <> 0 Then
            PositionNext = InStr(StringOut, "%%1")
            If IsNothing(p1) Then ParameterText = "???" Else ParameterText = p1
            If Left(ParameterText, 1) = "@" Then ParameterText = EngineBase.TranslateGetText(ParameterText)
            StringOut = Replace(StringOut, "%%1", ParameterText)
            If InStr(StringOut, "%%2") <> 0 Then
                PositionNext = InStr(StringOut, "%%2")
                If IsNothing(p2) Then ParameterText = "???" Else ParameterText = p2
                If Left(ParameterText, 1) = "@" Then ParameterText = EngineBase.TranslateGetText(ParameterText)
                StringOut = Replace(StringOut, "%%2", ParameterText)
                If InStr(StringOut, "%%3") <> 0 Then
                    PositionNext = InStr(StringOut, "%%3")
                    If IsNothing(p3) Then ParameterText = "???" Else ParameterText = p3
                    If Left(ParameterText, 1) = "@" Then ParameterText = EngineBase.TranslateGetText(ParameterText)
                    StringOut = Replace(StringOut, "%%3", ParameterText)
                    If InStr(StringOut, "%%4") <> 0 Then
                        PositionNext = InStr(StringOut, "%%4")
                        If IsNothing(p4) Then ParameterText = "???" Else ParameterText = p4
                        If Left(ParameterText, 1) = "@" Then ParameterText = EngineBase.TranslateGetText(ParameterText)
                        StringOut = Replace(StringOut, "%%4", ParameterText)
                        If InStr(StringOut, "%%5") <> 0 Then
                            PositionNext = InStr(StringOut, "%%5")
                            If IsNothing(p5) Then ParameterText = "???" Else ParameterText = p5
                            If Left(ParameterText, 1) = "@" Then ParameterText = EngineBase.TranslateGetText(ParameterText)
                            StringOut = Replace(StringOut, "%%5", ParameterText)
                        End If
                    End If
                End If
            End If
        End If
        Return StringOut
    End Function
    Public Function GetText(ByRef KeyID As String) As String
        ' T starts empty and is passed ByRef, so the result is "" unless JetTranslateGetRecord
        ' assigns it.
        Dim T As String = ""
        EngineBase.JetTranslateGetRecord(KeyID, T)
        Return T
    End Function
    Public Sub TranslationSetAsDefault()
        EngineBase.LangDefaultSet()
    End Sub
End Class
