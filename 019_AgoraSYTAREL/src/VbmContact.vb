Imports System.Xml
Imports Agora.Engine

''' <summary>
''' A user definition
''' </summary>
Public Class VbmContact
    Implements ICloneable
    Implements IBackupAndRestoreable

    ''' <summary>
    ''' Every field starts as an empty string, so ToString and Persist never meet Nothing on a new
    ''' contact.
    ''' </summary>
    Public Guid As String = ""
    Public Name As String = "" 'The users name
    Public Description As String = "" 'Explanation of the users role (not required in Compact mode)
    Public Email As String = "" 'The users e-mail address (mandatory in both Studio and Compact modes)
    Public Telephone As String = ""
    Public Facsimile As String = ""

    Public Function Clone() As Object Implements System.ICloneable.Clone
        '**************************************************************************************************************************
        'Purpose:   Create a copy of this object
        'Parameters:None
        'Returns:   A cloned copy of this object
        '**************************************************************************************************************************
        Dim oReturn As Object

        ' All fields are strings, which cannot be changed in place, so a shallow copy is enough.
        oReturn = MemberwiseClone()

        Return oReturn

    End Function
    Function Equals(ByVal o As VbmContact) As Boolean
        '****************************************************************************************************************
        'Purpose:   See whether this item is the same as another instance of the same object
        'Accepts:   The other instance for the object
        'Returns:   True if the same, false if not
        '****************************************************************************************************************

        If Me.Guid <> o.Guid Then Return False
        If Me.Name <> o.Name Then Return False
        If Me.Description <> o.Description Then Return False
        If Me.Email <> o.Email Then Return False
        If Me.Telephone <> o.Telephone Then Return False
        If Me.Facsimile <> o.Facsimile Then Return False

        Return True

    End Function

    Public Function DisplayName() As String
        '************************************************************************************************************
        'Purpose: Create the displayname for a Contact whether full or compact mode
        'Inputs: Contact object
        'Returns: A string
        '************************************************************************************************************
        Return Me.Name

    End Function
    ''' <summary>
    ''' No space is put before the bracket. For example, Name "Admin" and Email "admin" give
    ''' "Admin(admin)".
    ''' </summary>
    Public Function DisplayNameFull() As String
        '************************************************************************************************************
        'Purpose: Create the display name for a Preperator or Validator person for item in reports
        'Inputs:  Contact object
        'Returns: a string
        '************************************************************************************************************
        Return DisplayName() & "(" & Email & ")"
    End Function

#Region "Backup and Restore Implementation"

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        ' This order must match the version 2 and later branch of Restore.
        Writer.WriteElementString("Guid", Me.Guid)
        Writer.WriteElementString("Name", Me.Name)
        Writer.WriteElementString("Description", Me.Description)
        Writer.WriteElementString("Email", Me.Email)
        Writer.WriteElementString("Telephone", Me.Telephone)
        Writer.WriteElementString("Facsimile", Me.Facsimile)
        Return True

    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        ' Version 1 backups held three name parts. The first name becomes Name and the middle name
        ' becomes Description. Telephone and fax are blanked because they did not exist in that
        ' format.
        If BackupVersion = 1 Then
            Guid = Reader.ReadElementString("Guid")
            Dim NameFirst As String = ""
            Dim NameLast As String
            Dim NameMiddle As String = ""
            NameLast = ""
            NameFirst = Reader.ReadElementString("NameFirst")
            NameMiddle = Reader.ReadElementString("NameMiddle")
            ' The last name is read only to move the reader on to Email. Its value is discarded.
            NameLast = Reader.ReadElementString("NameLast")
            Name = NameFirst
            Description = NameMiddle
            Email = Reader.ReadElementString("Email")
            Telephone = ""
            Facsimile = ""
        End If

        ' For a version below 1 neither branch runs, so nothing is read and the fields keep their
        ' current values.
        If BackupVersion > 1 Then
            Guid = Reader.ReadElementString("Guid")
            Name = Reader.ReadElementString("Name")
            Description = Reader.ReadElementString("Description")
            Email = Reader.ReadElementString("Email")
            Telephone = Reader.ReadElementString("Telephone")
            Facsimile = Reader.ReadElementString("Facsimile")
        End If

        Return True

    End Function

#End Region

    ''' <summary>
    ''' The name and e-mail lines are always present. Description, telephone and fax lines appear
    ''' only when not empty. Each line is joined with AppendLine and its label goes through
    ''' oAgora.Translate.
    ''' </summary>
    Public Overrides Function ToString() As String

        Dim oTextBuilder As New System.Text.StringBuilder

        'start with the name 
        oTextBuilder.Append(oAgora.Translate("@NAME") & " : " & Me.Name)

        'add the description if present
        If Me.Description <> "" Then
            oTextBuilder.AppendLine()
            oTextBuilder.Append(oAgora.Translate("@DESCRIPTION") & " : " & Me.Description)
        End If

        'add the mandatory email address
        oTextBuilder.AppendLine()
        oTextBuilder.Append(oAgora.Translate("@EMAIL_ADDRESS") & " : " & Me.Email)

        'add the telephone number if present
        If Me.Telephone <> "" Then
            oTextBuilder.AppendLine()
            oTextBuilder.Append(oAgora.Translate("@TELEPHONE") & " : " & Me.Telephone)
        End If

        'add the facsimile number if present 
        If Me.Facsimile <> "" Then
            oTextBuilder.AppendLine()
            oTextBuilder.Append(oAgora.Translate("@FACSIMILE") & " : " & Me.Facsimile)
        End If

        'and we are done
        Return oTextBuilder.ToString

    End Function

End Class
