Imports System.Xml
Imports Agora.Engine

''' <summary>
''' A note on one specific file
''' </summary>
Public Class VbmNoteItem
    Implements ICloneable
    Implements IBackupAndRestoreable


    Public Guid As String = ""
    Public FileGuid As String = ""
    ''' <summary>
    ''' The constructor replaces this default with the current local time.
    ''' </summary>
    Public NoteDate As System.DateTime = DateTimeDefault
    Public NoteText As String = "" 'The note text being entered
    Public Sub New()

        Me.NoteDate = Now
        Me.NoteText = ""
        Me.FileGuid = ""

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        '**************************************************************************************************************************
        'Purpose:   Create a copy of this object
        'Parameters:None
        'Returns:   A cloned copy of this object
        '**************************************************************************************************************************
        Dim oReturn As Object

        oReturn = MemberwiseClone()

        Return oReturn

    End Function

    ''' <summary>
    ''' Dates are compared as text to the second, using the format that Persist writes. A restored
    ''' note therefore equals its source even though sub-second ticks are lost.
    ''' </summary>
    Public Function Equals(ByVal o As VbmNoteItem, ByVal WorkingFolder As String) As Boolean
        '****************************************************************************************************************
        'Purpose:   See whether this item is the same as another instance of the same object
        'Accepts:   The other instance for the object
        '           WorkingFolder: To store backupandrestoreable items
        'Returns:   True if the same, false if not
        '****************************************************************************************************************

        If Me.Guid <> o.Guid Then Return False

        If Me.FileGuid <> o.FileGuid Then Return False
        If Me.NoteDate.ToString("yyyyMMddHHmmss") <> o.NoteDate.ToString("yyyyMMddHHmmss") Then Return False
        If Me.NoteText <> o.NoteText Then Return False

        Return True

    End Function

#Region "Backup and Restore Implementation"
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("Guid", Guid)
        Writer.WriteElementString("FileGuid", Me.FileGuid)
        ' The date is stored as 14 digits to the second, with no time zone, so a restore gives
        ' back the same local clock time.
        Writer.WriteElementString("NoteDate", Me.NoteDate.ToString("yyyyMMddHHmmss"))
        Writer.WriteElementString("NoteText", Me.NoteText)

        Return True
    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Me.Guid = Reader.ReadElementString("Guid")
        Me.FileGuid = Reader.ReadElementString("FileGuid")
        ' ParseExact throws FormatException unless the text is exactly in the 14-digit form
        ' written by Persist.
        Me.NoteDate = DateTime.ParseExact(Reader.ReadElementString("NoteDate"), "yyyyMMddHHmmss", Globalization.CultureInfo.CurrentCulture)
        Me.NoteText = Reader.ReadElementString("NoteText")

        Return True
    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

#End Region

End Class
