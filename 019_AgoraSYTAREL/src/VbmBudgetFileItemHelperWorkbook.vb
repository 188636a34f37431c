' Pairs a budget file record with its stored workbook image and handles showing that workbook in
' Excel and describing it in reports. OpenInExcel first looks for an open workbook with the same
' name. If that workbook's GvbmBookGuid property matches, it is simply brought forward. Otherwise
' any same-named workbook is closed, the compressed image is written into a temp folder and
' opened, and SynchroniseNotes fills the configured notes sheet from the Notes table. UpdateQueue
' turns the file's fields and related table lookups into report print commands. Clone and Equals
' treat File and Workbook as the two halves of one value.
Imports Agora.Needle.Crypto
Imports Agora.Needle.Extensions
Imports Agora.Needle.Security
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' BudgetFile contains contextual information about a spreadsheet workbook
'''   associated to a budget or an adjustment group.
''' Workbook contains information about the actual workbook image and attributes
'''   relating solely to the workbook not the information surrounding the file    
''' </summary>
''' <remarks></remarks>
Public Class VbmBudgetFileItemHelperWorkbook
    Implements ICloneable

    ''' <summary>
    ''' Record half: its Name is the Excel workbook name, its Guid keys the notes and auditing
    ''' lookups, and its other guids are resolved in UpdateQueue.
    ''' </summary>
    Public File As VbmBudgetFileItem  'includes the workbookguid, packaging persistence for workbook
    ''' <summary>
    ''' Workbook half: FileImage holds the compressed bytes that OpenInExcel writes out, and Guid is
    ''' compared with the open workbook's GvbmBookGuid property.
    ''' </summary>
    Public Workbook As VbmBudgetWorkbook

    ''' <summary>
    ''' Caller-owned slot; Clone copies only the reference, because MemberwiseClone is shallow.
    ''' </summary>
    Public Tag As Object

    ''' <summary>
    ''' Both halves are created up front, since every other member dereferences File and Workbook
    ''' without checking for Nothing.
    ''' </summary>
    Public Sub New()
        File = New VbmBudgetFileItem(VbmBudgetFileType.Workbook)
        Workbook = New VbmBudgetWorkbook
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        Dim o As VbmBudgetFileItemHelperWorkbook = MemberwiseClone()
        ' MemberwiseClone leaves File and Workbook shared with the original, so both are replaced
        ' by their own clones; without this, editing the copy would change the source.
        o.File = File.Clone
        o.Workbook = Workbook.Clone
        Return o
    End Function

    ''' <summary>
    ''' Equal only when both halves report equal; Tag is not compared.
    ''' </summary>
    Public Function Equals(ByVal o As VbmBudgetFileItemHelperWorkbook) As Boolean
        If Not File.Equals(o.File) Then Return False
        If Not Workbook.Equals(o.Workbook) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' fileIndex is an optional prefix for the temp file name and is passed ByRef, so the caller
    ''' sees it cleared when a workbook of the same name is already open.
    ''' </summary>
    Public Sub OpenInExcel(ByVal Connection As TreeItemConnection, Optional ByRef fileIndex As String = "")

        Dim FilePath As String
        Dim GvbmBookGuid As String

        'Commence by ensuring Excel is ready

        If Not oExcel.IsExcelReady Then Exit Sub

        ' A workbook with this name being open does not prove it is this file; the stored GUID
        ' property decides between reusing it and reopening from the image.
        If oExcel.IsWorkbookOpen(File.Name) Then

            fileIndex = ""

            GvbmBookGuid = ""
            oExcel.WorkbookPropertiesGetValue(File.Name, "GvbmBookGuid", GvbmBookGuid)
            ' A matching GUID means the open workbook is this very file, so it is only activated
            ' and not overwritten from the stored image.
            If GvbmBookGuid = Workbook.Guid Then
                oExcel.ActivateWorkbook(File.Name)
                oNeedle.WindowManager.SetForegroundWindow("Microsoft Excel")
                Exit Sub
            End If

        End If

        'Give notice & force close if there exists an open component with the same name but different GUID (hence different file)
        If Not oExcel.EnsureWorkbookClosed(fileIndex & File.Name) Then
            ' Every failure jumps to the single error exit at the end, which shows one translated
            ' message; steps already done are not undone.
            GoTo Exception
        End If

        ' The first call targets the prefixed name and this one the bare name; when fileIndex is
        ' empty, both calls target the same workbook.
        If Not oExcel.EnsureWorkbookClosed(File.Name) Then
            GoTo Exception
        End If

        'Write image to file and open
        Dim TempFolder As String = System.IO.Path.GetTempPath & "Renverex\SYTAREL\"
        ' Example: fileIndex "2_" and name "Plan.xlsx" give <temp>\Renverex\SYTAREL\2_Plan.xlsx.
        FilePath = TempFolder & fileIndex & File.Name

        ' Checked before anything is written, so a name containing parts such as "..\" cannot
        ' place the file outside the temp folder.
        If Not IsWithinFolder(TempFolder, FilePath) Then
            GoTo Exception
        End If

        ' The image is stored compressed and is decompressed only here; a false return from the
        ' write goes to the error message.
        If Not oNeedle.ByteArrayToFile(Xceed.Compression.QuickCompression.Decompress(Workbook.FileImage), FilePath) Then
            GoTo Exception
        End If

        If Not oExcel.WorkbookOpen(FilePath, False) Then
            GoTo Exception
        End If

        ' Runs only after the open because SynchroniseNotes works on the application's
        ' ActiveWorkbook, taken to be the one just opened.
        If Workbook.NotesWorksheet <> "" Then SynchroniseNotes(Connection)

        ' A minimized Excel window is restored first; bringing it to the foreground alone would
        ' leave it minimized.
        If oExcel.Application.WindowState = Excel.XlWindowState.xlMinimized Then
            oExcel.Application.WindowState = Excel.XlWindowState.xlNormal
        End If
        oNeedle.WindowManager.SetForegroundWindow("Microsoft Excel")
        Exit Sub

Exception:
        ' Single error exit shared by all the GoTo jumps above.
        SafeMessage(oAgora.Translate("@FILE_OPEN_ERR", {File.Name}), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)

    End Sub

    ''' <summary>
    ''' GetFullPath resolves "..", and a trailing separator is forced onto the base. Without
    ''' that separator a sibling folder such as "SYTAREL2\x" would pass as inside "SYTAREL". The
    ''' case-insensitive comparison matches how Windows treats paths.
    ''' </summary>
    Private Shared Function IsWithinFolder(ByVal BaseFolder As String, ByVal FilePath As String) As Boolean
        Dim Base As String = System.IO.Path.GetFullPath(BaseFolder & System.IO.Path.DirectorySeparatorChar)
        If Not Base.EndsWith(System.IO.Path.DirectorySeparatorChar) Then Base &= System.IO.Path.DirectorySeparatorChar
        Dim Full As String = System.IO.Path.GetFullPath(FilePath)
        ' Example: base C:\T\SYTAREL\ with file C:\T\SYTAREL\..\x.xlsx resolves to C:\T\x.xlsx,
        ' which does not start with the base, so the result is False.
        Return Full.StartsWith(Base, StringComparison.OrdinalIgnoreCase)
    End Function

    Public Sub UpdateProcessingStatus(ByVal Connection As TreeItemConnection)
        ' Both overloads hand the file's status update to File, adding the workbook's worksheet
        ' count.
        File.UpdateProcessingStatus(Connection, Workbook.Worksheets.Count)
    End Sub
    Public Sub UpdateProcessingStatus(ByVal FileStatus As VbmStatusCodeItem)
        File.UpdateProcessingStatus(FileStatus, Workbook.Worksheets.Count)
    End Sub

    Default Public ReadOnly Property Budget(ByVal Connection As TreeItemConnection) As VbmBudgetItem
        Get
            ' Finds the file's budget group by BudgetGroupGuid, then lets the group walk up its
            ' parents to the owning budget.
            Dim o As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(File.BudgetGroupGuid)
            Return o.Budget(Connection)
        End Get
    End Property

    ''' <summary>
    ''' Rewrites the notes sheet from the Notes table: column A gets the dates and column B holds
    ''' each note's text as a hidden comment. The user's original active sheet is restored
    ''' afterwards, and the workbook is marked as saved.
    ''' </summary>
    Private Sub SynchroniseNotes(ByVal Connection As TreeItemConnection)

        'Write all note entries held in sytarel Notes table to the specified worksheet
        Dim WB As Excel.Workbook = Nothing
        Dim WBActiveSheet As Excel.Worksheet = Nothing
        Dim WSNotes As Excel.Worksheet = Nothing

        Dim NotesWorksheet As VbmBudgetWorksheet = Nothing
        Dim Worksheets As List(Of VbmBudgetWorksheet)

        Try

            '*************************
            '*** PRELIMINARY WRITES ***
            '*************************

            Worksheets = oExcel.GetWorkSheetNames(Me, True)
            ' The configured sheet is matched by CodeName; when no sheet matches, the method
            ' returns before touching the workbook.
            For i = 0 To Worksheets.Count - 1
                If Worksheets.Item(i).CodeName = Workbook.NotesWorksheet Then
                    NotesWorksheet = Worksheets.Item(i)
                    Exit For
                End If
            Next
            If NotesWorksheet Is Nothing Then
                Exit Sub
            End If

            'Point to and activate the notes worksheet
            WB = oExcel.Application.ActiveWorkbook
            ' Remembered so the sheet the user was on can be reactivated once the notes are
            ' written.
            WBActiveSheet = WB.ActiveSheet
            ' Excel's Sheets collection is 1-based, unlike the 0-based list searched above.
            For i = 1 To WB.Sheets.Count
                If WB.Sheets.Item(i).CodeName = NotesWorksheet.CodeName Then
                    WSNotes = WB.Sheets.Item(i)
                    Exit For
                End If
            Next
            ' Column A values and column B comments are cleared first, so notes removed since the
            ' last sync do not linger.
            WSNotes.Activate()
            WSNotes.Range("A:A").Clear()
            WSNotes.Range("B:B").ClearComments()

            ' Note i goes to row i + 1, so the first note lands in A1 and B1, the second in A2 and
            ' B2.
            Dim Notes As List(Of VbmNoteItem) = Connection.Database.TableHandlers.Notes.FindListByFileGuid(File.Guid)
            For i = 0 To Notes.Count - 1

                'Write the note date in the corresponding cell in column A
                WSNotes.Range("A" & (i + 1).ToString).Value = Notes.Item(i).NoteDate.ToString("yyyy/MM/dd")

                'Insert the note contents into a comment on cell B
                With WSNotes.Range("B" & (i + 1).ToString)
                    .AddComment()
                    .Comment.Visible = False
                    ' CRLF becomes LF because Excel uses a bare line feed for line breaks inside
                    ' text.
                    .Comment.Text(Notes.Item(i).NoteText.Replace(vbCrLf, ControlChars.Lf))
                    .Comment.Shape.TextFrame.AutoSize = True
                End With
            Next
            WSNotes.Columns("A:A").EntireColumn.AutoFit()

            WBActiveSheet.Activate()
            ' Marks the workbook unchanged so that writing the notes alone does not cause a save
            ' prompt.
            WB.Saved = True

        Catch e As Exception
            ' Failures are only logged as a warning; the workbook stays open without notes.
            oAgora.Debug.Warning("Unable to populate with Notes", e.Message)
        End Try

        ' The COM references are released after the Try block, whichever path it took, and the
        ' collection that follows finalizes any remaining wrappers.
        oNeedle.Interop.ReleaseInteropObject(WBActiveSheet) : WBActiveSheet = Nothing
        oNeedle.Interop.ReleaseInteropObject(WSNotes) : WSNotes = Nothing
        oNeedle.Interop.ReleaseInteropObject(WB) : WB = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Appends print commands in a fixed order: heading, path, profile, group, status, contact,
    ''' dates, dispatch path, adjustment options, notes sheet, comments, processing status, then
    ''' optional notes and history. A lookup that returns Nothing simply skips its line.
    ''' </summary>
    Public Sub UpdateQueue(ByVal Connection As TreeItemConnection, ByVal Path As String, ByRef LineQueue As Queue(Of BudgetReportPrintCommand), ByVal IncludeDescendants As Boolean, ByVal IncludeHistory As Boolean, ByVal IncludeNotes As Boolean)

        LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@XLBM_BOOK_NAME"), File.Name, New Font(oAgora.Direct.LocalClient.Engine.Language.CurrentFont, 11, FontStyle.Underline Or FontStyle.Bold)))

        If Path <> "" Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_PATH"), Path, True))

        Dim FileProfile As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(File.ProfileGuid)
        If FileProfile IsNot Nothing Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_PROFNAME1"), FileProfile.Name, True))
        End If

        Dim BudgetGroup As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(File.BudgetGroupGuid)
        If BudgetGroup IsNot Nothing Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_CCNAME"), BudgetGroup.Name, True))
        End If

        Dim FileStatus As VbmStatusCodeItem = Connection.Database.TableHandlers.FileStatus.FindByGuid(File.FileStatusGuid)
        If FileStatus IsNot Nothing Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_STATUS"), oAgora.Translate(FileStatus.Name), True))
        End If

        Dim Contact As VbmContact = Connection.Database.TableHandlers.Contact.FindByGuid(File.ContactGuid)
        If Contact IsNot Nothing Then
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@CONTACT_NAME"), Contact.Name, True))
            LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@CONTACT_EMAIL"), Contact.Email, True))
        End If

        ' A date still equal to DateTimeDefault counts as unset and produces no line.
        If File.DateDue <> DateTimeDefault Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_DUEDATE"), File.DateDue.ToString, True))
        If File.DateDispatched <> DateTimeDefault Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@DISPATCH_DATE"), File.DateDispatched.ToString, True))
        If File.DateReceived <> DateTimeDefault Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_DATERECD"), File.DateReceived.ToString, True))
        If File.DateValidated <> DateTimeDefault Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_LASTVALID"), File.DateValidated.ToString, True))
        If File.DateTransferred <> DateTimeDefault Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_LASTTFER"), File.DateTransferred.ToString, True))

        If File.DispatchPath <> "" Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@DISPATCH%", "@FILEPATH"), File.DispatchPath, True))

        ' Transfer style and delete action are printed only for adjustment groups; enum values not
        ' listed print nothing.
        If BudgetGroup IsNot Nothing AndAlso BudgetGroup.IsAdjustmentGroup Then
            If Workbook.IsRoughBook Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@ROUGH_BOOK"), Workbook.IsRoughBook.ToString, True))
            Select Case Workbook.TransferAsStyle
                Case VbmWorkbookTransferAsStyle.ComputeMovement : LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_TFERTYPE"), oAgora.Translate("@BGT_COMPMVMT"), True))
                Case VbmWorkbookTransferAsStyle.WriteAsTransactions : LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_TFERTYPE"), oAgora.Translate("@BGT_ASIS"), True))
            End Select
            Select Case Workbook.DeleteAction
                Case VbmWorkbookDeleteAction.DeleteLedgerData : LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_ONDELETE"), oAgora.Translate("@BGT_DELETEDATA"), True))
                Case VbmWorkbookDeleteAction.PreserveLedgerData : LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_ONDELETE"), oAgora.Translate("@BGT_DATAKEEP"), True))
            End Select
        End If

        ' The notes sheet is stored by code name but printed under its worksheet name.
        If Workbook.NotesWorksheet <> "" Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_NOTESHEET"), Workbook.FindWorksheetNameByCodeName(Workbook.NotesWorksheet), True))
        If File.Comments <> "" Then LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_COMMENTS"), File.Comments, True))
        LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@PROC_STATUS"), File.ProcessingStatusName(), True))

        If IncludeNotes Then
            Dim Notes As List(Of VbmNoteItem) = Connection.Database.TableHandlers.Notes.FindListByFileGuid(File.Guid)
            ' The blank line and the heading appear only when there is at least one note.
            If Notes.Count <> 0 Then
                LineQueue.Enqueue(New BudgetReportPrintCommand(BudgetReportDocumentLineStyle.TextEmptyLine))
                LineQueue.Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@BGT_NOTES"), New Font(oAgora.Direct.LocalClient.Engine.Language.CurrentFont, 10, FontStyle.Underline Or FontStyle.Bold)))
                For i As Integer = 0 To Notes.Count - 1
                    LineQueue.Enqueue(New BudgetReportPrintCommand(Notes(i).NoteDate.ToString, Notes(i).NoteText, False))
                Next
            End If
        End If

        If IncludeHistory Then
            ' History comes last and is appended by the auditing handler, keyed on File.Guid.
            Connection.Database.TableHandlers.Auditing.UpdateQueue(LineQueue, File.Guid)
        End If

    End Sub

End Class
