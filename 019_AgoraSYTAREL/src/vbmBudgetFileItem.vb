' Holds the record of a budget file, plus a helper that pairs that record with its stored,
' compressed content. VbmBudgetFileItem keeps the file's links to a profile, budget group, status
' code and contact, along with its key dates and a processing status. It writes these to XML in a
' fixed order and reads them back the same way, and it derives the processing status from a
' status-code item and a worksheet count. The helper opens the content by decompressing it into a
' temporary folder, launching it in its associated application and registering it with the
' connection's file monitor. It also resolves the budget through the budget group table.
Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Xml
Imports Xceed.Compression

Public Class VbmBudgetFileItem
    Implements ICloneable
    Implements IBackupAndRestoreable
 
    Public Guid As String
    Public Name As String
    Public ProfileGuid As String
    Public BudgetGroupGuid As String
    ''' <summary>
    ''' Persist does not write this field and Restore does not read it, so a restored item keeps the
    ''' type passed to its constructor.
    ''' </summary>
    Public FileType As VbmBudgetFileType
    Public FileGuid As String
    ''' <summary>
    ''' This is the key that UpdateProcessingStatus looks up in the FileStatus table.
    ''' </summary>
    Public FileStatusGuid As String
    Public ContactGuid As String
    Public DateDue As DateTime
    Public DisplayIndex As Integer
    Public DispatchPath As String
    Public Comments As String
    Public DateDispatched As DateTime
    Public DateReceived As DateTime
    Public DateValidated As DateTime
    Public DateTransferred As DateTime
    Public ProcessingStatus As VbmBudgetFileProcessingStatus
    Public Const VbmBudgetFileTransferStatusSystemCount As Integer = 3

    ''' <summary>
    ''' Clears every field, then applies the given type, the status key "1" and NotReady. FileType
    ''' and ProcessingStatus pass briefly through IsInvalid before being overwritten.
    ''' </summary>
    Public Sub New(ByVal FileType As VbmBudgetFileType)

        Guid = ""
        Name = ""
        ProfileGuid = ""
        BudgetGroupGuid = ""
        Me.FileType = VbmBudgetFileType.IsInvalid
        FileGuid = ""
        FileStatusGuid = ""
        ContactGuid = ""
        DateDue = SytarelMain.DateTimeDefault
        DisplayIndex = 0
        DispatchPath = ""
        Comments = ""
        DateDispatched = SytarelMain.DateTimeDefault
        DateReceived = SytarelMain.DateTimeDefault
        DateValidated = SytarelMain.DateTimeDefault
        DateTransferred = SytarelMain.DateTimeDefault
        ProcessingStatus = VbmBudgetFileProcessingStatus.IsInvalid

        Me.FileType = FileType
        ' CStr(1) yields the string "1", which is the initial status key.
        FileStatusGuid = CStr(1)
        ProcessingStatus = VbmBudgetFileProcessingStatus.NotReady

    End Sub

    ''' <summary>
    ''' A shallow copy is enough, because all fields are value types or Strings.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Return Me.MemberwiseClone()

    End Function

    ''' <summary>
    ''' Compares every field except Guid, so an identical copy stored under a new Guid still counts
    ''' as equal. Dates are compared through their yyyyMMddHHmmss text, so values that differ only
    ''' below one second compare equal, which matches the precision Persist keeps. o must not be
    ''' Nothing.
    ''' </summary>
    Public Overloads Function Equals(ByVal o As VbmBudgetFileItem) As Boolean

        If Name <> o.Name Then Return False
        If ProfileGuid <> o.ProfileGuid Then Return False
        If BudgetGroupGuid <> o.BudgetGroupGuid Then Return False
        If FileType <> o.FileType Then Return False
        If FileGuid <> o.FileGuid Then Return False
        If FileStatusGuid <> o.FileStatusGuid Then Return False
        If ContactGuid <> o.ContactGuid Then Return False
        If DateDue.ToString("yyyyMMddHHmmss") <> o.DateDue.ToString("yyyyMMddHHmmss") Then Return False
        If DisplayIndex <> o.DisplayIndex Then Return False
        If DispatchPath <> o.DispatchPath Then Return False
        If Comments <> o.Comments Then Return False
        If DateDispatched.ToString("yyyyMMddHHmmss") <> o.DateDispatched.ToString("yyyyMMddHHmmss") Then Return False
        If DateReceived.ToString("yyyyMMddHHmmss") <> o.DateReceived.ToString("yyyyMMddHHmmss") Then Return False
        If DateValidated.ToString("yyyyMMddHHmmss") <> o.DateValidated.ToString("yyyyMMddHHmmss") Then Return False
        If DateTransferred.ToString("yyyyMMddHHmmss") <> o.DateTransferred.ToString("yyyyMMddHHmmss") Then Return False
        If ProcessingStatus <> o.ProcessingStatus Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Returns the translated display name of the status. A numeric value outside the enum logs a
    ''' warning and yields an empty string.
    ''' </summary>
    Public Function ProcessingStatusName() As String

        Select Case ProcessingStatus
            Case VbmBudgetFileProcessingStatus.IsInvalid
                Return SytarelMain.oAgora.Translate("@INVALID")
            Case VbmBudgetFileProcessingStatus.NotReady
                Return SytarelMain.oAgora.Translate("@READY_NOT")
            Case VbmBudgetFileProcessingStatus.Ready
                Return SytarelMain.oAgora.Translate("@READY")
            Case VbmBudgetFileProcessingStatus.Failed
                Return SytarelMain.oAgora.Translate("@FAILED")
            Case VbmBudgetFileProcessingStatus.Validated
                Return SytarelMain.oAgora.Translate("@VALIDATED")
            Case VbmBudgetFileProcessingStatus.Transferred
                Return SytarelMain.oAgora.Translate("@TRANSFERRED")
            Case Else
                SytarelMain.oAgora.Debug.Warning("Unhandled ProcessingStatus", CStr(CInt(ProcessingStatus)))
                Return ""
        End Select

    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Writes the fields in the fixed order Restore reads them back; FileType is not written. Dates
    ''' are written to the second, so sub-second parts are lost. Always returns True.
    ''' </summary>
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("Guid", Guid)
        Writer.WriteElementString("Name", Name)
        Writer.WriteElementString("ProfileGuid", ProfileGuid)
        Writer.WriteElementString("BudgetGroupGuid", BudgetGroupGuid)
        Writer.WriteElementString("FileGuid", FileGuid)
        Writer.WriteElementString("FileStatusGuid", FileStatusGuid)
        Writer.WriteElementString("ContactGuid", ContactGuid)
        Writer.WriteElementString("DateDue", DateDue.ToString("yyyyMMddHHmmss"))
        Writer.WriteElementString("DisplayIndex", DisplayIndex.ToString)
        Writer.WriteElementString("DispatchPath", DispatchPath)
        Writer.WriteElementString("Comments", Comments)
        Writer.WriteElementString("DateDispatched", DateDispatched.ToString("yyyyMMddHHmmss"))
        Writer.WriteElementString("DateReceived", DateReceived.ToString("yyyyMMddHHmmss"))
        Writer.WriteElementString("DateValidated", DateValidated.ToString("yyyyMMddHHmmss"))
        Writer.WriteElementString("DateTransferred", DateTransferred.ToString("yyyyMMddHHmmss"))
        Writer.WriteElementString("ProcessingStatus", CInt(ProcessingStatus).ToString)

        Return True

    End Function

    ''' <summary>
    ''' Must follow Persist's order exactly, because each ReadElementString requires the next
    ''' element to carry that name. BackupVersion and WorkingFolder are not used.
    ''' </summary>
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Guid = Reader.ReadElementString("Guid")
        Name = Reader.ReadElementString("Name")
        ProfileGuid = Reader.ReadElementString("ProfileGuid")
        BudgetGroupGuid = Reader.ReadElementString("BudgetGroupGuid")
        FileGuid = Reader.ReadElementString("FileGuid")
        FileStatusGuid = Reader.ReadElementString("FileStatusGuid")
        ContactGuid = Reader.ReadElementString("ContactGuid")
        DateDue = Date.ParseExact(Reader.ReadElementString("DateDue"), "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture)
        DisplayIndex = CInt(Reader.ReadElementString("DisplayIndex"))
        DispatchPath = Reader.ReadElementString("DispatchPath")
        Comments = Reader.ReadElementString("Comments")
        DateDispatched = Date.ParseExact(Reader.ReadElementString("DateDispatched"), "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture)
        DateReceived = Date.ParseExact(Reader.ReadElementString("DateReceived"), "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture)
        DateValidated = Date.ParseExact(Reader.ReadElementString("DateValidated"), "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture)
        DateTransferred = Date.ParseExact(Reader.ReadElementString("DateTransferred"), "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture)
        ' CType accepts any integer, including values with no matching member; such values make
        ' ProcessingStatusName warn and return an empty string.
        ProcessingStatus = CType(CInt(Reader.ReadElementString("ProcessingStatus")), VbmBudgetFileProcessingStatus)

        Return True

    End Function

    ''' <summary>
    ''' Returns a single untranslated letter per status, so the codes are the same in every
    ''' language. For example, Validated gives "V", and values outside the enum give an empty
    ''' string.
    ''' </summary>
    Public Function FilterValueProcessingStatus() As String

        Select Case ProcessingStatus
            Case VbmBudgetFileProcessingStatus.IsInvalid : Return "I"
            Case VbmBudgetFileProcessingStatus.NotReady : Return "N"
            Case VbmBudgetFileProcessingStatus.Ready : Return "R"
            Case VbmBudgetFileProcessingStatus.Validated : Return "V"
            Case VbmBudgetFileProcessingStatus.Failed : Return "F"
            Case VbmBudgetFileProcessingStatus.Transferred : Return "T"
            Case Else : Return ""
        End Select

    End Function

    ''' <summary>
    ''' Resolves FileStatusGuid through the connection's FileStatus table and passes the result to
    ''' the overload below, which treats Nothing as NotReady.
    ''' </summary>
    Public Sub UpdateProcessingStatus(ByVal Connection As TreeItemConnection, ByVal WorkSheetCount As Integer)

        UpdateProcessingStatus(Connection.Database.TableHandlers.FileStatus.FindByGuid(FileStatusGuid), WorkSheetCount)

    End Sub

    ''' <summary>
    ''' Sets Ready only when the status allows transfer and WorkSheetCount is not zero. For example,
    ''' a transfer-allowed status with a count of 0 gives NotReady, while a count of 3 gives Ready.
    ''' Every other case gives NotReady, so this overwrites a Failed, Validated or Transferred
    ''' value.
    ''' </summary>
    Public Sub UpdateProcessingStatus(ByVal FileStatus As VbmStatusCodeItem, ByVal WorkSheetCount As Integer)

        If FileStatus Is Nothing Then
            ProcessingStatus = VbmBudgetFileProcessingStatus.NotReady
            Return
        End If

        If FileStatus.IsTransferAllowed Then
            If WorkSheetCount = 0 Then
                ProcessingStatus = VbmBudgetFileProcessingStatus.NotReady
            Else
                ProcessingStatus = VbmBudgetFileProcessingStatus.Ready
            End If
        Else
            ProcessingStatus = VbmBudgetFileProcessingStatus.NotReady
        End If

    End Sub

End Class

''' <summary>
''' Pairs a budget file record with its stored content so that the two are cloned, compared and
''' opened together.
''' </summary>
Public Class VbmBudgetFileItemHelperStoredFile
    Implements ICloneable

    Public File As VbmBudgetFileItem
    Public StoredFile As VbmStoredFile

    ''' <summary>
    ''' Starts as a budget file of type StoredFile with a new, empty stored file.
    ''' </summary>
    Public Sub New()
        File = New VbmBudgetFileItem(VbmBudgetFileType.StoredFile)
        StoredFile = New VbmStoredFile
    End Sub

    ''' <summary>
    ''' After the shallow copy, both references are replaced with clones. Changing the copy's File
    ''' or StoredFile fields therefore leaves the original untouched.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim objClone As VbmBudgetFileItemHelperStoredFile = CType(MemberwiseClone(), VbmBudgetFileItemHelperStoredFile)

        objClone.File = CType(File.Clone, VbmBudgetFileItem)
        objClone.StoredFile = CType(StoredFile.Clone, VbmStoredFile)

        Return objClone

    End Function

    ''' <summary>
    ''' The pair is equal only when both parts are equal, and File uses the field-by-field overload
    ''' above.
    ''' </summary>
    Public Overloads Function Equals(ByVal o As VbmBudgetFileItemHelperStoredFile) As Boolean

        If File.Equals(o.File) = False Then Return False
        If StoredFile.Equals(o.StoredFile) = False Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Decompresses the stored bytes to a temporary path and opens the file. Because of OrElse, the
    ''' launch happens only after the write succeeds. If either step fails, the user sees an error
    ''' naming the file and the temporary copy is deleted.
    ''' </summary>
    Public Sub Open(ByVal Connection As TreeItemConnection)

        ' GetTempPath ends with a separator, and the Guid is prefixed directly to the name. For
        ' example, Guid "abc" and Name "plan.doc" give "abcplan.doc", which keeps different files
        ' with the same name apart.
        Dim FilePath As String = System.IO.Path.GetTempPath() & "Renverex\SYTAREL\" & File.Guid & File.Name
        ' If a document is already extracted and the monitor reports it open, the method returns
        ' without rewriting or relaunching it.
        If StoredFile.FileType = VbmStoredFileStyle.Doc Then
            If System.IO.File.Exists(FilePath) Then
                ' We need to check it is not already open in a running instance of word
                If Connection.FileMonitor.FileIsOpen(FilePath) Then Return
            End If
        End If

        ' Write stored file to temporary folder
        If SytarelMain.oNeedle.ByteArrayToFile(QuickCompression.Decompress(StoredFile.FileImage), FilePath) = False OrElse _
           Open(Connection, FilePath) = False Then

            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@FILE_OPEN_ERR", File.Name), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)

            ' So now we cannot open it lets kill it
            System.IO.File.Delete(FilePath)

        End If

    End Sub

    ''' <summary>
    ''' Finds the file's budget group by BudgetGroupGuid and asks that group for its budget. If the
    ''' lookup yields Nothing, the next line throws a NullReferenceException.
    ''' </summary>
    Default Public ReadOnly Property Budget(ByVal Connection As TreeItemConnection) As VbmBudgetItem
        Get
            Dim BudgetGroup As VbmBudgetGroupItem

            BudgetGroup = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(File.BudgetGroupGuid)
            Return BudgetGroup.Budget(Connection)
        End Get
    End Property

    ''' <summary>
    ''' Launches the file through the shell and then registers it with the file monitor under
    ''' File.Guid. Ice files are monitored in VisionExecutiveStyle mode and all other types in
    ''' OpenUntilClosed mode. Any exception, for instance when no application is associated with the
    ''' extension, results in False instead of propagating.
    ''' </summary>
    Private Function Open(ByVal Connection As TreeItemConnection, ByVal FilePath As String) As Boolean

        Dim FileMonitorOpenType As FileMonitorFileOpenStyle

        Try

            ' Open File In Its Associated Application
            Dim StartInfo As New ProcessStartInfo
            ' UseShellExecute makes Windows open a document with the application registered for
            ' its extension.
            StartInfo.UseShellExecute = True
            StartInfo.FileName = FilePath
            Process.Start(StartInfo)

            FileMonitorOpenType = FileMonitorFileOpenStyle.OpenUntilClosed
            Select Case StoredFile.FileType
                Case VbmStoredFileStyle.Ice
                    FileMonitorOpenType = FileMonitorFileOpenStyle.VisionExecutiveStyle
            End Select

            ' Monitoring starts only after the launch succeeds. If this call throws, the method
            ' still returns False, and the caller then deletes the file.
            Connection.FileMonitor.StartMonitoringFile(FilePath, FileMonitorOpenType, File.Guid)

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

End Class
