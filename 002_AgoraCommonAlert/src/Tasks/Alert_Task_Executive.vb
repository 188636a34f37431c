' Holds the settings of one executive alert task (the file to run, extract and archive options,
' logon, prompts, and the save, print, PDF, HTML, office and e-mail outputs) and turns them into a
' flat script of code/value pairs. AppendProcessScript writes that script and DecodeProcessScript
' reads it back one pair per call, so the two must agree on every code string and on the order of
' related pairs. Alert names and the per-output alert conditions are stored as 1-based lists.
' BuildProcessDetails and the two description properties render the same settings as HTML or plain
' summary text. Codes this class does not recognise are passed on to the base class and, once
' e-mail is enabled, to the e-mail object.
Imports Agora.Common
Imports Agora.Engine

Namespace Tasks
Public Class Alert_Task_Executive
    Inherits Alert_Task_Process

    ''' <summary>
    ''' The alert list held as a value-type store. Because it is a field, calling Clear or AddNew on
    ''' it changes this stored copy in place rather than a temporary copy.
    ''' </summary>
    Dim mvarAlerts As Alert_Store
    ''' <summary>
    ''' One alert entry. The state is stored but only ever set to 0 by the decoder, and only the
    ''' name is written back out to the script.
    ''' </summary>
    Private Structure Alert_Data
        Dim Name As String
        Dim State As Integer
    End Structure
    ''' <summary>
    ''' Growable 1-based array of alerts. Slot 0 is never used and Count is both the number of
    ''' entries and the index of the last one.
    ''' </summary>
    Private Structure Alert_Store
        Public Count As Integer
        ''' <summary>
        ''' The highest index the array currently holds. Count may reach Max before the array has to
        ''' grow.
        ''' </summary>
        Public Max As Integer
        Public Alerts() As Alert_Data
        ''' <summary>
        ''' Resets to an empty list with room for five entries. ReDim Alerts(5) creates indexes 0 to
        ''' 5, so indexes 1 to 5 are usable.
        ''' </summary>
        Public Sub Clear()
            Count = 0
            Max = 5
            ReDim Alerts(Max)
        End Sub
        ''' <summary>
        ''' Appends at index Count+1 and grows in steps of five when full. For example, with Count=5
        ''' and Max=5 the array is resized to 0..10 keeping its contents, and the new entry lands at
        ''' index 6.
        ''' </summary>
        Public Sub AddNew(ByVal Name As String, ByVal State As Integer)
            If Count = Max Then
                Max = Max + 5
                ReDim Preserve Alerts(Max)
            End If
            Count = Count + 1
            Alerts(Count).Name = Name
            Alerts(Count).State = State
        End Sub
    End Structure
    ''' <summary>
    ''' The number of alerts. Valid indexes for the getters below run from 1 to this value.
    ''' </summary>
    Public Function Alerts_GetCount() As Integer
        Return mvarAlerts.Count
    End Function
    ''' <summary>
    ''' Reads straight from the array with no range check, so Index must lie between 1 and
    ''' Alerts_GetCount.
    ''' </summary>
    Public Function Alerts_GetName(ByVal Index As Integer) As String
        Return mvarAlerts.Alerts(Index).Name
    End Function
    Public Function Alerts_GetState(ByVal Index As Integer) As Integer
        Return mvarAlerts.Alerts(Index).State
    End Function
    Public Sub Alerts_Clear()
        Call mvarAlerts.Clear()
    End Sub
    Public Sub Alerts_AddNew(ByVal Name As String, ByVal State As Integer)
        Call mvarAlerts.AddNew(Name, State)
    End Sub

    Public Filename As String
    Public Password As String
    Public Language As Integer
    Public LogonOverride As Boolean
    Public OverrideUserName As String
    Public OverridePassword As String
    Public IsReportDesk As Boolean
    Public ReportDeskNodeID As String
    Public ReportDeskPath As String
    Public PublishEnabled As Boolean
    Public ExtractEnabled As Boolean
    Public ExtractMode As Integer
    Public ExtractLockedCells As Boolean
    Public ExtractPath As String
    Public ExtractArchive As Boolean
    Public ExtractArchiveLastSaved As Boolean
    Public ExtractArchivePasswordUsed As Boolean
    Public ExtractArchivePassword As String
    Public ExtractArchiveSaveName As String

    Public PrintEnabled As Boolean
    ''' <summary>
    ''' Each output keeps its own condition list, created here so that the Count loops in
    ''' AppendProcessScript can run even when nothing was added.
    ''' </summary>
    Public PrintConditions As New Alert_Task_Conditions
    Public PrintName As String
    Public PrintOutputSelectedSheets As Boolean
    Public PrintDontOutputTitlePage As Boolean
    Public PrintSheetSelections As String
    Public PrintDataSelections As String

    Public PDFEnabled As Boolean
    Public PDFConditions As New Alert_Task_Conditions
    Public PDFFilename As String
    Public PDFCompression As Integer
    Public PDFOutputSelectedSheets As Boolean
    Public PDFDontOutputTitlePage As Boolean
    Public PDFSheetSelections As String
    Public PDFDataSelections As String

    Public SaveEnabled As Boolean
    Public SaveConditions As New Alert_Task_Conditions
    Public SaveCount As Integer
    ''' <summary>
    ''' A 1-based array filled by DecodeProcessScript, with SaveCount as its last valid index.
    ''' </summary>
    Public SaveFilenames() As String

    Public HTMLEnabled As Boolean
    Public HTMLConditions As New Alert_Task_Conditions
    Public HTMLOutputSelectedSheets As Boolean
    Public HTMLSheetSelections As String
    Public HTMLDataSelections As String
    Public HTMLHeaderEnabled As Boolean
    Public HTMLHeaderFilename As String
    Public HTMLHeaderScrolling As Boolean
    Public HTMLHeaderDispSepFrame As Boolean
    ''' <summary>
    ''' Header and footer heights start at 10 and the HTML maximum length at 1000 until a script
    ''' value replaces them.
    ''' </summary>
    Public HTMLHeaderHeight As Integer = 10
    Public HTMLFooterEnabled As Boolean
    Public HTMLFooterFilename As String
    Public HTMLFooterScrolling As Boolean
    Public HTMLFooterDispSepFrame As Boolean
    Public HTMLFooterHeight As Integer = 10
    Public HTMLTitle As String
    Public HTMLIncludeDrillTree As Boolean
    Public HTMLShowIcons As Boolean
    Public HTMLLanguage As Integer
    Public HTMLMaxLength As Integer = 1000
    Public HTMLFilename As String

    Public OfficeEnabled As Boolean
    Public OfficeConditions As New Alert_Task_Conditions
    Public OfficeOutputSelectedSheets As Boolean
    Public OfficeSheetSelections As String
    Public OfficeDataSelections As String
    Public OfficeFilename As String
    Public OfficeShowTree As Boolean
    Public OfficeShowTreeIcons As Boolean
    Public OfficeProtect As Boolean
    Public OfficePasswordOpen As String
    Public OfficePasswordModify As String
    Public OfficeIncludeCellCriteria As Boolean
    Public OfficeExcel5 As Boolean
    Public OfficeWord5 As Boolean
    Public OfficeHeaderEnabled As Boolean
    Public OfficeHeaderLeft As Boolean
    Public OfficeHeaderCenter As Boolean
    Public OfficeHeaderRight As Boolean
    Public OfficeHeaderApplyFormatting As Boolean
    Public OfficeFooterEnabled As Boolean
    Public OfficeFooterLeft As Boolean
    Public OfficeFooterCenter As Boolean
    Public OfficeFooterRight As Boolean
    Public OfficeFooterApplyFormatting As Boolean
    Public OfficePaperSizeXL As Integer
    Public OfficePaperSizeWord As Integer
    Public OfficePaperLandscape As Boolean

    Public EmailEnabled As Boolean
    Public EmailConditions As New Alert_Task_Conditions
    Public Email As Alert_EMail

    ''' <summary>
    ''' The five prompt arrays are parallel and 1-based: entry i across all of them describes one
    ''' prompt, and PromptCount is the last valid index.
    ''' </summary>
    Public PromptEnabled As Boolean
    Public PromptCount As Integer
    Public PromptFrom() As String
    Public PromptTo() As String
    Public PromptCode() As String
    Public PromptTypeFrom() As Integer
    Public PromptTypeTo() As Integer

    ''' <summary>
    ''' Registers the task with the base class (name key, icon path and the executive process type),
    ''' then empties the alert store so that it starts with capacity for five entries.
    ''' </summary>
    Public Sub New()
        MyBase.New("@VISION_EXEC_WK", "Images/ExcelProcess.gif", Alert_Task_Process.ProcessTypes.Is_Executive)

        Call mvarAlerts.Clear()
    End Sub
    ''' <summary>
    ''' Intentionally emits nothing, so debug output for this task comes only from whatever the
    ''' caller adds.
    ''' </summary>
    Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
    End Sub
    ''' <summary>
    ''' Serialises every setting into CurrentBuffer through the script helper. Most sections write
    ''' an enable flag as 1 or 0, write their detail pairs only when enabled, and then always write
    ''' a closing END pair naming the section. Alert names and the per-output condition lists
    ''' follow, and the base class appends its own pairs last.
    ''' </summary>
    Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        Dim lngLoop As Integer
        Dim oScript As Agora.Engine.csScript = NewScript()

        With oScript
            ' The filename pair comes first, but the decoder matches on the code string alone, so
            ' the position of this pair does not matter to it.
            Call .Add2(CurrentBuffer, "Exec Filename", Filename)


            ' Extract settings are written whether or not extract is enabled, and there is no END
            ' marker for this block.
            Call .Add2(CurrentBuffer, "Function Extract", IIf(ExtractEnabled = True, 1, 0))
            Call .Add2(CurrentBuffer, "Exec Extract Mode", ExtractMode)
            Call .Add2(CurrentBuffer, "Exec Extract Locked Cells", ExtractLockedCells)
            Call .Add2(CurrentBuffer, "Exec Drill Path", ExtractPath)
            Call .Add2(CurrentBuffer, "Exec Archive Save", IIf(ExtractArchive = True, 1, 0))
            ' Passwords are encoded with oLibrary.PasswordCode before being written, and the
            ' decoder reverses this with PasswordDecode using the same key string. Both key
            ' arguments must stay identical.
            Call .Add2(CurrentBuffer, "Exec Archive Save Password", oLibrary.PasswordCode("<PASSWORD_KEY>", ExtractArchivePassword))
            ' The mode is stored inverted: a last-saved archive writes 0 and any other archive
            ' writes 1. The decoder maps 0 back to True.
            Call .Add2(CurrentBuffer, "Exec Archive Save Mode", IIf(ExtractArchiveLastSaved = True, 0, 1))
            Call .Add2(CurrentBuffer, "Exec Archive Save Name", ExtractArchiveSaveName)


            Call .Add2(CurrentBuffer, "Exec User Language", Language)
            Call .Add2(CurrentBuffer, "Exec Password", oLibrary.PasswordCode("<PASSWORD_KEY>", Password))
            Call .Add2(CurrentBuffer, "Exec Logon Override Enabled", LogonOverride)
            Call .Add2(CurrentBuffer, "Exec Logon Override UserName", OverrideUserName)
            Call .Add2(CurrentBuffer, "Exec Logon Override Password", oLibrary.PasswordCode("<PASSWORD_KEY>", OverridePassword))
            Call .Add2(CurrentBuffer, "Exec Is Report Desk", IsReportDesk)
            Call .Add2(CurrentBuffer, "Exec Report Desk Node", ReportDeskNodeID)
            Call .Add2(CurrentBuffer, "Exec Report Desk Path", ReportDeskPath)
            Call .Add2(CurrentBuffer, "Exec Publish To Report Desk", PublishEnabled)

            ' For each prompt the code is written before its type and value pairs. The decoder
            ' relies on this order, because "Prompt Code" is what opens a new prompt entry.
            Call .Add2(CurrentBuffer, "Function EXEC PROMPT", IIf(PromptEnabled = True, 1, 0))
            If PromptEnabled = True Then
                ' Starts at 1 because the prompt arrays are 1-based. A PromptCount of 0 writes no
                ' prompt pairs at all.
                For lngLoop = 1 To PromptCount
                    Call .Add2(CurrentBuffer, "Prompt Code", PromptCode(lngLoop))
                    Call .Add2(CurrentBuffer, "Prompt Type From", PromptTypeFrom(lngLoop))
                    Call .Add2(CurrentBuffer, "Prompt Type To", PromptTypeTo(lngLoop))
                    Call .Add2(CurrentBuffer, "Prompt Value From", PromptFrom(lngLoop))
                    Call .Add2(CurrentBuffer, "Prompt Value To", PromptTo(lngLoop))
                Next
            End If
            ' The END pair is written even when prompts are disabled, so every prompt section in
            ' the script is closed.
            Call .Add2(CurrentBuffer, "Function EXEC END", "PROMPT")

            Call .Add2(CurrentBuffer, "Function EXEC SAVE", IIf(SaveEnabled = True, 1, 0))
            If SaveEnabled = True Then
                ' Writes each save filename once, at indexes 1 to SaveCount. Reading the script
                ' back adds them again in the same order.
                For lngLoop = 1 To SaveCount
                    Call .Add2(CurrentBuffer, "Exec Save Filename", SaveFilenames(lngLoop))
                Next
            End If
            Call .Add2(CurrentBuffer, "Function EXEC END", "SAVE")

            Call .Add2(CurrentBuffer, "Function EXEC PRINT", IIf(PrintEnabled = True, 1, 0))
            If PrintEnabled = True Then
                Call .Add2(CurrentBuffer, "Exec PRINT Printer Name", PrintName)
                Call .Add2(CurrentBuffer, "Exec PRINT Output Selected Sheets", IIf(PrintOutputSelectedSheets = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec PRINT Selected Sheets", PrintSheetSelections)
                Call .Add2(CurrentBuffer, "Exec PRINT Selected Outputs", PrintDataSelections)
                Call .Add2(CurrentBuffer, "Exec PRINT Dont Output Title Page", IIf(PrintDontOutputTitlePage = True, 1, 0))
            End If
            Call .Add2(CurrentBuffer, "Function EXEC END", "PRINT")

            Call .Add2(CurrentBuffer, "Function EXEC PDF", IIf(PDFEnabled = True, 1, 0))
            If PDFEnabled = True Then
                Call .Add2(CurrentBuffer, "Exec PDF Filename", PDFFilename)
                Call .Add2(CurrentBuffer, "Exec PDF Compression", PDFCompression)
                Call .Add2(CurrentBuffer, "Exec PDF Output Selected Sheets", IIf(PDFOutputSelectedSheets = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec PDF Selected Sheets", PDFSheetSelections)
                Call .Add2(CurrentBuffer, "Exec PDF Selected Outputs", PDFDataSelections)
                Call .Add2(CurrentBuffer, "Exec PDF Dont Output Title Page", IIf(PDFDontOutputTitlePage = True, 1, 0))
            End If
            Call .Add2(CurrentBuffer, "Function EXEC END", "PDF")

            Call .Add2(CurrentBuffer, "Function EXEC HTML", IIf(HTMLEnabled = True, 1, 0))
            If HTMLEnabled = True Then
                Call .Add2(CurrentBuffer, "Exec HTML Filename", HTMLFilename)
                Call .Add2(CurrentBuffer, "Exec HTML Title", HTMLTitle)
                Call .Add2(CurrentBuffer, "Exec HTML Include Drill Tree", IIf(HTMLIncludeDrillTree = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec HTML Show Icons", IIf(HTMLShowIcons = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec HTML Language", HTMLLanguage)
                Call .Add2(CurrentBuffer, "Exec HTML Max Length", HTMLMaxLength)
                Call .Add2(CurrentBuffer, "Exec HTML Header Enabled", IIf(HTMLHeaderEnabled = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec HTML Header Filename", HTMLHeaderFilename)
                Call .Add2(CurrentBuffer, "Exec HTML Header Display In Sep Frames", HTMLHeaderDispSepFrame)
                Call .Add2(CurrentBuffer, "Exec HTML Header Height", HTMLHeaderHeight)
                Call .Add2(CurrentBuffer, "Exec HTML Header Scrolling", IIf(HTMLHeaderScrolling = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec HTML Footer Enabled", IIf(HTMLFooterEnabled = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec HTML Footer Filename", HTMLFooterFilename)
                Call .Add2(CurrentBuffer, "Exec HTML Footer Display In Sep Frames", HTMLFooterDispSepFrame)
                Call .Add2(CurrentBuffer, "Exec HTML Footer Height", HTMLFooterHeight)
                Call .Add2(CurrentBuffer, "Exec HTML Footer Scrolling", IIf(HTMLFooterScrolling = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec HTML Output Selected Sheets", IIf(HTMLOutputSelectedSheets = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec HTML Selected Sheets", HTMLSheetSelections)
                Call .Add2(CurrentBuffer, "Exec HTML Selected Outputs", HTMLDataSelections)
            End If
            Call .Add2(CurrentBuffer, "Function EXEC END", "HTML")

            Call .Add2(CurrentBuffer, "Function EXEC OFFICE", IIf(OfficeEnabled = True, 1, 0))
            If OfficeEnabled = True Then
                Call .Add2(CurrentBuffer, "Exec OFFICE Filename", OfficeFilename)
                Call .Add2(CurrentBuffer, "Exec OFFICE Include Cell Criteria", IIf(OfficeIncludeCellCriteria = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Excel 5", IIf(OfficeExcel5 = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Word 5", IIf(OfficeWord5 = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Show Icons", IIf(OfficeShowTreeIcons = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Show Tree", IIf(OfficeShowTree = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Protect", IIf(OfficeProtect = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Open", OfficePasswordOpen)
                Call .Add2(CurrentBuffer, "Exec OFFICE Mod", OfficePasswordModify)
                Call .Add2(CurrentBuffer, "Exec OFFICE Header Enabled", IIf(OfficeHeaderEnabled = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Header Apply Formatting", IIf(OfficeHeaderApplyFormatting = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Header Center", IIf(OfficeHeaderCenter = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Header Left", IIf(OfficeHeaderLeft = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Header Right", IIf(OfficeHeaderRight = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Footer Enabled", IIf(OfficeFooterEnabled = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Footer Apply Formatting", IIf(OfficeFooterApplyFormatting = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Footer Center", IIf(OfficeFooterCenter = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Footer Left", IIf(OfficeFooterLeft = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Footer Right", IIf(OfficeFooterRight = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Output Selected Sheets", IIf(OfficeOutputSelectedSheets = True, 1, 0))
                Call .Add2(CurrentBuffer, "Exec OFFICE Selected Sheets", OfficeSheetSelections)
                Call .Add2(CurrentBuffer, "Exec OFFICE Selected Outputs", OfficeDataSelections)
                Call .Add2(CurrentBuffer, "Exec OFFICE Paper Size XL", OfficePaperSizeXL)
                Call .Add2(CurrentBuffer, "Exec OFFICE Paper Size Word", OfficePaperSizeWord)
                Call .Add2(CurrentBuffer, "Exec OFFICE Paper Landscape", OfficePaperLandscape)
            End If
            Call .Add2(CurrentBuffer, "Function EXEC END", "OFFICE")

            ' E-mail uses the codes FunctionEMAIL and FunctionEND (no "EXEC" prefix), and the
            ' decoder matches these exact spellings.
            Call .Add2(CurrentBuffer, "FunctionEMAIL", IIf(EmailEnabled = True, 1, 0))
            If EmailEnabled = True Then
                ' The e-mail object writes its own pairs. This works only because FunctionEMAIL=1
                ' has already been written, since the decoder forwards codes to the e-mail object
                ' only after EmailEnabled becomes True.
                Call Email.AppendProcessScript(CurrentBuffer)
            End If
            Call .Add2(CurrentBuffer, "FunctionEND", "EMAIL")

            ' Only the alert names are written. On decode each one is re-added with state 0.
            For lngLoop = 1 To mvarAlerts.Count
                Call .Add2(CurrentBuffer, "AlertName", mvarAlerts.Alerts(lngLoop).Name)
            Next lngLoop
            ' Each condition is written as a name pair immediately followed by its state pair. The
            ' decoder keeps the last name it saw and attaches it when the state arrives, so the
            ' two pairs must stay adjacent and in this order.
            For lngLoop = 1 To SaveConditions.Count
                Call .Add2(CurrentBuffer, "EXEC SAVE AlertName", SaveConditions.GetName(lngLoop))
                Call .Add2(CurrentBuffer, "EXEC SAVE AlertState", SaveConditions.GetState(lngLoop))
            Next

            For lngLoop = 1 To HTMLConditions.Count
                Call .Add2(CurrentBuffer, "EXEC HTML AlertName", HTMLConditions.GetName(lngLoop))
                Call .Add2(CurrentBuffer, "EXEC HTML AlertState", HTMLConditions.GetState(lngLoop))
            Next

            For lngLoop = 1 To PrintConditions.Count
                Call .Add2(CurrentBuffer, "EXEC PRINT AlertName", PrintConditions.GetName(lngLoop))
                Call .Add2(CurrentBuffer, "EXEC PRINT AlertState", PrintConditions.GetState(lngLoop))
            Next

            For lngLoop = 1 To PDFConditions.Count
                Call .Add2(CurrentBuffer, "EXEC PDF AlertName", PDFConditions.GetName(lngLoop))
                Call .Add2(CurrentBuffer, "EXEC PDF AlertState", PDFConditions.GetState(lngLoop))
            Next

            For lngLoop = 1 To OfficeConditions.Count
                Call .Add2(CurrentBuffer, "EXEC OFFICE AlertName", OfficeConditions.GetName(lngLoop))
                Call .Add2(CurrentBuffer, "EXEC OFFICE AlertState", OfficeConditions.GetState(lngLoop))
            Next

            For lngLoop = 1 To EmailConditions.Count
                Call .Add2(CurrentBuffer, "EXEC EMAIL AlertName", EmailConditions.GetName(lngLoop))
                Call .Add2(CurrentBuffer, "EXEC EMAIL AlertState", EmailConditions.GetState(lngLoop))
            Next

            ' The base class pairs go last. Any code not handled above reaches
            ' MyBase.DecodeProcessScript through the Case Else branch.
            Call MyBase.AppendProcessScript(CurrentBuffer)
        End With

    End Sub
    ''' <summary>
    ''' Applies one code/value pair from the script to the matching field. Value is a string that VB
    ''' converts implicitly into the field's type. Order-dependent codes (prompts, save filenames,
    ''' conditions, e-mail) build up state across successive calls.
    ''' </summary>
    Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        ' Holds the most recent condition name between calls on this object, until the matching
        ' AlertState code arrives and uses it.
        Static strTreeZone As String = ""

        ' A value that cannot be converted raises an error that is skipped, so the target field
        ' keeps its previous value. For example, "abc" sent for Exec Extract Mode leaves
        ' ExtractMode unchanged.
        On Error Resume Next
        Select Case Code
            ' Booleans accept the 1/0 integers written by AppendProcessScript, because VB converts
            ' the string "1" to True and "0" to False.
            Case "Function Extract" : ExtractEnabled = Value
            Case "Exec Filename" : Filename = Value
            Case "Exec Extract Mode" : ExtractMode = Value
            Case "Exec Extract Locked Cells" : ExtractLockedCells = Value
            Case "Exec Drill Path" : ExtractPath = Value
            Case "Exec Archive Save Name" : ExtractArchiveSaveName = Value
            Case "Exec Archive Save" : ExtractArchive = Value
            Case "Exec Archive Save Password"
                ExtractArchivePassword = oLibrary.PasswordDecode("<PASSWORD_KEY>", Value)
                ' The used flag is based on the encoded text, not on the decoded password: any
                ' non-empty stored value sets it to True.
                ExtractArchivePasswordUsed = (Value <> "")
            ' The inverse of the writer's mapping, so 0 gives True and 1 gives False.
            Case "Exec Archive Save Mode" : ExtractArchiveLastSaved = (Value = 0)

            Case "Exec User Language" : Language = Value
            Case "Exec Password" : Password = oLibrary.PasswordDecode("<PASSWORD_KEY>", Value)
            Case "Exec Logon Override Enabled" : LogonOverride = Value
            Case "Exec Logon Override UserName" : OverrideUserName = Value
            Case "Exec Logon Override Password" : OverridePassword = oLibrary.PasswordDecode("<PASSWORD_KEY>", Value)
            Case "Exec Is Report Desk" : IsReportDesk = Value
            Case "Exec Report Desk Node" : ReportDeskNodeID = Value
            Case "Exec Report Desk Path" : ReportDeskPath = Value
            Case "Exec Publish To Report Desk" : PublishEnabled = Value

            Case "Function EXEC PROMPT" : PromptEnabled = Value
            ' Each Prompt Code starts a new prompt: PromptCount goes up by one and all five arrays
            ' grow to match it before the code is stored. PromptCount is not reset here, so
            ' decoding continues from its current value.
            Case "Prompt Code"
                PromptCount = PromptCount + 1
                ReDim Preserve PromptCode(PromptCount)
                ReDim Preserve PromptFrom(PromptCount)
                ReDim Preserve PromptTo(PromptCount)
                ReDim Preserve PromptTypeFrom(PromptCount)
                ReDim Preserve PromptTypeTo(PromptCount)
                PromptCode(PromptCount) = Value
            ' These fill the prompt most recently opened by Prompt Code. If none has been opened
            ' yet, PromptCount is 0 and the write to index 0 either succeeds or is skipped,
            ' depending on whether the array exists.
            Case "Prompt Type From" : PromptTypeFrom(PromptCount) = Value
            Case "Prompt Type To" : PromptTypeTo(PromptCount) = Value
            Case "Prompt Value From" : PromptFrom(PromptCount) = Value
            Case "Prompt Value To" : PromptTo(PromptCount) = Value

            Case "Function EXEC SAVE" : SaveEnabled = Value
            ' Appends one filename. SaveCount only ever increases here, and ReDim Preserve keeps
            ' the names already stored.
            Case "Exec Save Filename"
                SaveCount = SaveCount + 1
                ReDim Preserve SaveFilenames(SaveCount)
                SaveFilenames(SaveCount) = Value

            Case "Function EXEC HTML" : HTMLEnabled = Value
            Case "Exec HTML Filename" : HTMLFilename = Value
            Case "Exec HTML Title" : HTMLTitle = Value
            Case "Exec HTML Include Drill Tree" : HTMLIncludeDrillTree = Value
            Case "Exec HTML Show Icons" : HTMLShowIcons = Value
            Case "Exec HTML Language" : HTMLLanguage = Value
            Case "Exec HTML Max Length" : HTMLMaxLength = Value
            Case "Exec HTML Header Filename" : HTMLHeaderFilename = Value
            Case "Exec HTML Header Enabled" : HTMLHeaderEnabled = Value
            Case "Exec HTML Header Display In Sep Frames" : HTMLHeaderDispSepFrame = Value
            Case "Exec HTML Header Height" : HTMLHeaderHeight = Value
            Case "Exec HTML Header Scrolling" : HTMLHeaderScrolling = Value
            Case "Exec HTML Footer Filename" : HTMLFooterFilename = Value
            Case "Exec HTML Footer Enabled" : HTMLFooterEnabled = Value
            Case "Exec HTML Footer Display In Sep Frames" : HTMLFooterDispSepFrame = Value
            Case "Exec HTML Footer Height" : HTMLFooterHeight = Value
            Case "Exec HTML Footer Scrolling" : HTMLFooterScrolling = Value
            Case "Exec HTML Output Selected Sheets" : HTMLOutputSelectedSheets = Value
            Case "Exec HTML Selected Sheets" : HTMLSheetSelections = Value
            Case "Exec HTML Selected Outputs" : HTMLDataSelections = Value

            Case "Function EXEC PRINT" : PrintEnabled = Value
            Case "Exec PRINT Printer Name" : PrintName = Value
            Case "Exec PRINT Output Selected Sheets" : PrintOutputSelectedSheets = Value
            Case "Exec PRINT Dont Output Title Page" : PrintDontOutputTitlePage = Value
            Case "Exec PRINT Selected Sheets" : PrintSheetSelections = Value
            Case "Exec PRINT Selected Outputs" : PrintDataSelections = Value

            Case "Function EXEC PDF" : PDFEnabled = Value
            Case "Exec PDF Filename" : PDFFilename = Value
            Case "Exec PDF Compression" : PDFCompression = Value
            Case "Exec PDF Dont Output Title Page" : PDFDontOutputTitlePage = Value
            Case "Exec PDF Output Selected Sheets" : PDFOutputSelectedSheets = Value
            Case "Exec PDF Selected Sheets" : PDFSheetSelections = Value
            Case "Exec PDF Selected Outputs" : PDFDataSelections = Value

            Case "Function EXEC OFFICE" : OfficeEnabled = Value
            Case "Exec OFFICE Filename" : OfficeFilename = Value
            Case "Exec OFFICE Include Cell Criteria" : OfficeIncludeCellCriteria = Value
            Case "Exec OFFICE Excel 5" : OfficeExcel5 = Value
            Case "Exec OFFICE Word 5" : OfficeWord5 = Value
            Case "Exec OFFICE Show Icons" : OfficeShowTreeIcons = Value
            Case "Exec OFFICE Show Tree" : OfficeShowTree = Value
            Case "Exec OFFICE Protect" : OfficeProtect = Value
            Case "Exec OFFICE Open" : OfficePasswordOpen = Value
            Case "Exec OFFICE Mod" : OfficePasswordModify = Value
            Case "Exec OFFICE Header Enabled" : OfficeHeaderEnabled = Value
            Case "Exec OFFICE Header Apply Formatting" : OfficeHeaderApplyFormatting = Value
            Case "Exec OFFICE Header Center" : OfficeHeaderCenter = Value
            Case "Exec OFFICE Header Left" : OfficeHeaderLeft = Value
            Case "Exec OFFICE Header Right" : OfficeHeaderRight = Value
            Case "Exec OFFICE Footer Enabled" : OfficeFooterEnabled = Value
            Case "Exec OFFICE Footer Apply Formatting" : OfficeFooterApplyFormatting = Value
            Case "Exec OFFICE Footer Center" : OfficeFooterCenter = Value
            Case "Exec OFFICE Footer Left" : OfficeFooterLeft = Value
            Case "Exec OFFICE Footer Right" : OfficeFooterRight = Value
            Case "Exec OFFICE Output Selected Sheets" : OfficeOutputSelectedSheets = Value
            Case "Exec OFFICE Selected Sheets" : OfficeSheetSelections = Value
            Case "Exec OFFICE Selected Outputs" : OfficeDataSelections = Value
            Case "Exec OFFICE Paper Size XL" : OfficePaperSizeXL = Value
            Case "Exec OFFICE Paper Size Word" : OfficePaperSizeWord = Value
            Case "Exec OFFICE Paper Landscape" : OfficePaperLandscape = Value


            ' Setting this before the e-mail pairs arrive is what lets the Case Else branch
            ' forward those pairs to Email.
            Case "FunctionEMAIL" : EmailEnabled = Value

            ' Each AlertName adds an entry to the alert store with state 0, growing the store as
            ' described in AddNew.
            Case "AlertName"
                Call mvarAlerts.AddNew(Value, 0)

            ' All six outputs share the single remembered name. A state pair therefore uses
            ' whichever name came just before it, whatever output that name belonged to.
            Case "EXEC HTML AlertName", "EXEC OFFICE AlertName", "EXEC PRINT AlertName", "EXEC PDF AlertName", "EXEC SAVE AlertName", "EXEC EMAIL AlertName"
                strTreeZone = Value

            ' Adds a condition to the HTML list using the remembered name, the received state and
            ' 0 as the third argument. The five lines below do the same for the other outputs.
            Case "EXEC HTML AlertState" : Call HTMLConditions.AddNew(strTreeZone, Value, 0)
            Case "EXEC OFFICE AlertState" : Call OfficeConditions.AddNew(strTreeZone, Value, 0)
            Case "EXEC PRINT AlertState" : Call PrintConditions.AddNew(strTreeZone, Value, 0)
            Case "EXEC PDF AlertState" : Call PDFConditions.AddNew(strTreeZone, Value, 0)
            Case "EXEC SAVE AlertState" : Call SaveConditions.AddNew(strTreeZone, Value, 0)
            Case "EXEC EMAIL AlertState" : Call EmailConditions.AddNew(strTreeZone, Value, 0)

            ' Unrecognised codes always go to the base class. They also go to the e-mail object,
            ' but only once FunctionEMAIL has enabled it.
            Case Else
                Call MyBase.DecodeProcessScript(Code, Value)
                If EmailEnabled = True Then Call Email.DecodeProcessScript(Code, Value)
        End Select

    End Sub
    ''' <summary>
    ''' Builds two parallel HTML columns: ProcessCounter holds the labels and Details holds the
    ''' values. Each row appends exactly one "&lt;br&gt;" to both, so the labels and values line up.
    ''' </summary>
    Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
        Dim lngLoop As Integer

        ' The base helper seeds ProcessCounter for this task. Details gets a matching row next, in
        ' the red title text.
        Call AppendProcessCounter(ProcessCounter)

        Details = Details & "<Font color = " & ConvertColorToColorCode(System.Drawing.Color.Red) & ">" & oGlobLang.TransMes("@VISION_WBOOK") & "</Font><br>"
        ' A Report Desk task shows its path and any other task shows its file, under the same
        ' filename label in both cases.
        If IsReportDesk = True Then
            ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@FILENAME") & "<br>"
            Details = Details & ReportDeskPath & "<Br>"
           Else
            ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@FILENAME") & "<br>"
            Details = Details & Filename & "<Br>"
        End If
        ' Adds one Save-as row per filename. With SaveCount = 2, two label rows and two value rows
        ' are added.
        If SaveEnabled = True Then
            For lngLoop = 1 To SaveCount
                ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@SAVE_AS") & "<br>"
                Details = Details & SaveFilenames(lngLoop) & "<Br>"
            Next
        End If

        If PrintEnabled = True Then
            ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@PRINTER") & "<br>"
            Details = Details & PrintName & "<Br>"
        End If
        If PDFEnabled = True Then
            ProcessCounter = ProcessCounter & "&nbsp;PDF<br>"
            Details = Details & PDFFilename & "<Br>"
        End If
        If HTMLEnabled = True Then
            ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@HTML") & "<br>"
            Details = Details & HTMLFilename & "<Br>"
        End If
        If OfficeEnabled = True Then
            ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@OFFICE") & "<br>"
            Details = Details & OfficeFilename & "<Br>"
        End If
        If EmailEnabled = True Then
            ' Walks only the TO addresses using the e-mail object's cursor (Find, then EOF and
            ' MoveNext), adding one row per address display name.
            Call Email.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO)
            Do While Email.Addresses_EOF = False
                ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@EMAIL_ADDRESS") & "<br>"
                Details = Details & Email.Addresses_DisplayName & "<Br>"
                Call Email.Addresses_MoveNext()
            Loop
        End If
        ' The trailing "<br>" on both strings separates this task's block from the next one.
        ProcessCounter = ProcessCounter & "<br>"
        Details = Details & "<br>"

    End Sub
    ''' <summary>
    ''' An HTML label: the translated task name in blue, followed by the Report Desk path or the
    ''' filename, matching the choice made in BuildProcessDetails.
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            If IsReportDesk = True Then

                Return "<Font color=" & ConvertColorToColorCode(System.Drawing.Color.Blue) & ">" & oGlobLang.TransMes(Name) & "</Font> - " & ReportDeskPath
            Else

                Return "<Font color=" & ConvertColorToColorCode(System.Drawing.Color.Blue) & ">" & oGlobLang.TransMes(Name) & "</Font> - " & Filename
            End If
        End Get
    End Property
    ''' <summary>
    ''' The plain-text form with no markup. It always appends Filename, even for Report Desk tasks.
    ''' </summary>
    Public Overrides ReadOnly Property UnformatedDescription() As String
        Get
            Return oGlobLang.TransMes(Name) & " - " & Filename
        End Get
    End Property
End Class
End Namespace
