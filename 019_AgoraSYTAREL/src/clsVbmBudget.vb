' Defines the budget tree: a VbmBudgetItem at the top, VbmBudgetGroupItem nodes under a budget or
' another group, and VbmBudgetSetupFile holding a named binary file. Groups link upward through
' ParentGuid and ParentType. Every class offers a shallow Clone and a field-by-field Equals, and
' implements backup by writing its fields as XML elements in a fixed order that Restore reads back
' in that same order. Parent budgets and child counts are resolved through the connection's table
' handlers.
Imports Agora.Needle.Extensions
Imports System.IO
Imports Agora.Needle.Crypto
Imports System.ComponentModel

Public Class VbmBudgetGroupItem
    Implements ICloneable
    Implements IBackupAndRestoreable

    Public Guid As String = ""
    Public Name As String = ""
    Public ProfileGuid As String = ""
    ''' <summary>
    ''' Holds the Guid of a budget or of another group, as ParentType says.
    ''' </summary>
    Public ParentGuid As String = ""
    Public ParentType As VbmBudgetGroupParentType
    Public IsAdjustmentGroup As Boolean = False
    Public ContactGuid As String = ""
    Public DateDue As DateTime = DateTimeDefault
    Public DisplayIndex As Integer = 0
    Public DispatchPath As String = ""

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim o As VbmBudgetGroupItem = MemberwiseClone()

        'No objects to replicate in this class.

        Return o

    End Function

    ''' <summary>
    ''' Guid is not compared, so two records with different ids but the same content count as equal.
    ''' DateDue is compared to the second, so 10:00:00.2 and 10:00:00.9 both format as …100000 and
    ''' match.
    ''' </summary>
    Public Function Equals(ByVal o As VbmBudgetGroupItem) As Boolean

        If Name <> o.Name Then Return False

        If ProfileGuid <> o.ProfileGuid Then Return False

        If ParentGuid <> o.ParentGuid Then Return False

        If ParentType <> o.ParentType Then Return False

        If IsAdjustmentGroup <> o.IsAdjustmentGroup Then Return False

        If ContactGuid <> o.ContactGuid Then Return False

        If DateDue.ToString("yyyyMMddHHmmss") <> o.DateDue.ToString("yyyyMMddHHmmss") Then Return False

        If DisplayIndex <> o.DisplayIndex Then Return False

        If DispatchPath <> o.DispatchPath Then Return False

        Return True

    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' ReadElementString reads elements in sequence and throws when a name does not match, so this
    ''' order must stay identical to Restore's.
    ''' </summary>
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        With Writer

            .WriteElementString("Guid", Guid)
            .WriteElementString("Name", Name)
            .WriteElementString("ProfileGuid", ProfileGuid)
            .WriteElementString("ParentGuid", ParentGuid)
            ' Written as its integer value and converted back implicitly in Restore.
            .WriteElementString("ParentType", CInt(ParentType).ToString)
            .WriteElementString("IsAdjustmentGroup", IsAdjustmentGroup.ToString)
            .WriteElementString("ContactGuid", ContactGuid.ToString)
            ' Fourteen digits, from the year down to seconds; fractions of a second are dropped.
            .WriteElementString("DateDue", DateDue.ToString("yyyyMMddHHmmss"))
            .WriteElementString("DisplayIndex", DisplayIndex.ToString)
            .WriteElementString("DispatchPath", DispatchPath)

        End With

        Return True

    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        With Reader

            Guid = .ReadElementString("Guid")
            Name = .ReadElementString("Name")
            ProfileGuid = .ReadElementString("ProfileGuid")
            ParentGuid = .ReadElementString("ParentGuid")
            ' These assignments rely on implicit string conversions: "True"/"False" from
            ' Boolean.ToString and the integer forms written by Persist parse back.
            ParentType = .ReadElementString("ParentType")
            IsAdjustmentGroup = .ReadElementString("IsAdjustmentGroup")
            ContactGuid = .ReadElementString("ContactGuid")
            ' Uses the same all-digit pattern as Persist, so the culture does not affect the
            ' parsed value.
            DateDue = DateTime.ParseExact(.ReadElementString("DateDue"), "yyyyMMddHHmmss", Globalization.CultureInfo.CurrentCulture)
            DisplayIndex = .ReadElementString("DisplayIndex")
            DispatchPath = .ReadElementString("DispatchPath")

        End With

        Return True

    End Function

    ''' <summary>
    ''' Recursive: a group whose parent is a budget looks that budget up directly; otherwise the
    ''' parent group is asked. Example: group C under group B under budget A resolves C → B → A.
    ''' </summary>
    Default Public ReadOnly Property Budget(ByVal Connection As TreeItemConnection) As VbmBudgetItem
        Get
            If ParentType = VbmBudgetGroupParentType.Budget Then
                Budget = Connection.Database.TableHandlers.Budget.FindByGuid(ParentGuid)
            Else
                ' ParentType = BGT_PTYP_GROUP Then
                Dim o As VbmBudgetGroupItem
                o = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(ParentGuid)
                Budget = o.Budget(Connection)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Counts only the groups directly under this one, not deeper descendants.
    ''' </summary>
    Public ReadOnly Property ChildCountGroup(ByVal Connection As TreeItemConnection) As Integer
        Get
            'Returns the number of immediate children
            Return Connection.Database.TableHandlers.BudgetGroup.FindGuidListByParentGuid(Guid).Count
        End Get
    End Property

    ''' <summary>
    ''' Counts files of the given type whose parent is this group, again only one level down.
    ''' </summary>
    Public ReadOnly Property ChildCountFile(ByVal Connection As TreeItemConnection, ByVal FileType As VbmBudgetFileType) As Integer
        Get
            'Returns the number of immediate children
            Return Connection.Database.TableHandlers.BudgetFile.FindListByParentAndFileType(Guid, FileType).Count
        End Get
    End Property

End Class

''' <summary>
''' Top node of the tree; groups point at it through ParentGuid with ParentType Budget.
''' </summary>
Public Class VbmBudgetItem
    Implements ICloneable
    Implements IBackupAndRestoreable

    Public Guid As String = ""
    Public Name As String = ""
    Public ProfileGuid As String = ""
    Public Version As Integer = 0
    Public IsAudit As Boolean = False
    Public ContactGuid As String = ""
    Public DateDue As DateTime = DateTimeDefault
    Public DisplayIndex As Integer = 0
    Public DispatchPath As String = "" 'Should only be utilised on the first level only

    ''' <summary>
    ''' Overrides the field initializers, so a new budget starts at Version 1 with IsAudit True;
    ''' Restore then overwrites both.
    ''' </summary>
    Public Sub New()
        Version = 1
        IsAudit = True
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim o As VbmBudgetItem = MemberwiseClone()

        Return o

    End Function

    ''' <summary>
    ''' As with groups, Guid is left out of the comparison, and DateDue is compared to the second.
    ''' </summary>
    Public Function Equals(ByVal o As VbmBudgetItem) As Boolean

        If Name <> o.Name Then Return False

        If ProfileGuid <> o.ProfileGuid Then Return False

        If Version <> o.Version Then Return False

        If IsAudit <> o.IsAudit Then Return False

        If ContactGuid <> o.ContactGuid Then Return False

        If DateDue.ToString("yyyyMMddHHmmss") <> o.DateDue.ToString("yyyyMMddHHmmss") Then Return False

        If DisplayIndex <> o.DisplayIndex Then Return False

        If DispatchPath <> o.DispatchPath Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Element order must match Restore for the same reason as in VbmBudgetGroupItem.
    ''' </summary>
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        With Writer
            .WriteElementString("Guid", Guid)
            .WriteElementString("Name", Name)
            .WriteElementString("ProfileGuid", ProfileGuid)
            .WriteElementString("Version", Version.ToString)
            .WriteElementString("IsAudit", IsAudit.ToString)
            .WriteElementString("ContactGuid", ContactGuid.ToString)
            .WriteElementString("DateDue", DateDue.ToString("yyyyMMddHHmmss"))
            .WriteElementString("DisplayIndex", DisplayIndex.ToString)
            .WriteElementString("DispatchPath", DispatchPath)
        End With

        Return True

    End Function

    Public Function Restore(ByVal Reader As Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        With Reader

            Guid = .ReadElementString("Guid")
            Name = .ReadElementString("Name")
            ProfileGuid = .ReadElementString("ProfileGuid")
            Version = .ReadElementString("Version")
            IsAudit = .ReadElementString("IsAudit")
            ContactGuid = .ReadElementString("ContactGuid")
            DateDue = DateTime.ParseExact(.ReadElementString("DateDue"), "yyyyMMddHHmmss", Globalization.CultureInfo.CurrentCulture)
            DisplayIndex = .ReadElementString("DisplayIndex")
            DispatchPath = .ReadElementString("DispatchPath")

        End With

        Return True

    End Function


    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Default property: the number of groups whose ParentGuid is this budget's Guid.
    ''' </summary>
    Default Public ReadOnly Property ChildCount(ByVal Connection As TreeItemConnection) As Integer
        Get
            'Returns the number of immediate children
            Return Connection.Database.TableHandlers.BudgetGroup.FindGuidListByParentGuid(Guid).Count
        End Get
    End Property

End Class

''' <summary>
''' A named binary file whose bytes travel beside the XML backup rather than inside it.
''' </summary>
Public Class VbmBudgetSetupFile
    Implements ICloneable
    Implements IBackupAndRestoreable

    Public Name As String = ""
    ' file image in binary form; length = file size
    Public FileImage As Byte()

    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim o As VbmBudgetSetupFile = MemberwiseClone()

        'No objects to replicate in this class.

        Return o

    End Function

    Public Function Equals(ByVal o As VbmBudgetSetupFile) As Boolean

        If Name <> o.Name Then Return False

        ' Compares the byte contents through the ObjectTool helper in addition to the name.
        If Not oNeedle.ObjectTool.IsEqual(FileImage, o.FileImage) Then Return False

        Return True

    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' Only Name goes into the XML; the bytes go to "&lt;Name&gt;.txt" in WorkingFolder, e.g. Name
    ''' "setup" gives WorkingFolder\setup.txt. If the path check fails, the Name element has already
    ''' been written.
    ''' </summary>
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("Name", Name)
        Dim FilePath As String = WorkingFolder & IO.Path.DirectorySeparatorChar & Name & ".txt"
        If Not IsWithinFolder(WorkingFolder, FilePath) Then Return False
        oNeedle.ByteArrayToFile(FileImage, FilePath)

        Return True

    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Name = Reader.ReadElementString("Name")

        ' Backups at version 2 or lower embed the bytes as base64 after a FileSize element; later
        ' versions read the side file that Persist writes.
        If BackupVersion <= 2 Then
            Dim FileSize As Integer = Reader.ReadElementString("FileSize")
            Reader.Read()
            ' FileSize - 1 is the upper bound, so the array holds exactly FileSize bytes; the Read
            ' calls around the base64 block step onto its content and then past it.
            ReDim FileImage(FileSize - 1)
            Reader.ReadBase64(FileImage, 0, FileSize)
            Reader.Read()
        Else
            Dim FilePath As String = WorkingFolder & IO.Path.DirectorySeparatorChar & Name & ".txt"
            If Not IsWithinFolder(WorkingFolder, FilePath) Then Return False
            FileImage = oNeedle.FileToByteArray(FilePath)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Resolves both paths and requires the full path to begin with the base plus a separator, so a
    ''' Name such as "..\x" yields False.
    ''' </summary>
    Private Shared Function IsWithinFolder(ByVal BaseFolder As String, ByVal FilePath As String) As Boolean
        Dim Base As String = IO.Path.GetFullPath(BaseFolder & IO.Path.DirectorySeparatorChar)
        If Not Base.EndsWith(IO.Path.DirectorySeparatorChar) Then Base &= IO.Path.DirectorySeparatorChar
        Dim Full As String = IO.Path.GetFullPath(FilePath)
        Return Full.StartsWith(Base, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Decodes the bytes as ASCII, where bytes above 127 become "?"; a missing or empty image gives
    ''' "".
    ''' </summary>
    Public ReadOnly Property FileBuffer() As String
        Get

            Dim u As New System.Text.ASCIIEncoding

            If FileImage Is Nothing Then Return ""
            If FileImage.Length = 0 Then Return ""

            Return u.GetString(FileImage)

        End Get
    End Property

End Class
