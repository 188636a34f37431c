Imports System.Xml
Imports System.IO
Imports ADODB
Imports Agora.Common.XLSharp

Partial Public Class VbmBudgetWorkbook
  Implements System.ICloneable, IBackupAndRestoreable

  Public Guid As String = ""
  Public Name As String = ""
  Public NotesWorksheet As String = ""
  Public FileImage() As Byte
  Public Worksheets As New List(Of VbmBudgetWorksheet)
  Public IsRoughBook As Boolean = False
  Public TransferAsStyle As VbmWorkbookTransferAsStyle = VbmWorkbookTransferAsStyle.ComputeMovement
  Public DeleteAction As VbmWorkbookDeleteAction = VbmWorkbookDeleteAction.DeleteLedgerData
  Private _XlSharpWorkbook As XLWorkbook = Nothing

  ''' <summary>
  ''' The copy is shallow. The clone shares the Worksheets list, the FileImage array and the cached
  ''' XLWorkbook with the original. Adding a sheet to one adds it to both.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim o As Object
    'Clone this instance
    o = Me.MemberwiseClone

    'Return the clone
    Return o
  End Function

  ''' <summary>
  ''' Guid and the cached XLWorkbook are not compared. Two workbooks with different guids but the
  ''' same content are equal.
  ''' </summary>
  Public Overloads Function Equals(ByVal o As VbmBudgetWorkbook) As Boolean
    ' ******************************************************************************************
    ' PURPOSE: Check if this item is an exact match to the one passed to us
    ' ******************************************************************************************
    'compare the properties of the items
    With Me
      If Not .Name = o.Name Then Return False
      If Not .NotesWorksheet = o.NotesWorksheet Then Return False
      If Not SytarelMain.oNeedle.ObjectTool.IsEqual(.FileImage, o.FileImage) Then Return False

      ' Worksheets are compared by position, so the same sheets in a different order are not
      ' equal.
      If Not .Worksheets.Count = o.Worksheets.Count Then Return False
      For iI As Integer = 0 To .Worksheets.Count - 1
        If Not .Worksheets(iI).Equals(o.Worksheets(iI)) Then Return False
      Next

      If Not .IsRoughBook = o.IsRoughBook Then Return False
      If Not .TransferAsStyle = o.TransferAsStyle Then Return False
      If Not .DeleteAction = o.DeleteAction Then Return False
    End With

    'if we get to this point, the items are identical
    Return True
  End Function

  ''' <summary>
  ''' Returns the index of the first sheet with that code name, or -1 if none matches.
  ''' </summary>
  Public Function FindWorksheetIndexByCodeName(ByVal CodeName As String) As Integer
    Dim iI As Integer
    'loop thru worksheets
    For iI = 0 To Worksheets.Count - 1
      If Worksheets(iI).CodeName = CodeName Then Return iI
    Next

    'if we get to this point, the worksheet was not found
    Return -1
  End Function

  Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
    Get
      Return ""
    End Get
  End Property


  Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
    Dim iI As Integer

    'save the properties of the item
    Writer.WriteElementString("Guid", Guid)
    Writer.WriteElementString("Name", Name)
    Writer.WriteElementString("NotesWorksheet", NotesWorksheet)
    ' The image goes to its own file, "<name without extension>_<guid><extension>". For example,
    ' "Budget.xls" with guid "G1" becomes "Budget_G1.xls". Restore for version 3 and later
    ' rebuilds this path from Name and Guid, so both must be read before the file.
    oNeedle.ByteArrayToFile(FileImage, WorkingFolder & System.IO.Path.DirectorySeparatorChar & _
                            System.IO.Path.GetFileNameWithoutExtension(Name) & "_" & Guid & _
                            System.IO.Path.GetExtension(Name))
    Writer.WriteElementString("IsRoughBook", IsRoughBook.ToString())
    ' Enums are written as numbers and read back with CInt.
    Writer.WriteElementString("TransferAsStyle", CStr(TransferAsStyle))
    Writer.WriteElementString("DeleteAction", CStr(DeleteAction))


    Writer.WriteStartElement("Worksheets")
    ' The Count attribute tells Restore how many Item elements to read.
    Writer.WriteAttributeString("Count", Worksheets.Count.ToString())
    For iI = 0 To Worksheets.Count - 1
      Writer.WriteStartElement("Item")
      Worksheets(iI).Persist(Writer, WorkingFolder)
      Writer.WriteEndElement()
    Next
    Writer.WriteEndElement()

    Return True
  End Function

  ''' <summary>
  ''' Versions 1 and 2 keep the image inline as base64 after a FileSize element. Later versions read
  ''' it from the side file. Only versions after 1 carry the three flag elements.
  ''' </summary>
  Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
    Dim iCount As Integer
    Dim objWorksheet As VbmBudgetWorksheet
    Dim obcWorksheets As New List(Of VbmBudgetWorksheet)
    Dim iFileSize As Integer

    Guid = Reader.ReadElementString("Guid")
    Name = Reader.ReadElementString("Name")
    NotesWorksheet = Reader.ReadElementString("NotesWorksheet")

    If BackupVersion <= 2 Then
      ' FileSize sets the buffer length. A size of 0 gives ReDim FileImage(-1), which is an empty
      ' array.
      iFileSize = Reader.ReadElementString("FileSize")
      Reader.Read()
      ReDim FileImage(iFileSize - 1)

      Try
        Reader.ReadBase64(FileImage, 0, iFileSize)
      Catch ex As Exception
        oAgora.Debug.Warning("Unable to read File Image", Guid, Name, CStr(iFileSize), CStr(FileImage.Length), ex.Message)
        ' Returns False with Guid, Name and NotesWorksheet already replaced and the reader inside
        ' the image element.
        Return False

      End Try

      Reader.Read()
      Reader.Read()
    Else
      FileImage = oNeedle.FileToByteArray(WorkingFolder & System.IO.Path.DirectorySeparatorChar & _
                                          System.IO.Path.GetFileNameWithoutExtension(Name) & "_" & Guid & _
                                          System.IO.Path.GetExtension(Name))
    End If

    If BackupVersion > 1 Then
      IsRoughBook = CBool(Reader.ReadElementString("IsRoughBook"))
      TransferAsStyle = CInt(Reader.ReadElementString("TransferAsStyle"))
      DeleteAction = CInt(Reader.ReadElementString("DeleteAction"))
      ' This moves onto the Worksheets element, whose first attribute is Count.
      Reader.Read()
    End If


    'restore the worksheet objects
    iCount = Reader.GetAttribute(0)
    ' An empty list is written as a single empty element, so one Read passes it. Otherwise the
    ' reads move the reader to the first Item start tag.
    If Not iCount = 0 Then
      Reader.Read()
      Reader.Read()

      For iI As Integer = 0 To iCount - 1
        Reader.ReadStartElement("Item")
        objWorksheet = New VbmBudgetWorksheet
        objWorksheet.Restore(Reader, BackupVersion, WorkingFolder)
        obcWorksheets.Add(objWorksheet)
        Reader.ReadEndElement()
      Next

      Reader.ReadEndElement()
    Else
      Reader.Read()
    End If
    ' The list is replaced only after every item has been read. An exception in the loop leaves
    ' the previous Worksheets untouched.
    Worksheets = obcWorksheets

    Return True
  End Function

  ''' <summary>
  ''' Works on Item, not Me. Item.FileImage is written to a temp file and opened in Excel, where the
  ''' marker properties are removed and Item.Guid is stamped into the workbook. Each visible sheet
  ''' is listed into Sheets. The workbook is saved and closed, and Item.FileImage is replaced with
  ''' the compressed result. Any exception returns False.
  ''' </summary>
  Public Function PrepareWorkbookFromImport(ByVal Item As VbmBudgetWorkbook, ByRef Sheets As List(Of VbmBudgetWorksheet)) As Boolean
    ' ******************************************************************************************
    ' PURPOSE:  Prepare the workbook, since in this case have not yet opened the workbook, but have the file Image
    ' ******************************************************************************************
    Dim iI As Integer
    Dim obcWorksheets As New List(Of VbmBudgetWorksheet)
    Dim sFileName, sTempFile As String
    Dim objWorksheet As Excel.Worksheet
    Dim objWorkbookPxlWorkbook As Excel.Workbook
    Dim objWorksheetVbmBudgetWorksheet As VbmBudgetWorksheet

    Try
      ' Excel calls below address the workbook by this file name. The guid prefix keeps two books
      ' with the same Name apart, e.g. "G1" + "Budget" gives "G1Budget.xls".
      sFileName = Item.Guid + Item.Name + ".xls"
      sTempFile = System.IO.Path.GetTempPath + "Renverex\SYTAREL\" + sFileName

      'save the file image as a temp file
      If Not oNeedle.ByteArrayToFile(Item.FileImage, sTempFile) Then Return False

      'open the temp file
      If Not oExcel.WorkbookOpen(sTempFile, False) Then Return False

      'remove all old leaf properties (in case Leaf properties were saved at design time)
      oExcel.WorkbookPropertiesDelete(sFileName, "Leaf")
      oExcel.WorkbookPropertiesDelete(sFileName, "OpenedBySystem")
      oExcel.WorkbookPropertiesDelete(sFileName, "LsAgOpenedBySystem") '17Nov2006
      oExcel.WorkbookPropertiesDelete(sFileName, "LsAgLeaf") '17Nov2006
      oExcel.WorkbookPropertiesSetValue(sFileName, "GvbmBookGuid", Item.Guid)

      'create pxl link between the worksheet and the workbook as well
      objWorkbookPxlWorkbook = oExcel.Application.Workbooks(sFileName)

      'read each worksheet, create a worksheet object for each valid leaf
      For iI = 1 To objWorkbookPxlWorkbook.Worksheets.Count
        ' The Excel Worksheets collection is 1-based.
        objWorksheet = objWorkbookPxlWorkbook.Worksheets(iI)
        ' Hidden and very hidden sheets get no worksheet object.
        If objWorksheet.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
          objWorksheetVbmBudgetWorksheet = New VbmBudgetWorksheet
          objWorksheetVbmBudgetWorksheet.CodeName = objWorksheet.CodeName
          objWorksheetVbmBudgetWorksheet.SheetName = objWorksheet.Name
          objWorksheetVbmBudgetWorksheet.WorkbookGuid = Item.Guid
          obcWorksheets.Add(objWorksheetVbmBudgetWorksheet)
        End If
      Next

      ' Sheets is set before the save. If saving throws, Sheets is already replaced but FileImage
      ' is not.
      Sheets = obcWorksheets

      'save workbook
      objWorkbookPxlWorkbook.Save()
      ' Marking the workbook saved and closing without saving avoids a prompt. The collection lets
      ' the interop references go before the file is read back.
      objWorkbookPxlWorkbook.Saved = True
      objWorkbookPxlWorkbook.Close(False)
      objWorkbookPxlWorkbook = Nothing
      GC.Collect()

      ' From here on FileImage holds compressed bytes, which is what EnsureXlSharpWorkbookExists
      ' expects.
      Item.FileImage = Xceed.Compression.QuickCompression.Compress(oNeedle.FileToByteArray(sTempFile))

      Return True
    Catch ex As Exception
      ' No Return follows, so the function yields False.
      oAgora.Debug.Warning(ex.Message)
    Finally
      ' The temp file goes on every path; one that Excel still holds is left.
      Try
        File.Delete(sTempFile)
      Catch
      End Try
    End Try
  End Function

  ''' <summary>
  ''' The keys are code names and the values are sheet names. When the image cannot be loaded, an
  ''' empty list is returned instead of Nothing.
  ''' </summary>
  Public ReadOnly Property WorksheetDetails As SortedList(Of String, String)
    Get
      Dim XlSheetDetails As SortedList(Of String, String)

      If Not EnsureXlSharpWorkbookExists() Then
        Return New SortedList(Of String, String)
      End If

      XlSheetDetails = XlSharp.FindWorksheetDetails(_XlSharpWorkbook, True)

      Return XlSheetDetails
    End Get
  End Property

  ''' <summary>
  ''' Returns "" when the code name is not in the workbook.
  ''' </summary>
  Public Function FindWorksheetNameByCodeName(ByVal CodeName As String) As String
    Dim Sheets As SortedList(Of String, String)
    Dim sName As String = ""

    Sheets = WorksheetDetails
    If Not Sheets.TryGetValue(CodeName, sName) Then
      Return ""
    Else
      Return sName
    End If
  End Function


  ''' <summary>
  ''' The workbook is loaded once and cached. Later changes to FileImage are not reflected.
  ''' GetTempFileName creates an empty placeholder, and the image is written to that name plus
  ''' ".xls".
  ''' </summary>
  Private Function EnsureXlSharpWorkbookExists() As Boolean

    If Not _XlSharpWorkbook Is Nothing Then
      Return True
    End If
    Dim tmpFilename As String = System.IO.Path.GetTempFileName
    Dim xlsFilename As String = tmpFilename & ".xls"

    Try
      oNeedle.ByteArrayToFile(Xceed.Compression.QuickCompression.Decompress(FileImage), xlsFilename)
      _XlSharpWorkbook = XlSharp.FindWorkbook(xlsFilename)
    Finally
      File.Delete(tmpFilename)
      File.Delete(xlsFilename)
    End Try

    ' False when XlSharp.FindWorkbook could not open the file.
    Return Not _XlSharpWorkbook Is Nothing
  End Function


  ''' <summary>
  ''' Returns the code name the user picks, or "" on cancel or on any exception.
  ''' </summary>
  Public Function LookupWorksheets(ByVal Connection As TreeItemConnection, ByVal DefaultCodeName As String) As String
    ' **********************************************************************************
    ' PURPOSE:    present a pop-up for user to choose the NoteSheet worksheet from this workbook
    ' **********************************************************************************
    'this function allow the user to choose the workbook to be linked with the structure
    Dim oLookupDetail As Agora.Needle.Lookup.DetailBasic
    Dim oLookup As Agora.Needle.LookupBasic

    Try
      ' GetWorksheetLookupData must fill oLookupDetail. If it stays Nothing, the next line throws
      ' and the method returns "".
      oLookupDetail = Nothing
      GetWorksheetLookupData(oLookupDetail, Connection, DefaultCodeName)

      'configure the lookup dialog
      oLookupDetail.Text = SytarelMain.oAgora.Translate("@BGT_NOTESHEET") 'set the title of the popup
      oLookupDetail.ColumnHeader(0).Text = SytarelMain.oAgora.Translate("@NAME")  'set the column headings

      'call the lookup dialog
      oLookup = New Agora.Needle.LookupBasic(oLookupDetail)
      ' After the dialog, each list item's Tag is an index into oLookupDetail's items, and that
      ' item's Tag holds the code name.
      oLookup.ShowDialog()

      'check results
      If Not oLookup.IsResultValid Then Return ""

      'return the CodeName
      Return CType(oLookupDetail.Item(CInt(oLookup.lvItem.SelectedItems(0).Tag)).Tag, String)
    Catch ex As Exception
    Finally
      If oLookup IsNot Nothing Then oLookup.Dispose()
    End Try

    Return ""
  End Function

    ''' <summary>
    ''' The rows of the lookup dialog: the worksheets, tagged with their code names.
    ''' </summary>
    Private Sub GetWorksheetLookupData(ByRef Detail As Agora.Needle.Lookup.DetailBasic, ByVal Connection As TreeItemConnection, ByVal DefaultCodeName As String)
    LookupDataFill(Detail, Worksheets.ConvertAll(Function(i) i.SheetName), Worksheets.ConvertAll(Function(i) i.CodeName), DefaultCodeName)
    End Sub


End Class
