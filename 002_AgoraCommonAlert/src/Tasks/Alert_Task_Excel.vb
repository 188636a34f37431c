' Holds the settings of an Excel workbook step in an alert task and converts them to and from a
' line-based "Code=Value" script. AppendProcessScript writes the workbook, logon and alert
' settings, then the base class's lines, then one block per enabled function (override, extract,
' macro, print, save, email, PDF), then the per-function condition lists. DecodeProcessScript
' receives those lines one at a time and rebuilds the same state. Several entries span two or more
' lines, so the decoder keeps pending values in class fields until the line that completes an
' entry arrives, which makes line order part of the format. The nested structures are growable
' 1-based lists, and BuildProcessDetails, Description and AppendProcessDebugScript render the same
' state for display.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports Agora.Engine

Namespace Tasks
''' <summary>
''' Every constructor passes the same message key, image path and Is_Excel type to the base, so the
''' three overloads differ only in which of Filename and OpenPassword they preset.
''' </summary>
Public Class Alert_Task_Excel
    Inherits Alert_Task_Process

    ''' <summary>
    ''' Scratch values for DecodeProcessScript: temp holds the name part of whichever multi-line
    ''' entry was seen last (alert, condition, save file, named range or scenario sheet), and key
    ''' holds a scenario tree key, until the closing line of that entry consumes them.
    ''' </summary>
    Dim temp, key As String
    ''' <summary>
    ''' Also a decode scratch value: either the named-range index from an "Index" line, or the
    ''' position returned by Macros.AddNew so that the ExcelMacroParam lines after it attach to the
    ''' most recent macro.
    ''' </summary>
    Dim TempIndex As Integer
    ''' <summary>
    ''' Pending tag for the next named range; it is only consumed when the matching "Value" line
    ''' arrives.
    ''' </summary>
    Dim Tag As String

#Region "Alert Structures"
    ''' <summary>
    ''' One alert name with its state, written to the script as an AlertName/AlertState pair.
    ''' </summary>
    Private Structure Alert_Data
        Dim Name As String
        Dim State As Integer
    End Structure
    ''' <summary>
    ''' Growable list used 1-based: slots 1..Count hold items and slot 0 is never filled.
    ''' </summary>
    Private Structure Alert_Store
        Dim Count As Integer 'Number of items in the collection
        Dim Max As Integer 'Maximum number of items as defined by the size of the array
        'Make room for 5 Alerts to start with, you can always increase it later...
        Dim Alerts() As Alert_Data

        ''' <summary>
        ''' ReDim Alerts(5) creates indices 0 through 5, so five items fit before the first growth;
        ''' any existing items are dropped.
        ''' </summary>
        Public Sub Clear()
            Count = 0
            Max = 5
            ReDim Alerts(Max)
        End Sub

        ''' <summary>
        ''' Grows in steps of five only when full. Example: after Clear, five calls fill slots 1..5;
        ''' the sixth sees Count = Max = 5, raises Max to 10, keeps slots 1..5 through ReDim
        ''' Preserve and writes slot 6.
        ''' </summary>
        Public Sub AddNew(ByVal Name As String, ByVal State As Integer)
            If Count = Max Then
                Max = Max + 5
                ReDim Preserve Alerts(Max)
            End If
            Count = Count + 1
            ' With on an array element of a structure type edits the stored element directly, not
            ' a copy.
            With Alerts(Count)
                .Name = Name
                .State = State
            End With
        End Sub
    End Structure
#End Region


#Region "Excel Save Data Structure"
    ''' <summary>
    ''' List of save-as targets, each a file name with a format number. Clear is not called by this
    ''' class, so on first use Count and Max are both zero and the first AddNew allocates the array
    ''' through ReDim Preserve on an unallocated array.
    ''' </summary>
    Public Structure Excel_Save
        Private Structure Excel_Save_Data
            Dim Filename As String
            Dim FileFormat As Integer
        End Structure

        Public Count As Integer
        Private Max As Integer
        Private Data() As Excel_Save_Data

        ''' <summary>
        ''' Items go in slots 1..Count, growing the array by five when Count reaches Max; Filename
        ''' and FileFormat read back by that same 1-based index.
        ''' </summary>
        Public Sub AddNew(ByVal Filename As String, ByVal FileFormat As Integer)
            If Count = Max Then
                Max = Max + 5
                ReDim Preserve Data(Max)
            End If
            Count = Count + 1
            Data(Count).Filename = Filename
            Data(Count).FileFormat = FileFormat
        End Sub

        Public Sub Clear()
            Count = 0
            Max = 5
            ReDim Data(Max)
        End Sub

        Public Function Filename(ByVal Index As Integer) As String
            Return Data(Index).Filename
        End Function

        Public Function FileFormat(ByVal Index As Integer) As Integer
            Return Data(Index).FileFormat
        End Function

        '**************************************************
        Private mvarFunctionSave As Boolean
        ''' <summary>
        ''' Decides whether the save block is written by AppendProcessScript at all; the list may
        ''' hold items while this is False, and then they are neither written nor shown in the debug
        ''' text.
        ''' </summary>
        Public Property FunctionSave() As Boolean
            Get
                FunctionSave = mvarFunctionSave
            End Get
            Set(ByVal Value As Boolean)
                mvarFunctionSave = Value
            End Set
        End Property
    End Structure
#End Region
#Region "Excel Macros Data Structure"
    ''' <summary>
    ''' One macro name with its own growable 1-based parameter list; instances live inside the
    ''' Excel_Macros array and are edited there in place.
    ''' </summary>
    Private Structure Excel_Macro_Parameters
        '**************************************************
        Private mvarName As String
        Public Property Name() As String
            Get
                Name = mvarName
            End Get
            Set(ByVal Value As String)
                mvarName = Value
            End Set
        End Property

        Public Count As Integer
        Private Max As Integer
        Private Parameters() As String

        ''' <summary>
        ''' The parameter array starts unallocated with Max zero, so the first call allocates slots
        ''' up to 5; later growth is in steps of five.
        ''' </summary>
        Public Sub AddNew(ByVal Parameter As String)
            If Count = Max Then
                Max = Max + 5
                ReDim Preserve Parameters(Max)
            End If
            Count = Count + 1
            Parameters(Count) = Parameter
        End Sub

        Public Function GetParameter(ByVal Index As Integer) As String
            GetParameter = Parameters(Index)
        End Function

        Public Sub Clear()
            Count = 0
            Max = 5
            ReDim Parameters(Max)
        End Sub
    End Structure
    ''' <summary>
    ''' List of macros to run; FunctionMacro decides whether AppendProcessScript writes the macro
    ''' block.
    ''' </summary>
    Public Structure Excel_Macros
        Public Count As Integer
        Private Max As Integer
        Private Data() As Excel_Macro_Parameters
        Dim FunctionMacro As Boolean

        ''' <summary>
        ''' Returns the new macro's 1-based position, which DecodeProcessScript stores in TempIndex
        ''' so the parameters that follow are added to this macro. Setting Name on Data(Count) works
        ''' because an array element of a structure type is updated in place.
        ''' </summary>
        Public Function AddNew(ByVal MacroName As String) As Integer
            If Count = Max Then
                Max = Max + 5
                ReDim Preserve Data(Max)
            End If
            Count = Count + 1
            Data(Count).Name = MacroName
            AddNew = Count
        End Function

        ''' <summary>
        ''' Index is a position returned by AddNew; the call reaches the stored element, so the
        ''' added parameter stays in the array.
        ''' </summary>
        Public Sub Parameter_AddNew(ByVal Param As String, ByVal Index As Integer)
            Data(Index).AddNew(Param)
        End Sub

        ''' <summary>
        ''' Empties that macro's parameters and reallocates its parameter array with room for five.
        ''' </summary>
        Public Sub Parameter_Clear(ByVal Index As Integer)
            Data(Index).Clear()
        End Sub

        Public Function Macro_GetName(ByVal Index As Integer) As String
            Macro_GetName = Data(Index).Name
        End Function

        Public Function Parameter_GetCount(ByVal Index As Integer) As Integer
            Parameter_GetCount = Data(Index).Count
        End Function

        ''' <summary>
        ''' Both indexes are 1-based: Index selects the macro and ParamIndex one of its parameters.
        ''' </summary>
        Public Function Parameter_GetParam(ByVal Index As Integer, ByVal ParamIndex As Integer) As String
            Parameter_GetParam = Data(Index).GetParameter(ParamIndex)
        End Function

        Public Sub Clear()
            Count = 0
            Max = 5
            ReDim Data(Max)
        End Sub
    End Structure
#End Region

#Region "Override Named Ranges Data Structure"
    ''' <summary>
    ''' Index and Tag are carried through the script unchanged; AppendProcessScript writes
    ''' NamedRange, Index, Tag and Value in that order, and the decoder adds the entry only on the
    ''' Value line.
    ''' </summary>
    Private Structure Excel_NamedRange
        Dim NamedRange As String
        Dim Value As String
        Dim Index As Integer
        Dim Tag As String
    End Structure
    ''' <summary>
    ''' Override list of named-range values; FunctionNamedRanges controls whether the entries are
    ''' written inside the override block.
    ''' </summary>
    Public Structure Excel_NamedRanges
        Public Count As Integer
        Private Max As Integer
        Private Ranges() As Excel_NamedRange
        '**************************************************
        Dim FunctionNamedRanges As Boolean

        ''' <summary>
        ''' Same growth rule as the other lists: capacity rises by five when Count equals Max, and
        ''' the new entry goes to slot Count after the increment.
        ''' </summary>
        Public Sub AddNew(ByVal NamedRange As String, ByVal Value As String, ByVal Index As Integer, ByVal Tag As String)
            If Count = Max Then
                Max = Max + 5
                ReDim Preserve Ranges(Max)
            End If
            Count = Count + 1
            Ranges(Count).Index = Index
            Ranges(Count).NamedRange = NamedRange
            Ranges(Count).Tag = Tag
            Ranges(Count).Value = Value
        End Sub

        Public Sub Clear()
            Count = 0
            Max = 5
            ReDim Ranges(Max)
        End Sub

        Public Function Get_NamedRange(ByVal Index As Integer) As String
            Get_NamedRange = Ranges(Index).NamedRange
        End Function

        Public Function Get_Value(ByVal Index As Integer) As String
            Get_Value = Ranges(Index).Value
        End Function

        Public Function Get_Index(ByVal Index As Integer) As Integer
            Get_Index = Ranges(Index).Index
        End Function

        Public Function Get_Tag(ByVal Index As Integer) As String
            Get_Tag = Ranges(Index).Tag
        End Function
    End Structure
#End Region

#Region "Override Scenario Data Structure"
    ''' <summary>
    ''' One scenario choice for a sheet; TreeKey is written as ScenarioKey between the ScenarioSheet
    ''' and Scenario lines.
    ''' </summary>
    Private Structure Excel_Scenario
        Dim SheetName As String
        Dim Scenario As String
        Dim TreeKey As String
    End Structure
    ''' <summary>
    ''' Override list of scenarios; FunctionScenarios controls whether they are written inside the
    ''' override block.
    ''' </summary>
    Public Structure Excel_Scenarios
        Public Count As Integer
        Private Max As Integer
        Private Data() As Excel_Scenario
        '*****************************
        Dim FunctionScenarios As Boolean


        ''' <summary>
        ''' Parameter order is SheetName, Scenario, TreeKey, and the decoder calls it as
        ''' AddNew(temp, Value, key), with temp taken from ScenarioSheet and key from ScenarioKey.
        ''' </summary>
        Public Sub AddNew(ByVal SheetName As String, ByVal Scenario As String, ByVal TreeKey As String)
            If Count = Max Then
                Max = Max + 5
                ReDim Preserve Data(Max)
            End If
            Count = Count + 1
            Data(Count).Scenario = Scenario
            Data(Count).SheetName = SheetName
            Data(Count).TreeKey = TreeKey
        End Sub

        Public Sub Clear()
            Count = 0
            Max = 5
            ReDim Data(Max)
        End Sub

        Public Function Get_SheetName(ByVal Index As Integer) As String
            Get_SheetName = Data(Index).SheetName
        End Function

        Public Function Get_Scenario(ByVal Index As Integer) As String
            Get_Scenario = Data(Index).Scenario
        End Function

        Public Function Get_TreeKey(ByVal Index As Integer) As String
            Get_TreeKey = Data(Index).TreeKey
        End Function
    End Structure
#End Region

#Region "Attributes"
    ''' <summary>
    ''' Alerts written as AlertName/AlertState pairs before the base class lines; reached from
    ''' outside only through the Alerts_ methods.
    ''' </summary>
    Private mvarAlerts As Alert_Store
    '**************************************************
    Private mvarFilename As String
    Public Property Filename() As String
        Get
            Filename = mvarFilename
        End Get
        Set(ByVal Value As String)
            mvarFilename = Value
        End Set
    End Property
    '**************************************************
    Private mvarPassword As String
    Public Property OpenPassword() As String
        Get
            OpenPassword = mvarPassword
        End Get
        Set(ByVal Value As String)
            mvarPassword = Value
        End Set
    End Property
    '**************************************************
    Private mvarModPassword As String
    Public Property ModPassword() As String
        Get
            ModPassword = mvarModPassword
        End Get
        Set(ByVal Value As String)
            mvarModPassword = Value
        End Set
    End Property
    '**************************************************
    Private mvarXLUID As String
    Public Property XL_UID() As String
        Get
            XL_UID = mvarXLUID
        End Get
        Set(ByVal Value As String)
            mvarXLUID = Value
        End Set
    End Property
    '**************************************************
    Private mvarXLPWD As String
    Public Property XL_PWD() As String
        Get
            XL_PWD = mvarXLPWD
        End Get
        Set(ByVal Value As String)
            mvarXLPWD = Value
        End Set
    End Property
    '**************************************************
    Private mvarSunUID As String
    Public Property Sun_UID() As String
        Get
            Sun_UID = mvarSunUID
        End Get
        Set(ByVal Value As String)
            mvarSunUID = Value
        End Set
    End Property
    '**************************************************
    Private mvarSunPWD As String
    Public Property Sun_PWD() As String
        Get
            Sun_PWD = mvarSunPWD
        End Get
        Set(ByVal Value As String)
            mvarSunPWD = Value
        End Set
    End Property
    '**************************************************
    Private mvarOfflineFormulas As Boolean
    Public Property OfflineFormulas() As Boolean
        Get
            OfflineFormulas = mvarOfflineFormulas
        End Get
        Set(ByVal Value As Boolean)
            mvarOfflineFormulas = Value
        End Set
    End Property
    '**************************************************
    Private mvarClearAlerts As Boolean
    Public Property ClearAlerts() As Boolean
        Get
            ClearAlerts = mvarClearAlerts
        End Get
        Set(ByVal Value As Boolean)
            mvarClearAlerts = Value
        End Set
    End Property
    '**************************************************
    Private mvarUseUserIDAndPWD As Boolean
    Public Property UseUserIDAndPWD() As Boolean
        Get
            UseUserIDAndPWD = mvarUseUserIDAndPWD
        End Get
        Set(ByVal Value As Boolean)
            mvarUseUserIDAndPWD = Value
        End Set
    End Property
    '**************************************************
    Private mvarFunctionExtract As Boolean
    Public Property FunctionExtract() As Boolean
        Get
            FunctionExtract = mvarFunctionExtract
        End Get
        Set(ByVal Value As Boolean)
            mvarFunctionExtract = Value
        End Set
    End Property
    '**************************************************
    Private mvarLanguage As Integer
    Public Property Language() As Integer
        Get
            Language = mvarLanguage
        End Get
        Set(ByVal Value As Integer)
            mvarLanguage = Value
        End Set
    End Property
    '**************************************************
    Public LogonOverride As Boolean
    ''' <summary>
    ''' Together with LogonOverride, written by plain concatenation, so the Boolean appears as True
    ''' or False in the script; only the password is encoded.
    ''' </summary>
    Public OverrideUserName As String
    Public OverridePassword As String
    '**************************************************
    Public IsReportDesk As Boolean
    ''' <summary>
    ''' When IsReportDesk is True, ReportDeskPath replaces Filename in Description and
    ''' BuildProcessDetails. These fields and PublishEnabled are written as True/False or raw text
    ''' and read back without a 1/0 check.
    ''' </summary>
    Public ReportDeskNodeID As String
    Public ReportDeskPath As String
    Public PublishEnabled As Boolean
    '**************************************************
    Private mvarPrintPages As String
    ''' <summary>
    ''' Page list made of entries that each end with ";", for example "1-2;5;". AppendProcessScript
    ''' writes it as "{1-2},{5}," and DecodePages turns that back; text after the last ";" is not
    ''' written.
    ''' </summary>
    Public Property Print_PrintPages() As String
        Get
            Print_PrintPages = mvarPrintPages
        End Get
        Set(ByVal Value As String)
            mvarPrintPages = Value
        End Set
    End Property
    '**************************************************
    Private mvarPrinter As String
    Public Property Print_Printer() As String
        Get
            Print_Printer = mvarPrinter
        End Get
        Set(ByVal Value As String)
            mvarPrinter = Value
        End Set
    End Property
    '**************************************************
    Private mvarFunctionPrint As Boolean
    Public Property FunctionPrint() As Boolean
        Get
            FunctionPrint = mvarFunctionPrint
        End Get
        Set(ByVal Value As Boolean)
            mvarFunctionPrint = Value
        End Set
    End Property
    '**************************************************
    Private mvarPrintSelected As Boolean
    Public Property Print_PrintSelected() As Boolean
        Get
            Print_PrintSelected = mvarPrintSelected
        End Get
        Set(ByVal Value As Boolean)
            mvarPrintSelected = Value
        End Set
    End Property
    '**************************************************
    Public Print_Conditions As Alert_Task_Conditions
    ''' <summary>
    ''' Save, Macros and the override lists are structure fields, so calls such as Save.AddNew act
    ''' on the field stored in this object. Copying one to a local variable copies Count and Max but
    ''' shares the same array.
    ''' </summary>
    Public Save As Excel_Save
    Public Save_Conditions As Alert_Task_Conditions
    Public Email As Alert_EMail
    ''' <summary>
    ''' Must be True before email lines are decoded, because DecodeProcessScript forwards unmatched
    ''' codes to Email only while this flag is set.
    ''' </summary>
    Private mvarFunctionEmail As Boolean
    Public Property FunctionEmail() As Boolean
        Get
            FunctionEmail = mvarFunctionEmail
        End Get
        Set(ByVal Value As Boolean)
            mvarFunctionEmail = Value
        End Set
    End Property
    Public Email_Conditions As Alert_Task_Conditions
    Public Macros As Excel_Macros
    Public Macro_Conditions As Alert_Task_Conditions
    Public OverrideNamedRanges As Excel_NamedRanges
    Public OverrideScenarios As Excel_Scenarios
    Public functionOverride As Boolean
    '**************************************************
    Public PDFEnabled As Boolean
    ''' <summary>
    ''' Created at its declaration, unlike the other four condition lists, which each constructor
    ''' creates.
    ''' </summary>
    Public PDFConditions As New Alert_Task_Conditions
    Public PDFFilename As String
    ''' <summary>
    ''' Kept in plain form here; encoded with PasswordCode when written and decoded with
    ''' PasswordDecode when read, as is PDFPasswordEdit.
    ''' </summary>
    Public PDFPasswordOpen As String
    Public PDFPasswordEdit As String
    ''' <summary>
    ''' Written and read as a whole number; non-numeric text makes CInt throw on decode.
    ''' </summary>
    Public PDFPermissions As Integer
    Public PDFPrintSelect As Boolean
    Public PDFSelectedSheets As String
#End Region

#Region "Methods"
    ''' <summary>
    ''' Leaves Save, Macros and the override lists unallocated; the first AddNew on each one
    ''' allocates it.
    ''' </summary>
    Public Sub New()
        MyBase.New("@EXCEL_WBOOK", "Images/ExcelProcess.gif", Alert_Task_Process.ProcessTypes.Is_Excel)
        mvarAlerts.Clear()
        Print_Conditions = New Alert_Task_Conditions
        Save_Conditions = New Alert_Task_Conditions
        Email_Conditions = New Alert_Task_Conditions
        Macro_Conditions = New Alert_Task_Conditions
    End Sub

    ''' <summary>
    ''' Same setup as the parameterless constructor, with the workbook file name preset.
    ''' </summary>
    Public Sub New(ByVal Filename As String)
        MyBase.New("@EXCEL_WBOOK", "Images/ExcelProcess.gif", Alert_Task_Process.ProcessTypes.Is_Excel)
        mvarFilename = Filename
        mvarAlerts.Clear()
        Print_Conditions = New Alert_Task_Conditions
        Save_Conditions = New Alert_Task_Conditions
        Email_Conditions = New Alert_Task_Conditions
        Macro_Conditions = New Alert_Task_Conditions
    End Sub

    ''' <summary>
    ''' Same setup again, with both the file name and the open password preset.
    ''' </summary>
    Public Sub New(ByVal Filename As String, ByVal Password As String)
        MyBase.New("@EXCEL_WBOOK", "Images/ExcelProcess.gif", Alert_Task_Process.ProcessTypes.Is_Excel)
        mvarFilename = Filename
        mvarPassword = Password
        mvarAlerts.Clear()
        Print_Conditions = New Alert_Task_Conditions
        Save_Conditions = New Alert_Task_Conditions
        Email_Conditions = New Alert_Task_Conditions
        Macro_Conditions = New Alert_Task_Conditions
    End Sub

    ''' <summary>
    ''' Builds a readable dump for diagnosis rather than the parseable script: passwords are left
    ''' out, macros show only their parameter count, and the base class's part goes last. Each block
    ''' header is written even when its function is off.
    ''' </summary>
    Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        Dim I As Integer

        CurrentBuffer = CurrentBuffer & "Filename = " & Filename & vbCrLf
        CurrentBuffer = CurrentBuffer & "XL User ID = " & XL_UID & vbCrLf
        CurrentBuffer = CurrentBuffer & "Sun User ID = " & Sun_UID & vbCrLf
        CurrentBuffer = CurrentBuffer & "Language = " & Language & vbCrLf
        '*****
        CurrentBuffer += "**** Function Extract = " & IIf(FunctionExtract, "Yes", "No") & " ****" & vbCrLf
        If FunctionExtract Then
            CurrentBuffer += "Offline Formulas = " & IIf(OfflineFormulas, "Yes", "No") & vbCrLf
            CurrentBuffer += "Clear Alerts = " & IIf(ClearAlerts, "Yes", "No") & vbCrLf & vbCrLf
        End If
        CurrentBuffer += "**** Function Save = " & IIf(Save.FunctionSave, "Yes", "No") & " ****" & vbCrLf
        If Save.FunctionSave Then
            CurrentBuffer = CurrentBuffer & "Save Count = " & Save.Count & vbCrLf
            For I = 1 To Save.Count
                CurrentBuffer = CurrentBuffer & "Save As : " & Save.Filename(I) & ", Type = " & Save.FileFormat(I) & vbCrLf
            Next
        End If
        '*****
        CurrentBuffer += "**** Function Email = " & IIf(FunctionEmail, "Yes", "No") & " ****" & vbCrLf
        If FunctionEmail Then
            ' Email adds its own lines only when FunctionEmail is set; the header above is written
            ' either way.
            Email.AppendProcessDebugScript(CurrentBuffer)
        End If
        '*****
        CurrentBuffer += "**** Function Print = " & IIf(FunctionPrint, "Yes", "No") & " ****" & vbCrLf
        If FunctionPrint Then
            CurrentBuffer = CurrentBuffer & "Printer = " & mvarPrinter & vbCrLf
            CurrentBuffer += "Printer Selected Sheets = " & IIf(mvarPrintSelected, "Yes", "No") & vbCrLf
            CurrentBuffer = CurrentBuffer & "Print Pages = " & mvarPrintPages & vbCrLf
        End If
        '*****
        CurrentBuffer += "**** Function Macro = " & IIf(Macros.FunctionMacro, "Yes", "No") & " ****" & vbCrLf
        If Macros.FunctionMacro Then
            CurrentBuffer = CurrentBuffer & "Macro Count = " & Macros.Count & vbCrLf
            For I = 1 To Macros.Count
                CurrentBuffer = CurrentBuffer & "Macro Name = " & Macros.Macro_GetName(I) & vbCrLf
                CurrentBuffer = CurrentBuffer & "Parameter Count = " & Macros.Parameter_GetCount(I) & vbCrLf
            Next
        End If
        '*****
        CurrentBuffer += "**** Function Override = " & IIf(functionOverride, "Yes", "No") & " ****" & vbCrLf
        CurrentBuffer += "Function Named Ranges = " & IIf(OverrideNamedRanges.FunctionNamedRanges, "Yes", "No") & vbCrLf
        If OverrideNamedRanges.FunctionNamedRanges Then
            CurrentBuffer = CurrentBuffer & "Named Ranges Count = " & OverrideNamedRanges.Count & vbCrLf
            For I = 1 To OverrideNamedRanges.Count
                CurrentBuffer = CurrentBuffer & "Named Range (" & I & ") Name = " & OverrideNamedRanges.Get_NamedRange(I) & vbCrLf
                CurrentBuffer = CurrentBuffer & "Named Range (" & I & ") Value = " & OverrideNamedRanges.Get_Value(I) & vbCrLf
            Next
        End If
        '*****
        CurrentBuffer += "Function Scenarios = " & IIf(OverrideScenarios.FunctionScenarios, "Yes", "No") & vbCrLf
        If OverrideScenarios.FunctionScenarios Then
            CurrentBuffer = CurrentBuffer & "Scen Count = " & OverrideScenarios.Count & vbCrLf
            For I = 1 To OverrideScenarios.Count
                CurrentBuffer = CurrentBuffer & "Sheet Name = " & OverrideScenarios.Get_SheetName(I) & vbCrLf
                CurrentBuffer = CurrentBuffer & "Scenario = " & OverrideScenarios.Get_Scenario(I) & vbCrLf
            Next
        End If
        '*****
        MyBase.AppendProcessDebugScript(CurrentBuffer)
    End Sub

    ''' <summary>
    ''' Writes the parseable script. Order matters for DecodeProcessScript: paired lines are written
    ''' name-first so the decoder's scratch fields are set before the completing line,
    ''' FunctionEMAIL=1 comes before Email's own lines, and each function block sits between a start
    ''' marker and a FunctionEXCEL_END or FunctionEND marker.
    ''' </summary>
    Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        Dim n, O As Integer
        Dim TempPages As String
        Dim TempBuff() As String

        CurrentBuffer = CurrentBuffer & "ExcelBookName=" & Filename & vbCrLf
        CurrentBuffer = CurrentBuffer & "Clear Alerts=" & IIf(ClearAlerts, 1, 0) & vbCrLf
        CurrentBuffer = CurrentBuffer & "Use User ID PWD=" & IIf(UseUserIDAndPWD, 1, 0) & vbCrLf
        CurrentBuffer = CurrentBuffer & "VisionXLUID=" & XL_UID & vbCrLf
        ' Each password passes through oLibrary.PasswordCode with the same key name that
        ' DecodeProcessScript gives to PasswordDecode, so the two sides must stay in step.
        CurrentBuffer = CurrentBuffer & "VisionXLPWD=" & oLibrary.PasswordCode("PASSWORD_CODE_KEY", XL_PWD) & vbCrLf
        CurrentBuffer = CurrentBuffer & "SunUID=" & Sun_UID & vbCrLf
        CurrentBuffer = CurrentBuffer & "SunPWD=" & oLibrary.PasswordCode("PASSWORD_CODE_KEY", Sun_PWD) & vbCrLf
        CurrentBuffer = CurrentBuffer & "Offline Formulas=" & IIf(OfflineFormulas, 1, 0) & vbCrLf
        CurrentBuffer = CurrentBuffer & "ExcelPassword=" & oLibrary.PasswordCode("PASSWORD_CODE_KEY", OpenPassword) & vbCrLf
        CurrentBuffer = CurrentBuffer & "ExcelModPassword=" & oLibrary.PasswordCode("PASSWORD_CODE_KEY", ModPassword) & vbCrLf
        ' Unlike the 1/0 flags above, these Boolean fields are concatenated directly and so appear
        ' as True or False.
        CurrentBuffer = CurrentBuffer & "Excel Logon Override Enabled=" & LogonOverride & vbCrLf
        CurrentBuffer = CurrentBuffer & "Excel Logon Override UserName=" & OverrideUserName & vbCrLf
        CurrentBuffer = CurrentBuffer & "Excel Logon Override Password=" & oLibrary.PasswordCode("PASSWORD_CODE_KEY", OverridePassword) & vbCrLf
        CurrentBuffer = CurrentBuffer & "Excel Is Report Desk=" & IsReportDesk & vbCrLf
        CurrentBuffer = CurrentBuffer & "Excel Report Desk Node=" & ReportDeskNodeID & vbCrLf
        CurrentBuffer = CurrentBuffer & "Excel Report Desk Path=" & ReportDeskPath & vbCrLf
        CurrentBuffer = CurrentBuffer & "Excel Publish To Report Desk=" & PublishEnabled & vbCrLf
        ' Each AlertName is written before its AlertState because the decoder adds the alert on
        ' the state line.
        For n = 1 To mvarAlerts.Count
            CurrentBuffer = CurrentBuffer & "AlertName=" & mvarAlerts.Alerts(n).Name & vbCrLf
            CurrentBuffer = CurrentBuffer & "AlertState=" & mvarAlerts.Alerts(n).State & vbCrLf
        Next
        ' The base class's lines sit between the alerts and the function blocks.
        MyBase.AppendProcessScript(CurrentBuffer)
        ' The override block is written only when functionOverride is set; DoNamedRanges and
        ' DoScenarios record the inner flags, and each list is written only if its own flag is on.
        If functionOverride Then
            CurrentBuffer += "FunctionEXCEL_OVERRIDE=1" & vbCrLf
            CurrentBuffer += "DoNamedRanges=" & IIf(OverrideNamedRanges.FunctionNamedRanges, 1, 0) & vbCrLf
            CurrentBuffer += "DoScenarios=" & IIf(OverrideScenarios.FunctionScenarios, 1, 0) & vbCrLf
            If OverrideNamedRanges.FunctionNamedRanges Then
                For n = 1 To OverrideNamedRanges.Count
                    CurrentBuffer = CurrentBuffer & "NamedRange=" & OverrideNamedRanges.Get_NamedRange(n) & vbCrLf
                    CurrentBuffer = CurrentBuffer & "Index=" & OverrideNamedRanges.Get_Index(n) & vbCrLf
                    CurrentBuffer = CurrentBuffer & "Tag=" & OverrideNamedRanges.Get_Tag(n) & vbCrLf
                    CurrentBuffer = CurrentBuffer & "Value=" & OverrideNamedRanges.Get_Value(n) & vbCrLf
                Next
            End If
            If OverrideScenarios.FunctionScenarios Then
                For n = 1 To OverrideScenarios.Count
                    CurrentBuffer = CurrentBuffer & "ScenarioSheet=" & OverrideScenarios.Get_SheetName(n) & vbCrLf
                    CurrentBuffer = CurrentBuffer & "ScenarioKey=" & OverrideScenarios.Get_TreeKey(n) & vbCrLf
                    CurrentBuffer = CurrentBuffer & "Scenario=" & OverrideScenarios.Get_Scenario(n) & vbCrLf
                Next
            End If
            CurrentBuffer += "FunctionEXCEL_END=OVERRIDE" & vbCrLf
        End If
        '*** Extract ***
        If FunctionExtract Then
            ' Extract carries no settings of its own, only start and end markers; the decoder just
            ' sets FunctionExtract.
            CurrentBuffer += "FunctionEXCEL_EXTRACT=1" & vbCrLf
            CurrentBuffer += "FunctionEXCEL_END=EXTRACT" & vbCrLf
        End If
        '*****
        If Macros.FunctionMacro Then
            CurrentBuffer += "FunctionEXCEL_MACRO=1" & vbCrLf
            ' Each macro's parameters follow its name and end with ExcelMacroParamEND repeating
            ' the name; the decoder has no case for that end line, so it falls through to the base
            ' class.
            For n = 1 To Macros.Count
                CurrentBuffer += "ExcelMacroName=" & Macros.Macro_GetName(n) & vbCrLf
                For O = 1 To Macros.Parameter_GetCount(n)
                    CurrentBuffer += "ExcelMacroParam=" & Macros.Parameter_GetParam(n, O) & vbCrLf
                Next
                CurrentBuffer += "ExcelMacroParamEND=" & Macros.Macro_GetName(n) & vbCrLf
            Next
            CurrentBuffer += "FunctionEXCEL_END=MACRO" & vbCrLf
        End If
        If FunctionPrint Then
            CurrentBuffer += "FunctionPRINT=1" & vbCrLf
            CurrentBuffer += "Printer=" & Print_Printer & vbCrLf
            ' Split on ";" leaves an empty last element for a list ending in ";", and the loop
            ' stops at Length - 2 to skip it. Example: "1-2;5;" splits to "1-2", "5", "" and
            ' becomes "{1-2},{5},". An empty page string splits to one element, so nothing is
            ' written.
            TempBuff = Split(Print_PrintPages, ";")
            TempPages = ""
            For n = 0 To TempBuff.Length - 2
                TempPages += "{" & TempBuff(n) & "},"
            Next
            CurrentBuffer += "PrintPages=" & TempPages & vbCrLf
            CurrentBuffer += "PrintSelected=" & IIf(Print_PrintSelected, "1", "0") & vbCrLf
            CurrentBuffer += "FunctionEND=PRINTER" & vbCrLf
        End If
        '*** Save ***
        If Save.FunctionSave Then
            CurrentBuffer += "FunctionSAVE=1" & vbCrLf
            For n = 1 To Save.Count
                CurrentBuffer += "SaveFileDir=" & Save.Filename(n) & vbCrLf
                ' The format number is written one higher than stored: + binds tighter than &, so
                ' 0 is written as "SaveFormat=1", and the decoder subtracts one again.
                CurrentBuffer += "SaveFormat=" & Save.FileFormat(n) + 1 & vbCrLf
            Next
            CurrentBuffer += "FunctionEND=SAVE" & vbCrLf
        End If
        If FunctionEmail Then
            CurrentBuffer += "FunctionEMAIL=1" & vbCrLf
            ' Email's own lines sit between FunctionEMAIL=1 and FunctionEND=EMAIL.
            Email.AppendProcessScript(CurrentBuffer)
            CurrentBuffer += "FunctionEND=EMAIL" & vbCrLf
        End If
        If PDFEnabled Then
            CurrentBuffer += "FunctionPDF=1" & vbCrLf
            CurrentBuffer += "PDF Filename=" & PDFFilename & vbCrLf
            CurrentBuffer += "PDF Password Open=" & oLibrary.PasswordCode("PASSWORD_CODE_KEY", PDFPasswordOpen) & vbCrLf
            CurrentBuffer += "PDF Password Edit=" & oLibrary.PasswordCode("PASSWORD_CODE_KEY", PDFPasswordEdit) & vbCrLf
            CurrentBuffer += "PDF Permissions=" & PDFPermissions & vbCrLf
            CurrentBuffer += "PDF Print Selected=" & IIf(PDFPrintSelect, 1, 0) & vbCrLf
            CurrentBuffer += "PDF Selected Sheets=" & PDFSelectedSheets & vbCrLf
            CurrentBuffer += "FunctionEND=PDF" & vbCrLf
        End If
        ' Condition lists come after all function blocks, each as a name line then a state line,
        ' with a prefix naming its function; the decoder rebuilds them with a third argument of 0.
        For n = 1 To Print_Conditions.Count
            CurrentBuffer = CurrentBuffer & "PRINTAlertName=" & Print_Conditions.GetName(n) & vbCrLf
            CurrentBuffer = CurrentBuffer & "PRINTAlertState=" & Print_Conditions.GetState(n) & vbCrLf
        Next
        For n = 1 To Save_Conditions.Count
            CurrentBuffer = CurrentBuffer & "SAVEAlertName=" & Save_Conditions.GetName(n) & vbCrLf
            CurrentBuffer = CurrentBuffer & "SAVEAlertState=" & Save_Conditions.GetState(n) & vbCrLf
        Next
        For n = 1 To Email_Conditions.Count
            CurrentBuffer = CurrentBuffer & "EMAILAlertName=" & Email_Conditions.GetName(n) & vbCrLf
            CurrentBuffer = CurrentBuffer & "EMAILAlertState=" & Email_Conditions.GetState(n) & vbCrLf
        Next
        For n = 1 To Macro_Conditions.Count
            CurrentBuffer = CurrentBuffer & "MACROAlertName=" & Macro_Conditions.GetName(n) & vbCrLf
            CurrentBuffer = CurrentBuffer & "MACROAlertState=" & Macro_Conditions.GetState(n) & vbCrLf
        Next
        For n = 1 To PDFConditions.Count
            CurrentBuffer = CurrentBuffer & "PDFAlertName=" & PDFConditions.GetName(n) & vbCrLf
            CurrentBuffer = CurrentBuffer & "PDFAlertState=" & PDFConditions.GetState(n) & vbCrLf
        Next
        ' Language is the last line written.
        CurrentBuffer = CurrentBuffer & "ExcelUserLanguage=" & Language & vbCrLf
    End Sub

    ''' <summary>
    ''' Reverses the print-page encoding: splits on ",", skips the empty element after the trailing
    ''' comma, strips braces and ends each entry with ";". Example: "{1-2},{5}," gives "1-2;5;". It
    ''' appends to the current Print_PrintPages rather than replacing it, so an existing value stays
    ''' in front.
    ''' </summary>
    Private Sub DecodePages(ByVal buff As String)
        Dim n As Integer
        Dim TempBuff() As String

        TempBuff = Split(buff, ",")
        For n = 0 To TempBuff.Length - 2
            Print_PrintPages = Print_PrintPages & Replace(Replace(TempBuff(n), "{", ""), "}", "") & ";"
        Next
    End Sub

    ''' <summary>
    ''' Handles one Code/Value pair per call and relies on the order AppendProcessScript writes.
    ''' Entries spanning several lines are staged in temp, key, TempIndex and Tag and added on their
    ''' last line; a completing line that arrives without its earlier lines reuses whatever those
    ''' fields last held. Codes matched here never reach the base class or Email.
    ''' </summary>
    Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        Select Case Code
            ' The start marker only sets functionOverride; the FunctionEXCEL_END lines fall
            ' through to Case Else.
            Case "FunctionEXCEL_OVERRIDE"
                functionOverride = True
            Case "DoNamedRanges"
                OverrideNamedRanges.FunctionNamedRanges = (Value = "1")
            Case "DoScenarios"
                OverrideScenarios.FunctionScenarios = (Value = "1")
            Case "ScenarioSheet"
                temp = Value
            Case "ScenarioKey"
                key = Value
            ' The Scenario line completes an entry using the sheet staged in temp and the tree key
            ' staged in key.
            Case "Scenario"
                OverrideScenarios.AddNew(temp, Value, key)
            Case "NamedRange"
                temp = Value
            Case "Index"
                ' CInt throws on non-numeric text; the same holds for every CInt and CDbl
                ' conversion below.
                TempIndex = CInt(Value)
            Case "Tag"
                Tag = Value
            ' The Value line completes a named range with the name, index and tag staged above.
            Case "Value"
                OverrideNamedRanges.AddNew(temp, Value, TempIndex, Tag)
            Case "Excel Logon Override Enabled"
                ' Value is "True" or "False" as written by AppendProcessScript; with Option Strict
                ' Off the string converts implicitly, and text that is neither a Boolean word nor
                ' a number makes the conversion throw.
                LogonOverride = Value
            Case "Excel Logon Override UserName"
                OverrideUserName = Value
            Case "Excel Logon Override Password"
                OverridePassword = oLibrary.PasswordDecode("PASSWORD_CODE_KEY", Value)
            Case "Excel Is Report Desk"
                IsReportDesk = Value
            Case "Excel Report Desk Node"
                ReportDeskNodeID = Value
            Case "Excel Report Desk Path"
                ReportDeskPath = Value
            Case "Excel Publish To Report Desk"
                PublishEnabled = Value
            Case "AlertName"
                temp = Value
            Case "AlertState"
                mvarAlerts.AddNew(temp, CInt(Value))
            Case "FunctionEXCEL_EXTRACT"
                FunctionExtract = True
            Case "FunctionEXCEL_MACRO"
                Macros.FunctionMacro = True
            Case "ExcelMacroName"
                ' Remembers the new macro's position so the ExcelMacroParam lines after it are
                ' added to this macro.
                TempIndex = Macros.AddNew(Value)
            Case "ExcelMacroParam"
                Macros.Parameter_AddNew(Value, TempIndex)
            Case "FunctionPRINT"
                FunctionPrint = True
            Case "Printer"
                Print_Printer = Value
            Case "PrintSelected"
                ' CBool accepts the "1" or "0" written by AppendProcessScript as well as True or
                ' False.
                Print_PrintSelected = CBool(Value)
            Case "PrintPages"
                ' Appends to the current page list rather than replacing it.
                DecodePages(Value)
            Case "FunctionSAVE"
                Save.FunctionSave = True
            Case "SaveFileDir"
                temp = Value
            Case "SaveFormat"
                ' Undoes the +1 applied on writing: "SaveFormat=1" stores format 0 for the file
                ' name staged in temp. CDbl is applied first, so CInt rounds any decimal part.
                Save.AddNew(temp, CInt(CDbl(Value) - 1))
            Case "FunctionPDF"
                ' The written "1" converts to True through implicit conversion, as does the PDF
                ' Print Selected value.
                PDFEnabled = Value
            Case "PDF Filename"
                PDFFilename = Value
            Case "PDF Password Open"
                PDFPasswordOpen = oLibrary.PasswordDecode("PASSWORD_CODE_KEY", Value)
            Case "PDF Password Edit"
                PDFPasswordEdit = oLibrary.PasswordDecode("PASSWORD_CODE_KEY", Value)
            Case "PDF Permissions"
                PDFPermissions = CInt(Value)
            Case "PDF Print Selected"
                PDFPrintSelect = Value
            Case "PDF Selected Sheets"
                PDFSelectedSheets = Value
            Case "FunctionEMAIL"
                FunctionEmail = True
            Case "Offline Formulas"
                OfflineFormulas = (Value = "1")
            Case "Clear Alerts"
                ClearAlerts = (Value = "1")
            Case "Use User ID PWD"
                UseUserIDAndPWD = (Value = "1")
            Case "VisionXLUID"
                XL_UID = Value
            Case "VisionXLPWD"
                XL_PWD = oLibrary.PasswordDecode("PASSWORD_CODE_KEY", Value)
            Case "SunUID"
                Sun_UID = Value
            Case "SunPWD"
                Sun_PWD = oLibrary.PasswordDecode("PASSWORD_CODE_KEY", Value)
            Case "ExcelBookName"
                Filename = Value
            Case "ExcelPassword"
                OpenPassword = oLibrary.PasswordDecode("PASSWORD_CODE_KEY", Value)
            Case "ExcelModPassword"
                ModPassword = oLibrary.PasswordDecode("PASSWORD_CODE_KEY", Value)
            Case "ExcelUserLanguage"
                Language = CInt(Value)
            Case "PRINTAlertName"
                temp = Value
            Case "PRINTAlertState"
                ' Each condition state line adds the staged name with a third argument of 0, as do
                ' the lines for the other four condition lists.
                Print_Conditions.AddNew(temp, CInt(Value), 0)
            Case "SAVEAlertName"
                temp = Value
            Case "SAVEAlertState"
                Save_Conditions.AddNew(temp, CInt(Value), 0)
            Case "EMAILAlertName"
                temp = Value
            Case "EMAILAlertState"
                Email_Conditions.AddNew(temp, CInt(Value), 0)
            Case "MACROAlertName"
                temp = Value
            Case "MACROAlertState"
                Macro_Conditions.AddNew(temp, CInt(Value), 0)
            Case "PDFAlertName"
                temp = Value
            Case "PDFAlertState"
                PDFConditions.AddNew(temp, CInt(Value), 0)
            Case Else
                ' Unmatched codes go to the base class, and also to Email when FunctionEmail is
                ' already True, so the FunctionEMAIL line must be decoded before the email lines.
                MyBase.DecodeProcessScript(Code, Value)
                If FunctionEmail Then Email.DecodeProcessScript(Code, Value)
        End Select
    End Sub

    Public Function Alerts_GetCount() As Integer
        Return mvarAlerts.Count
    End Function

    ''' <summary>
    ''' Index runs from 1 to Alerts_GetCount; slot 0 is never filled.
    ''' </summary>
    Public Function Alerts_GetName(ByVal Index As Integer) As String
        Return mvarAlerts.Alerts(Index).Name
    End Function

    Public Function Alerts_GetState(ByVal Index As Integer) As Integer
        Return mvarAlerts.Alerts(Index).State
    End Function

    ''' <summary>
    ''' Drops all alerts and resets capacity to five.
    ''' </summary>
    Public Sub Alerts_Clear()
        mvarAlerts.Clear()
    End Sub

    Public Sub Alerts_AddNew(ByVal Name As String, ByVal State As Integer)
        mvarAlerts.AddNew(Name, State)
    End Sub

    ''' <summary>
    ''' Builds two HTML columns side by side: ProcessCounter receives the labels and Details the
    ''' matching values, and each row ends with a line break in both, so the rows stay aligned.
    ''' </summary>
    Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
        AppendProcessCounter(ProcessCounter)
        Details += "<Font color = " & ConvertColorToColorCode(Color.Red) & ">" & oGlobLang.TransMes("@EXCEL_WBOOK") & "</Font><br>"
        ' Both branches add the same label; only the value shown differs, the Report Desk path or
        ' the workbook file name.
        If IsReportDesk Then
            ProcessCounter += "&nbsp;" & oGlobLang.TransMes("@BGT_WKBOOK") & "<br>"
            Details += ReportDeskPath & "<Br>"
        Else
            ProcessCounter += "&nbsp;" & oGlobLang.TransMes("@BGT_WKBOOK") & "<br>"
            Details += Filename & "<Br>"
        End If
        If OverrideNamedRanges.FunctionNamedRanges Then
            ProcessCounter += "&nbsp;" & oGlobLang.TransMes("@OVERRIDE_NAMED") & "<Br>"
            Details += oGlobLang.TransMes("@ENABLED") & "<br>"
        End If
        If OverrideScenarios.FunctionScenarios Then
            ProcessCounter += "&nbsp;" & oGlobLang.TransMes("@SET_SCENARIOS") & "<Br>"
            Details += oGlobLang.TransMes("@ENABLED") & "<br>"
        End If
        If FunctionPrint Then
            ProcessCounter += "&nbsp;" & oGlobLang.TransMes("@PRINTER") & "<Br>"
            Details += Print_Printer & "<Br>"
        End If
        If Save.FunctionSave Then
            Dim n As Integer
            ' One row per save target, each labelled with the save-as text.
            For n = 1 To Save.Count
                ProcessCounter += "&nbsp;" & oGlobLang.TransMes("@SAVE_AS") & "<Br>"
                Details += Save.Filename(n) & "<br>"
            Next
        End If
        If FunctionEmail Then
            ' A True result from Addresses_Find is shown as "No Addresses"; otherwise the address
            ' cursor is walked until Addresses_EOF, one row per address, using the display name
            ' or, when that is empty, the SMTP address.
            If Email.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO) Then
                Details += "No Addresses<br>"
                ProcessCounter += "&nbsp;" & oGlobLang.TransMes("@BGT_EMAIL") & "<br>"
            Else
                While Not Email.Addresses_EOF()
                    If Email.Addresses_DisplayName = "" Then
                        Details += Email.Addresses_SMTPAddress & "<br>"
                    Else
                        Details += Email.Addresses_DisplayName & "<br>"
                    End If
                    ProcessCounter += "&nbsp;" & oGlobLang.TransMes("@BGT_EMAIL") & "<br>"
                    Email.Addresses_MoveNext()
                End While
            End If
        End If
        ' The closing break adds a blank row to both columns, separating this process from the
        ' next.
        ProcessCounter += "<br>"
        Details += "<br>"
    End Sub

    ''' <summary>
    ''' Uses the Report Desk path in place of the file name when IsReportDesk is set.
    ''' </summary>
    Public Overrides ReadOnly Property Description() As String
        Get
            If IsReportDesk Then
                Return "<Font color=" & ConvertColorToColorCode(Color.Blue) & ">" & oGlobLang.TransMes(Name) & "</Font> - " & ReportDeskPath
            Else
                Return "<Font color=" & ConvertColorToColorCode(Color.Blue) & ">" & oGlobLang.TransMes(Name) & "</Font> - " & Filename
            End If
        End Get
    End Property

    ''' <summary>
    ''' Always shows Filename, even for Report Desk workbooks.
    ''' </summary>
    Public Overrides ReadOnly Property UnformatedDescription() As String
        Get
            Return oGlobLang.TransMes(Name) & " - " & Filename
        End Get
    End Property

#End Region

End Class
End Namespace
