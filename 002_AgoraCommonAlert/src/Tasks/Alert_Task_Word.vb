' Holds the settings of an alert task that opens a Word document and can print it, save copies,
' email it, override bookmarks, run a merge and write a PDF, and it turns those settings into a
' script and back. AppendProcessScript writes each setting as a code and value pair.
' DecodeProcessScript takes the pairs back one call at a time, so it depends on the order the
' writer uses: each repeated record starts with its filename or bookmark code, and each condition
' name comes just before its state. BuildProcessDetails shows the same settings as HTML text. A
' small growable store keeps the names of the alerts to extract, and five condition sets hold an
' alert name and state for each output.
Option Strict Off
Option Explicit On 
Imports Microsoft.VisualBasic
Imports System

Namespace Tasks
''' <summary>
''' Extends the shared process base class. Every setting is a public field that the editor fills
''' directly or that DecodeProcessScript fills from a script.
''' </summary>
Public Class Alert_Task_Word
    Inherits Alert_Task_Process

    'Variables
    Private Structure Alert_Data
        Dim Name As String
        Dim State As Integer
    End Structure
    ''' <summary>
    ''' Growable 1-based list of alerts. Count is the number of slots used, Max is the highest index
    ''' allocated, and slot 0 is never written.
    ''' </summary>
    Private Structure Alert_Store
        Dim Count As Integer
        Dim Max As Integer
        Dim Alerts() As Alert_Data

        ''' <summary>
        ''' Empties the list and allocates indices 0 to 5, so five alerts fit before the first
        ''' regrow.
        ''' </summary>
        Public Sub Clear()
            Count = 0
            Max = 5
            ReDim Alerts(Max)
        End Sub
        ''' <summary>
        ''' Count goes up before the write, so the first alert lands at index 1. A store that was
        ''' never cleared starts with Count and Max at 0, so its first AddNew takes the grow branch
        ''' and allocates 0 to 5.
        ''' </summary>
        Public Sub AddNew(ByVal Name As String, ByVal State As Integer)

            'Increase Buffer
            If Count = Max Then
                ' Grows in steps of five. For example, the sixth add finds Count = Max = 5, raises
                ' Max to 10 and keeps entries 1 to 5 with ReDim Preserve.
                Max = Max + 5
                ReDim Preserve Alerts(Max)
            End If

            'Increase Count
            Count = Count + 1

            'Assign Values
            Alerts(Count).Name = Name
            Alerts(Count).State = State


        End Sub
    End Structure
    ''' <summary>
    ''' A value-type field. The calls below run on the field itself, so their changes stay; a copy
    ''' in a local would leave this list untouched.
    ''' </summary>
    Private mvarAlerts As New Alert_Store

    ''' <summary>
    ''' Valid indices for the two getters below run from 1 to this count.
    ''' </summary>
    Public Function Alerts_GetCount() As Integer
        'This routine is externally available in the CONTROLS project!
        Return mvarAlerts.Count

    End Function
    ''' <summary>
    ''' Index is 1-based. Any value above Max throws, and a value between Count and Max returns an
    ''' empty slot.
    ''' </summary>
    Public Function Alerts_GetName(ByVal Index As Integer) As String
        Return mvarAlerts.Alerts(Index).Name
    End Function
    Public Function Alerts_GetState(ByVal Index As Integer) As Integer
        Return mvarAlerts.Alerts(Index).State
    End Function
    Public Sub Alerts_Clear()
        'Clear Buffer
        mvarAlerts.Clear()
    End Sub
    ''' <summary>
    ''' Called by the editor and by DecodeProcessScript for each "AlertName" code. Decoded alerts
    ''' always get state 0.
    ''' </summary>
    Public Sub Alerts_AddNew(ByVal Name As String, ByVal State As Integer)
        'Add to Buffer
        mvarAlerts.AddNew(Name, State)
    End Sub

    'Structures for the Class
    Public Structure WordOverride
        ''' <summary>
        ''' One bookmark override, written to the script in the order bookmark, code, filename,
        ''' format. The bookmark must come first because decoding it opens a new record.
        ''' </summary>
        Dim Bookmark As String
        Dim Format As Integer
        Dim Filename As String
        Dim Code As String
    End Structure
    Public Structure WordSave
        ''' <summary>
        ''' One save target. The Filename code opens a new record during decoding, and the format
        ''' and bookmark then fill that same record.
        ''' </summary>
        Dim Filename As String
        Dim FileFormat As Integer
        Dim Bookmark As String
    End Structure

    'Localised Variables for the Class
    Public Filename As String
    ''' <summary>
    ''' Kept in plain text here. They are encoded only when written to the script and decoded when
    ''' read back.
    ''' </summary>
    Public PasswordOpen As String
    Public PasswordModify As String
    Public Language As Integer
    Public LogonOverride As Boolean
    Public OverrideUserName As String
    Public OverridePassword As String
    Public IsReportDesk As Boolean
    Public ReportDeskNodeID As String
    Public ReportDeskPath As String
    Public PublishEnabled As Boolean


    '-------------
    Public ExtractEnabled As Boolean
    Public ExtractClearAlerts As Boolean


    '-------------------
    '// PRINT
    Public PrintEnabled As Boolean
    Public PrintName As String
    ''' <summary>
    ''' Each output has its own condition set of alert name and state pairs. These are written after
    ''' all the feature sections.
    ''' </summary>
    Public PrintConditions As New Alert_Task_Conditions

    '-------------
    '// SAVE
    Public SaveEnabled As Boolean
    ''' <summary>
    ''' Number of used entries in SaveFilenames, which are read from index 1. Decoding only
    ''' increases it and never resets it.
    ''' </summary>
    Public SaveCount As Integer
    ''' <summary>
    ''' Index 0 is never used. ReDim Preserve in DecodeProcessScript grows the array one slot at a
    ''' time.
    ''' </summary>
    Public SaveFilenames() As WordSave
    Public SaveConditions As New Alert_Task_Conditions

    '--------------------
    '// EMAIL
    Public EmailEnabled As Boolean
    Public EmailConditions As New Alert_Task_Conditions
    ''' <summary>
    ''' Its own script codes are written inside the EMAIL section, and DecodeProcessScript passes
    ''' them back to it only while EmailEnabled is True.
    ''' </summary>
    Public Email As Alert_EMail

    '--------------
    '// OVERRIDE
    Public OverrideEnabled As Boolean
    Public OverrideCount As Integer
    ''' <summary>
    ''' Same 1-based layout as SaveFilenames, with OverrideCount as its count.
    ''' </summary>
    Public OverrideList() As WordOverride

    '--------------------
    '// Merge
    Public MergeConditions As New Alert_Task_Conditions
    '---------
    Public MergeEnabled As Boolean
    Public MergeSaveEnabled As Boolean
    Public MergePrintEnabled As Boolean
    Public MergeEmailEnabled As Boolean
    '-----------
    Public MergeSaveCount As Integer
    ''' <summary>
    ''' 1-based and counted by MergeSaveCount. Its entries are written only when MergeEnabled is
    ''' True.
    ''' </summary>
    Public MergeSaveFilenames() As WordSave
    '------------
    Public MergePrintName As String
    '------------
    Public MergeEmail As Alert_EMail

    '--------------
    '// PDF
    Public PDFEnabled As Boolean
    Public PDFConditions As New Alert_Task_Conditions
    Public PDFFilename As String
    Public PDFPasswordOpen As String
    Public PDFPasswordEdit As String
    ''' <summary>
    ''' Passed through as an integer. This class does not read its meaning.
    ''' </summary>
    Public PDFPermissions As Integer

    'Initialisation
    Public Sub New()
        ' Gives the base class the name key, icon path and process type. Name is later translated
        ' for display.
        MyBase.New("@WORD_DOC", "Images/Word.gif", ProcessTypes.Is_Word)
    End Sub

    Public Overrides ReadOnly Property Description() As String
        Get
            ' Wraps the translated name in a blue HTML font tag.
            Return "<Font color=" & ConvertColorToColorCode(System.Drawing.Color.Blue) & ">" & oGlobLang.TransMes(Name) & "</Font>"
        End Get
    End Property

    ''' <summary>
    ''' Adds text to both ByRef strings. Each enabled feature adds one label line to ProcessCounter
    ''' and one value line to Details. For example, printing plus two save files adds one printer
    ''' line and two "Save As" lines to each.
    ''' </summary>
    Public Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
        Dim i As Integer

        'Process
        AppendProcessCounter(ProcessCounter)
        '------------
        Details = Details & "<Font color = " & ConvertColorToColorCode(System.Drawing.Color.Red) & ">" & oGlobLang.TransMes("@WORD_DOC") & "</Font><br>"
        ' Shows the Report Desk path instead of the file name when the document comes from Report
        ' Desk. The label is the same either way.
        If IsReportDesk Then
            '--------------
            ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@WORD_DOC") & "<br>"
            Details = Details & ReportDeskPath & "<Br>"
        Else
            '----------------
            ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@WORD_DOC") & "<br>"
            Details = Details & Filename & "<Br>"

        End If
        If PrintEnabled Then
            ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@PRINTER") & "<br>"
            Details = Details & PrintName & "<Br>"
        End If
        If SaveEnabled Then
            ' Runs from 1 to SaveCount, matching the 1-based fill done by DecodeProcessScript. A
            ' SaveCount of 0 adds nothing.
            For i = 1 To SaveCount
                ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@SAVE_AS") & "<br>"
                Details = Details & SaveFilenames(i).Filename & "<Br>"
            Next i
        End If
        If EmailEnabled Then
            ' Lists only the To addresses and ignores what Find returns. The loop stops when EOF
            ' turns True.
            Email.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO)
            Do While Not Email.Addresses_EOF()
                ProcessCounter = ProcessCounter & "&nbsp;" & oGlobLang.TransMes("@EMAIL_ADDRESS") & "<br>"
                Details = Details & Email.Addresses_DisplayName & "<Br>"
                Email.Addresses_MoveNext()
            Loop
        End If
        ' Override and merge show a fixed word and no details, however many entries they have.
        If OverrideEnabled = True Then
            '---------------
            ProcessCounter = ProcessCounter & "&nbsp;" & "Override Bookmark" & "<br>"
            Details = Details & oGlobLang.TransMes("@ENABLED") & "<Br>"
        End If
        If MergeEnabled = True Then
            '---------
            ProcessCounter = ProcessCounter & "&nbsp;" & "Merge Document" & "<br>"
            Details = Details & oGlobLang.TransMes("@ENABLED") & "<Br>"
        End If
        If PDFEnabled = True Then
            ProcessCounter = ProcessCounter & "&nbsp;" & "PDF" & "<br>"
            Details = Details & PDFFilename & "<Br>"
        End If

        'Spacer
        ProcessCounter = ProcessCounter & "<br>"
        ' Blank line that separates this task from the next one in both columns.
        Details = Details & "<br>"

    End Sub

    ''' <summary>
    ''' Translated name without HTML, for places that need plain text.
    ''' </summary>
    Public Overrides ReadOnly Property UnformatedDescription() As String
        Get
            Return oGlobLang.TransMes(Name)
        End Get
    End Property

    ''' <summary>
    ''' Left empty and does not call the base, so no debug script is written for this task.
    ''' </summary>
    Public Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)

        'Do not call the base class

    End Sub

    ''' <summary>
    ''' Writes every setting as a code and value pair. Each feature section is a flag code (1 or 0),
    ''' then its details only when enabled, then an end marker that is always written.
    ''' DecodeProcessScript reads the codes in this same order.
    ''' </summary>
    Public Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)

        Dim oScript As Agora.Engine.csScript = NewScript()
        Dim i As Integer

        ' Written first and with no condition, so Filename always comes back on decode.
        oScript.Add2(CurrentBuffer, "Word Filename", Filename)

        ' Booleans written through IIf become 1 or 0, and DecodeProcessScript turns them back with
        ' CBool.
        oScript.Add2(CurrentBuffer, "Function Extract", IIf(ExtractEnabled, 1, 0))

        'Language
        oScript.Add2(CurrentBuffer, "Word User Language", Language)

        oScript.Add2(CurrentBuffer, "Word Clear Alerts", IIf(ExtractClearAlerts, 1, 0))

        '// 
        oScript.Add2(CurrentBuffer, "Word Password Open", oLibrary.PasswordCode("196463696", PasswordOpen))
        ' Every password uses PasswordCode with the same key string that DecodeProcessScript
        ' passes to PasswordDecode. Changing the key on one side only would garble the passwords
        ' on reload.
        oScript.Add2(CurrentBuffer, "Word Password Modify", oLibrary.PasswordCode("196463696", PasswordModify))
        oScript.Add2(CurrentBuffer, "Word Logon Override Enabled", LogonOverride)
        oScript.Add2(CurrentBuffer, "Word Logon Override UserName", OverrideUserName)
        oScript.Add2(CurrentBuffer, "Word Logon Override Password", oLibrary.PasswordCode("196463696", OverridePassword))
        oScript.Add2(CurrentBuffer, "Word Is Report Desk", IsReportDesk)
        oScript.Add2(CurrentBuffer, "Word Report Desk Node", ReportDeskNodeID)
        oScript.Add2(CurrentBuffer, "Word Report Desk Path", ReportDeskPath)
        oScript.Add2(CurrentBuffer, "Word Publish To Report Desk", PublishEnabled)

        '//--------------------
        '// PRINT
        oScript.Add2(CurrentBuffer, "Function WORD PRINT", IIf(PrintEnabled = True, 1, 0))
        If PrintEnabled = True Then
            oScript.Add2(CurrentBuffer, "Word Print Printer Name", PrintName)

        End If
        ' The end marker carries the section name as its value and is written even when printing
        ' is off.
        oScript.Add2(CurrentBuffer, "Function WORD END", "PRINT")

        '//--------------------------
        '// SAVE
        oScript.Add2(CurrentBuffer, "Function WORD SAVE", IIf(SaveEnabled = True, 1, 0))
        If SaveEnabled = True Then
            ' Filename has to come first in each record, because decoding that code opens a new
            ' SaveFilenames entry that the next two codes fill.
            For i = 1 To SaveCount
                oScript.Add2(CurrentBuffer, "Word Save Filename", SaveFilenames(i).Filename)
                oScript.Add2(CurrentBuffer, "Word Save File Format", SaveFilenames(i).FileFormat)
                oScript.Add2(CurrentBuffer, "Word Save Bookmark", SaveFilenames(i).Bookmark)
            Next i
        End If
        oScript.Add2(CurrentBuffer, "Function WORD END", "SAVE")

        '//-----------------------
        '// EMAIL
        oScript.Add2(CurrentBuffer, "FunctionEMAIL", IIf(EmailEnabled = True, 1, 0))
        ' The email object adds its own codes inside the FunctionEMAIL and FunctionEND pair.
        If EmailEnabled = True Then
            '---------
            Email.AppendProcessScript(CurrentBuffer)
        End If
        ' This end marker uses the "FunctionEND" code, not "Function WORD END", the same as the
        ' PDF section.
        oScript.Add2(CurrentBuffer, "FunctionEND", "EMAIL")

        '//----------------------------------
        '// OVERRIDE
        oScript.Add2(CurrentBuffer, "Function WORD OVERRIDE", IIf(OverrideEnabled = True, 1, 0))
        If OverrideEnabled = True Then
            ' Bookmark is written first, because that code opens a new OverrideList entry on
            ' decode.
            For i = 1 To OverrideCount
                oScript.Add2(CurrentBuffer, "Word Override Bookmark", OverrideList(i).Bookmark)
                oScript.Add2(CurrentBuffer, "Word Override Code", OverrideList(i).Code)
                oScript.Add2(CurrentBuffer, "Word Override Filename", OverrideList(i).Filename)
                oScript.Add2(CurrentBuffer, "Word Override Format", OverrideList(i).Format)
            Next i
        End If
        oScript.Add2(CurrentBuffer, "Function WORD END", "OVERRIDE")


        '//---------------
        ' // MERGE
        oScript.Add2(CurrentBuffer, "Function WORD MERGE", IIf(MergeEnabled = True, 1, 0))
        ' Everything to do with merge sits inside this block. Addresses and save targets are
        ' written even when the merge print, email or save flag is 0.
        If MergeEnabled = True Then
            '//---------
            '// Print
            oScript.Add2(CurrentBuffer, "Word Merge Function Print", IIf(MergePrintEnabled = True, 1, 0))
            oScript.Add2(CurrentBuffer, "Word Merge Printer Name", MergePrintName)
            '//---------
            '// Email
            oScript.Add2(CurrentBuffer, "Word Merge Function Email", IIf(MergeEmailEnabled = True, 1, 0))
            '//------------
            If MergeEmail.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO) = False Then
                ' The loop runs only when Addresses_Find returns False, and then walks the To
                ' addresses until EOF.
                Do While MergeEmail.Addresses_EOF() = False
                    If MergeEmail.Addresses_DisplayName = "" Then
                        oScript.Add2(CurrentBuffer, "Word Merge EMAIL_TO", MergeEmail.Addresses_SMTPAddress)
                    Else
                        ' With a display name, the address is written as the display name followed
                        ' by the SMTP address inside "{[" and "]}". Without one, only the SMTP
                        ' address is written. Decoding passes the value as it is to
                        ' Addresses_AddNew.
                        oScript.Add2(CurrentBuffer, "Word Merge EMAIL_TO", MergeEmail.Addresses_DisplayName & "{[" & MergeEmail.Addresses_SMTPAddress & "]}")
                    End If

                    MergeEmail.Addresses_MoveNext()
                Loop
            End If
            ' Same pattern as the To loop, for CC addresses.
            If MergeEmail.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_CC) = False Then
                Do While MergeEmail.Addresses_EOF() = False
                    If MergeEmail.Addresses_DisplayName = "" Then
                        oScript.Add2(CurrentBuffer, "Word Merge EMAIL_CC", MergeEmail.Addresses_SMTPAddress)
                    Else
                        oScript.Add2(CurrentBuffer, "Word Merge EMAIL_CC", MergeEmail.Addresses_DisplayName & "{[" & MergeEmail.Addresses_SMTPAddress & "]}")
                    End If

                    MergeEmail.Addresses_MoveNext()
                Loop
            End If
            ' Same pattern again, for BCC addresses.
            If MergeEmail.Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_BCC) = False Then
                Do While MergeEmail.Addresses_EOF() = False
                    If MergeEmail.Addresses_DisplayName = "" Then
                        oScript.Add2(CurrentBuffer, "Word Merge EMAIL_BCC", MergeEmail.Addresses_SMTPAddress)
                    Else
                        oScript.Add2(CurrentBuffer, "Word Merge EMAIL_BCC", MergeEmail.Addresses_DisplayName & "{[" & MergeEmail.Addresses_SMTPAddress & "]}")
                    End If

                    MergeEmail.Addresses_MoveNext()
                Loop
            End If
            ' Subject, message and zip flag are written for any enabled merge, whether or not
            ' merge email is enabled.
            oScript.Add2(CurrentBuffer, "Word Merge Email Subject", MergeEmail.Subject)
            oScript.Add2(CurrentBuffer, "Word Merge Email Message", MergeEmail.Message)
            oScript.Add2(CurrentBuffer, "Word Merge Email Zip", IIf(MergeEmail.ZipAttachments = True, 1, 0))
            '//-----------
            ' // Save
            oScript.Add2(CurrentBuffer, "Word Merge Function Save", IIf(MergeSaveEnabled = True, 1, 0))
            ' Filename comes first in each record, which MergeSaveCount depends on when decoding.
            For i = 1 To MergeSaveCount
                oScript.Add2(CurrentBuffer, "Merge Word Save Filename", MergeSaveFilenames(i).Filename)
                oScript.Add2(CurrentBuffer, "Merge Word Save File Format", MergeSaveFilenames(i).FileFormat)
                oScript.Add2(CurrentBuffer, "Merge Word Save Bookmark", MergeSaveFilenames(i).Bookmark)
            Next i
        End If
        ' Written outside the If, so a disabled merge still sends its flag and end marker.
        oScript.Add2(CurrentBuffer, "Function WORD END", "MERGE")

        '//------------------
        ' // PDF
        oScript.Add2(CurrentBuffer, "FunctionPDF", IIf(PDFEnabled = True, 1, 0))
        ' The PDF passwords use the same encode key as the Word passwords.
        If PDFEnabled = True Then
            oScript.Add2(CurrentBuffer, "PDF Filename", PDFFilename)
            oScript.Add2(CurrentBuffer, "PDF Password Open", oLibrary.PasswordCode("196463696", PDFPasswordOpen))
            oScript.Add2(CurrentBuffer, "PDF Password Edit", oLibrary.PasswordCode("196463696", PDFPasswordEdit))
            oScript.Add2(CurrentBuffer, "PDF Permissions", PDFPermissions)
        End If
        oScript.Add2(CurrentBuffer, "FunctionEND", "PDF")

        '//---------------
        '// ALERT TO EXTRACT
        For i = 1 To mvarAlerts.Count
            ' Sends one "AlertName" per stored alert, from 1 to Count. States are not written, and
            ' decoding gives each alert state 0.
            oScript.Add2(CurrentBuffer, "AlertName", mvarAlerts.Alerts(i).Name)
        Next i
        '------------
        'CONDITIONS
        'ALERTNAME & Alert State
        '--------
        '1)  Print first
        For i = 1 To PrintConditions.Count
            ' Name goes before state for each condition. Decoding keeps the name until the
            ' matching state arrives.
            oScript.Add2(CurrentBuffer, "WORD PRINT AlertName", PrintConditions.GetName(i))
            oScript.Add2(CurrentBuffer, "WORD PRINT AlertState", PrintConditions.GetState(i))
        Next i
        For i = 1 To SaveConditions.Count
            oScript.Add2(CurrentBuffer, "WORD SAVE AlertName", SaveConditions.GetName(i))
            oScript.Add2(CurrentBuffer, "WORD SAVE AlertState", SaveConditions.GetState(i))
        Next i
        For i = 1 To EmailConditions.Count
            oScript.Add2(CurrentBuffer, "WORD EMAIL AlertName", EmailConditions.GetName(i))
            oScript.Add2(CurrentBuffer, "WORD EMAIL AlertState", EmailConditions.GetState(i))
        Next i
        For i = 1 To MergeConditions.Count
            oScript.Add2(CurrentBuffer, "WORD MERGE AlertName", MergeConditions.GetName(i))
            oScript.Add2(CurrentBuffer, "WORD MERGE AlertState", MergeConditions.GetState(i))
        Next i
        ' PDF condition codes have no spaces, unlike the WORD ones, and the decoder checks the
        ' same spelling.
        For i = 1 To PDFConditions.Count
            oScript.Add2(CurrentBuffer, "PDFAlertName", PDFConditions.GetName(i))
            oScript.Add2(CurrentBuffer, "PDFAlertState", PDFConditions.GetState(i))
        Next i


        ' The base class script is added after all of this task's codes.
        MyBase.AppendProcessScript(CurrentBuffer)

    End Sub

    ''' <summary>
    ''' Handles one code and value pair per call, in script order. Every code goes to the base class
    ''' first. A record's later fields write into the entry at the current count, so they must
    ''' follow the code that raised that count.
    ''' </summary>
    Public Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)

        'Kept between calls: the alert name arrives one call before its state
        Static sKey As String = ""

        '-----------------------
        '// MasterClass Variables
        MyBase.DecodeProcessScript(Code, Value)

        ' Code matching is exact text. A code spelled differently from AppendProcessScript goes to
        ' Case Else.
        Select Case Code

            Case "Word Filename"
                Filename = Value

            'Conditions
            Case "Function Extract"
                ' The writer sends 1 or 0, and CBool turns "1" into True and "0" into False.
                ExtractEnabled = CBool(Value)
                '----------
            Case "Word User Language"
                Language = CInt(Value)

            Case "Word Password Open"
                ' Needs the same key string that AppendProcessScript used to encode.
                PasswordOpen = oLibrary.PasswordDecode("196463696", Value)
            Case "Word Password Modify"
                PasswordModify = oLibrary.PasswordDecode("196463696", Value)
            Case "Word Clear Alerts"
                ExtractClearAlerts = CBool(Value)
            Case "Word Logon Override Enabled"
                LogonOverride = CBool(Value)
            Case "Word Logon Override UserName"
                OverrideUserName = Value
            Case "Word Logon Override Password"
                OverridePassword = oLibrary.PasswordDecode("196463696", Value)
            Case "Word Is Report Desk"
                IsReportDesk = CBool(Value)
            Case "Word Report Desk Node"
                ReportDeskNodeID = Value
            Case "Word Report Desk Path"
                ReportDeskPath = Value
            Case "Word Publish To Report Desk"
                PublishEnabled = CBool(Value)

                '----------
            Case "Function WORD PRINT"
                PrintEnabled = CBool(Value)
            Case "Word Print Printer Name"
                PrintName = Value

            Case "Function WORD SAVE"
                SaveEnabled = CBool(Value)
            Case "Word Save Filename"
                ' Opens a new save record. For example, with SaveCount at 0, the first filename
                ' makes the count 1, allocates indices 0 to 1 and writes slot 1.
                SaveCount = SaveCount + 1
                ' Grows the array by one and keeps the earlier records.
                ReDim Preserve SaveFilenames(SaveCount)
                SaveFilenames(SaveCount).Filename = Value
            Case "Word Save File Format"
                ' Writes into the record that the last "Word Save Filename" opened. A format that
                ' comes before any filename writes to an array that has no entries yet.
                SaveFilenames(SaveCount).FileFormat = CInt(Value)
            Case "Word Save Bookmark"
                SaveFilenames(SaveCount).Bookmark = Value


            Case "FunctionEMAIL"
                EmailEnabled = CBool(Value)

            Case "Function WORD OVERRIDE"
                OverrideEnabled = CBool(Value)
            Case "Word Override Bookmark"
                ' Opens a new override record, the same way as for save filenames.
                OverrideCount = OverrideCount + 1
                ReDim Preserve OverrideList(OverrideCount)
                OverrideList(OverrideCount).Bookmark = Value
            Case "Word Override Code"
                OverrideList(OverrideCount).Code = Value
            Case "Word Override Filename"
                OverrideList(OverrideCount).Filename = Value
            Case "Word Override Format"
                OverrideList(OverrideCount).Format = CInt(Value)

            Case "Function WORD MERGE"
                MergeEnabled = CBool(Value)
            Case "Word Merge Function Print"
                MergePrintEnabled = CBool(Value)
            Case "Word Merge Printer Name"
                MergePrintName = Value
            Case "Word Merge Function Email"
                MergeEmailEnabled = CBool(Value)
            Case "Word Merge EMAIL_TO"
                ' Adds the value as a To address. It may hold a display name with the SMTP address
                ' in "{[" and "]}", as written by AppendProcessScript.
                MergeEmail.Addresses_AddNew((Value), Alert_EMail.EMAIL_SEND_AS.AS_TO)
            Case "Word Merge EMAIL_CC"
                MergeEmail.Addresses_AddNew((Value), Alert_EMail.EMAIL_SEND_AS.AS_CC)
            Case "Word Merge EMAIL_BCC"
                MergeEmail.Addresses_AddNew((Value), Alert_EMail.EMAIL_SEND_AS.AS_BCC)
            Case "Word Merge Email Subject"
                MergeEmail.Subject = Value
            Case "Word Merge Email Message"
                MergeEmail.Message = Value
            Case "Word Merge Email Zip"
                MergeEmail.ZipAttachments = CBool(Value)
            Case "Word Merge Function Save"
                MergeSaveEnabled = CBool(Value)
            Case "Merge Word Save Filename"
                ' Opens a new merge save record, which the next format and bookmark codes fill.
                MergeSaveCount = MergeSaveCount + 1
                ReDim Preserve MergeSaveFilenames(MergeSaveCount)
                MergeSaveFilenames(MergeSaveCount).Filename = Value
            Case "Merge Word Save File Format"
                MergeSaveFilenames(MergeSaveCount).FileFormat = CInt(Value)
            Case "Merge Word Save Bookmark"
                MergeSaveFilenames(MergeSaveCount).Bookmark = Value

            Case "FunctionPDF"
                PDFEnabled = CBool(Value)
            Case "PDF Filename"
                PDFFilename = Value
            Case "PDF Password Open"
                PDFPasswordOpen = oLibrary.PasswordDecode("196463696", Value)
            Case "PDF Password Edit"
                PDFPasswordEdit = oLibrary.PasswordDecode("196463696", Value)
            Case "PDF Permissions"
                PDFPermissions = CInt(Value)

            Case "AlertName"
                ' Adds to the alert store with state 0, since the script carries only names.
                mvarAlerts.AddNew((Value), 0)

            Case "WORD PRINT AlertName", "WORD SAVE AlertName", "WORD EMAIL AlertName", "PDFAlertName", "WORD MERGE AlertName"
                ' Every condition name code lands here. The name is held until the state code that
                ' follows decides which condition set gets the pair.
                sKey = Value
            Case "WORD PRINT AlertState"
                ' Uses the name from the latest name code. A state with no name before it is
                ' stored with the name left over from the last condition, or an empty name.
                PrintConditions.AddNew(sKey, CInt(Value), 0)
            Case "WORD SAVE AlertState"
                SaveConditions.AddNew(sKey, CInt(Value), 0)
            Case "WORD EMAIL AlertState"
                EmailConditions.AddNew(sKey, CInt(Value), 0)
            Case "PDFAlertState"
                PDFConditions.AddNew(sKey, CInt(Value), 0)
            Case "WORD MERGE AlertState"
                MergeConditions.AddNew(sKey, CInt(Value), 0)

            ' Unknown codes also go to the email object, but only when FunctionEMAIL has already
            ' set EmailEnabled. That is why the writer puts the email flag before the email codes.
            Case Else
                'default
                MyBase.DecodeProcessScript(Code, Value)

                'Others
                If EmailEnabled = True Then Email.DecodeProcessScript(Code, Value)

        End Select

    End Sub

End Class
End Namespace
