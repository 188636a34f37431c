Option Explicit On
Option Strict On
Imports System.IO
Imports Agora.Needle
Imports Agora.Engine


''' =======================================================================
''' <summary>
''' Generic SYTAREL Backup and Restore class to be used for file attachments
''' </summary>
''' <remarks>
''' Note that the Filename excludes the physical path, and should specify
''' at least the file extension.
''' </remarks>
''' =======================================================================
Public Class VbmStoredFile
    Implements ICloneable
    Implements IBackupAndRestoreable



    '   ----------------
    '   Public variables
    '   ----------------
    Public Guid As String = ""              ' Unique identifier
    Public FileName As String = ""          ' FileName excluding ExtendedPath
    Public FileType As VbmStoredFileStyle   ' File Type
    Public FileImage() As Byte              ' Actual file image


    ''' ===================================================================
    ''' <summary>
    ''' Create a copy of the object, passing back as an Object to be
    ''' cast by the receiver into the correct type
    ''' </summary>
    ''' <remarks>
    ''' The alternative is to create a New() copy of the object here.  However
    ''' for most simple objects, we take advantage of the fact that VB
    ''' .MemberwiseClone() will copy all values for use.  But objects and
    ''' collections referenced within the Object will also be copied as
    ''' references only.  So for complex Objects, we should also create
    ''' independent copies of the objects within Object
    ''' </remarks>
    ''' ===================================================================
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy is shallow, so the clone and the original share the same FileImage array.
        ' Changing bytes in one shows in the other, while assigning a new array does not.
        Clone = Me.MemberwiseClone()
    End Function
    Public Overloads Function Equals(ByVal o As VbmStoredFile) As Boolean

        '   ----------------------------------------------------
        '   Equality comparison, using all significant members
        '   ----------------------------------------------------
        Equals = False
        If Me.Guid <> o.Guid Then Exit Function
        If Me.FileName <> o.FileName Then Exit Function
        If Me.FileType <> o.FileType Then Exit Function
        ' The image bytes are compared via ObjectTool.IsEqual after the cheaper string and
        ' type checks have passed.
        If SytarelMain.oNeedle.ObjectTool.IsEqual(Me.FileImage, o.FileImage) = False Then Exit Function

        Return True

    End Function

    '   ================================================
    '   Implement the IBackupAndRestoreable interfaces
    '   ================================================

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            ' An empty name is returned by every record type in this file.
            Return ""
        End Get
    End Property

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("Guid", Me.Guid)
        Writer.WriteElementString("FileName", Me.FileName)
        ' The enum is stored as its integer value so Restore can cast it back.
        Writer.WriteElementString("FileType", CInt(Me.FileType).ToString)
        ' The attachment is written beside the XML as "<name>_<Guid><extension>", so
        ' "Report.doc" with Guid "G1" becomes "Report_G1.doc". Restore rebuilds this exact
        ' name, so both places must build it the same way.
        Dim FilePath As String = WorkingFolder & Path.DirectorySeparatorChar & System.IO.Path.GetFileNameWithoutExtension(FileName) & "_" & Guid & System.IO.Path.GetExtension(FileName)
        ' A FileName holding segments such as "..\" can resolve outside WorkingFolder. In that
        ' case nothing is written and Persist returns False.
        If Not IsInsideFolder(FilePath, WorkingFolder) Then
            oAgora.Debug.Warning("Invalid file path", Me.Guid, Me.FileName)
            Return False
        End If
        oNeedle.ByteArrayToFile(Me.FileImage, FilePath)

        Return True

    End Function

    Private Shared Function IsInsideFolder(ByVal FilePath As String, ByVal Folder As String) As Boolean
        ' The trailing separator keeps a sibling such as "C:\Work2" from matching the base
        ' "C:\Work". GetFullPath resolves "." and ".." segments before the prefix test, and
        ' the test ignores case.
        Dim BaseFolder As String = Path.GetFullPath(Folder & Path.DirectorySeparatorChar)
        Return Path.GetFullPath(FilePath).StartsWith(BaseFolder, StringComparison.OrdinalIgnoreCase)
    End Function
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, _
                            ByVal BackupVersion As Integer, _
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Dim FileSize As Integer

        ' Elements are read in exactly the order Persist writes them. ReadElementString
        ' expects the named element next, so a reordering on either side breaks existing
        ' backups.
        Me.Guid = Reader.ReadElementString("Guid")
        Me.FileName = Reader.ReadElementString("FileName")
        ' The integer is cast without a range check. An unknown value is kept as is and later
        ' shows as "??" and the plain icon.
        Me.FileType = CType(CInt(Reader.ReadElementString("FileType")), VbmStoredFileStyle)

        ' Backups of version 2 or lower hold the image inline as base64 after a FileSize
        ' element. Later versions keep it as a separate file in WorkingFolder.
        If BackupVersion <= 2 Then

            FileSize = CInt(Reader.ReadElementString("FileSize"))
            ' This moves the reader onto the encoded content so that ReadBase64 starts at the
            ' data.
            Reader.Read()
            ' A FileSize of 0 gives a zero-length array, because ReDim to -1 makes an empty
            ' array.
            ReDim Me.FileImage(FileSize - 1)
            Try
                Reader.ReadBase64(Me.FileImage, 0, FileSize)
            Catch ex As Exception
                oAgora.Debug.Warning("Unable to read File Image", Me.Guid, Me.FileName, CStr(FileSize), CStr(Me.FileImage.Length), ex.Message)
                Return False
            End Try
            ' These two reads step past the encoded image so that the next element read after
            ' this record lines up. The XML element order of old backups depends on them.
            Reader.Read()
            Reader.Read()
        Else
            ' Guid and FileName must already be restored at this point, because the path is
            ' built from them. It matches the name Persist wrote.
            Dim FilePath As String = WorkingFolder & Path.DirectorySeparatorChar & System.IO.Path.GetFileNameWithoutExtension(FileName) & "_" & Guid & System.IO.Path.GetExtension(FileName)
            ' Nothing is read and False is returned when the rebuilt path escapes
            ' WorkingFolder.
            If Not IsInsideFolder(FilePath, WorkingFolder) Then
                oAgora.Debug.Warning("Invalid file path", Me.Guid, Me.FileName)
                Return False
            End If
            Me.FileImage = oNeedle.FileToByteArray(FilePath)
        End If

        Return True

    End Function

    Public Shared Function ConvertToString(ByVal FileType As VbmStoredFileStyle) As String

        '   --------------------------------------
        '   Convert the style to a description
        '   --------------------------------------
        Select Case FileType
        Case VbmStoredFileStyle.Invalid
            ' The Invalid style is shown as a "not specified" text in brackets rather than
            ' "??".
            Return "(" & oAgora.Translate("@SPECIFY_NOT") & ")"
        Case VbmStoredFileStyle.Ice
            Return oAgora.Translate("@VISION_EXEC")
        Case VbmStoredFileStyle.Doc
            Return oAgora.Translate("@MS_WORD")
        Case Else
            ' Unknown styles are logged and shown as "??" rather than throwing.
            oAgora.Debug.Warning("Unhandled file type", CStr(CInt(FileType)))
            Return "??"
        End Select

    End Function

    Public Shared Function GetIconSmall(ByVal FileType As VbmStoredFileStyle) As Drawing.Icon

        Select Case FileType
        Case VbmStoredFileStyle.Invalid
            Return oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "DocumentPlain", IconManager.IconStyle.Small16)
        Case VbmStoredFileStyle.Ice
            Return oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "OtherDocumentTypeIce", IconManager.IconStyle.Small16)
        Case VbmStoredFileStyle.Doc
            Return oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "OtherDocumentTypeDoc", IconManager.IconStyle.Small16)
        Case Else
            ' Unknown styles are logged and fall through to the plain document icon, the same
            ' icon used for Invalid.
            oAgora.Debug.Warning("Unhandled file type", CStr(CInt(FileType)))
        End Select

        '   ----------------------------------------------
        '   Otherwise we have no icon for this eventuality
        '   ----------------------------------------------
        Return oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "DocumentPlain", IconManager.IconStyle.Small16)

    End Function
End Class

''' =======================================================================
''' <summary>
''' Generical structure duplicating the tblSystem table to be able to
''' interface with the generic backup and restore routines
''' </summary>
''' =======================================================================
Public Class VbmSystemItem
    Implements IBackupAndRestoreable

    '   ----------------
    '   Public variables
    '   ----------------
    Public Name As String = ""
    Public Value As String = ""

    '   ================================================
    '   Implement the IBackupAndRestoreable interfaces
    '   ================================================

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, _
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        '   START ...
        '   Name
        '   Value
        '   ... Finished.

        Writer.WriteElementString("Name", Name)
        Writer.WriteElementString("Value", Value)

        Return True

    End Function
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, _
                            ByVal BackupVersion As Integer, _
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore


        '   START ...
        '   Name
        '   Value
        '   ... Finished.

        Name = Reader.ReadElementString("Name")
        Value = Reader.ReadElementString("Value")

        Return True

    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

End Class

''' =======================================================================
''' <summary>
''' Generic SYTAREL message item to store information in tblSystemMessages
''' </summary>
''' <remarks>
''' The routine reader.Get() can be used to return an item from the database.
''' However if none are returned, no VbmSystemMessageItem will be returned.
''' To create a message, simply call new() and store the object.  Note that
''' a new object will automatically be populated with the current date as well
''' as the UserName and SiteId.
''' </remarks>
''' =======================================================================
Public Class VbmSystemMessageItem
    Implements ICloneable

    '   --------------
    '   Public members
    '   --------------
    Public Id As Int32
    ''' <summary>
    ''' This starts at DateTimeDefault, and InitialiseNew sets it to the current date along
    ''' with the user name and site.
    ''' </summary>
    Public DateLogged As Date = SytarelMain.DateTimeDefault
    Public Style As VbmSystemMessageStyle = VbmSystemMessageStyle.None
    Public MessageValue1 As String = ""
    Public MessageValue2 As String = ""
    Public MessageValue3 As String = ""

    Public UserName As String = ""
    Public UserSiteId As String = ""
    ''' <summary>
    ''' The values are taken from the current SytarelMain.User when the object is constructed. A
    ''' record restored or loaded later replaces them.
    ''' </summary>
    Private Sub InitialiseNew()

        '   -------------------------------------
        '   Populate user-specific values here,
        '   so that a new record gets the
        '   correct user-specific information
        '   -------------------------------------
        DateLogged = Now
        UserName = SytarelMain.User.UserName
        UserSiteId = SytarelMain.User.SiteId

    End Sub

    Public Sub New()
        InitialiseNew()
    End Sub
    Public Sub New(ByVal Style As VbmSystemMessageStyle)
        InitialiseNew()
        ' Style is set after InitialiseNew. The parameter shadows the field, so Me. is needed.
        Me.Style = Style
    End Sub


    ''' ===================================================================
    ''' <summary>
    ''' Create a copy of the object, passing back as an Object to be
    ''' cast by the receiver into the correct type
    ''' </summary>
    ''' <remarks>
    ''' The alternative is to create a New() copy of the object here.  However
    ''' for most simple objects, we take advantage of the fact that VB
    ''' .MemberwiseClone() will copy all values for use.  But objects and
    ''' collections referenced within the Object will also be copied as
    ''' references only.  So for complex Objects, we should also create
    ''' independent copies of the objects within Object
    ''' </remarks>
    ''' ===================================================================
    Public Function Clone() As Object Implements ICloneable.Clone
        Clone = Me.MemberwiseClone()
    End Function

    Public Overloads Function Equals(ByVal o As VbmSystemMessageItem) As Boolean

        ' This function sets no explicit False, so Exit Function returns the Boolean default
        ' of False.
        If Me.Id <> o.Id Then Exit Function
        ' Dates are compared to the whole second. Two entries logged within the same second
        ' but differing in milliseconds are equal.
        If Me.DateLogged.ToString("yyyyMMddHHmmss") <> o.DateLogged.ToString("yyyyMMddHHmmss") Then Exit Function
        If Me.Style <> o.Style Then Exit Function

        If Me.MessageValue1 <> o.MessageValue1 Then Exit Function
        If Me.MessageValue2 <> o.MessageValue2 Then Exit Function
        If Me.MessageValue3 <> o.MessageValue3 Then Exit Function

        If Me.UserName <> o.UserName Then Exit Function
        If Me.UserSiteId <> o.UserSiteId Then Exit Function

        Return True

    End Function

End Class

''' =======================================================================
''' <summary>
''' Generic SYTAREL User object / database table model for tblUsers
''' </summary>
''' <remarks>
''' The GEM username is used as the user identifier
''' </remarks>
''' =======================================================================
Public Class VbmUser
    Implements ICloneable
    Implements IBackupAndRestoreable

    '   --------------
    '   Public members
    '   --------------
    Public UserId As Integer = 0
    Public SiteId As String = ""
    Public UserName As String = ""
    Public Permissions As Integer = 0

    Public Sub New()
        ' The site defaults to the licensee number. Restore overwrites it with the backed-up
        ' value.
        SiteId = SytarelMain.oAgora.Direct.System.SerialisationDetailsGet.LicenseeNo
    End Sub

    ''' ===================================================================
    ''' <summary>
    ''' Create a copy of the object, passing back as an Object to be
    ''' cast by the receiver into the correct type
    ''' </summary>
    ''' <remarks>
    ''' The alternative is to create a New() copy of the object here.  However
    ''' for most simple objects, we take advantage of the fact that VB
    ''' .MemberwiseClone() will copy all values for use.  But objects and
    ''' collections referenced within the Object will also be copied as
    ''' references only.  So for complex Objects, we should also create
    ''' independent copies of the objects within Object
    ''' </remarks>
    ''' ===================================================================
    Public Function Clone() As Object Implements ICloneable.Clone
        Clone = Me.MemberwiseClone()
    End Function

    ''' <summary>
    ''' Exit Function returns the Boolean default of False on the first differing member.
    ''' </summary>
    Public Overloads Function Equals(ByVal o As VbmUser) As Boolean

        If Me.UserId <> o.UserId Then Exit Function
        If Me.SiteId <> o.SiteId Then Exit Function
        If Me.UserName <> o.UserName Then Exit Function
        If Me.Permissions <> o.Permissions Then Exit Function

        Return True

    End Function

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter,
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        '   START ...
        '   UserId
        '   SiteId
        '   UserName
        '   Permissions
        '   ... Finished.

        Writer.WriteElementString("UserId", Me.UserId.ToString)
        Writer.WriteElementString("SiteId", Me.SiteId)
        Writer.WriteElementString("UserName", Me.UserName)
        Writer.WriteElementString("Permissions", Me.Permissions.ToString)

        Return True

    End Function
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader,
                            ByVal BackupVersion As Integer,
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        '   START ...
        '   UserId
        '   SiteId
        '   UserName
        '   Permissions
        '   ... Finished.

        Me.UserId = CInt(Reader.ReadElementString("UserId"))
        Me.SiteId = Reader.ReadElementString("SiteId")
        Me.UserName = Reader.ReadElementString("UserName")
        Me.Permissions = CInt(Reader.ReadElementString("Permissions"))

        Return True

    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Function GetDisplayName() As String

        '   -------------------------------
        '   Get the user's description
        '   -------------------------------
        Dim Description As String = ""

        ' A failed lookup or a user without a description only logs a diagnostic, and the
        ' display falls back to the bare user name.
        Try
            Description = oAgora.Direct.Users.Find(UserName).Description.Trim
        Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

        ' For example, "admin" with the description "Administrator" gives "admin
        ' (Administrator)".
        If Description = "" Then
            Description = UserName
        Else
            Description = UserName & " (" & Description & ")"
        End If

        '   -----------------------------------------
        '   Add Superuser status if applicable ...
        '   -----------------------------------------
        If oAgora.User.ProfileGrantsAccessTo(Me.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) = True Then
            Description &= " [" & oAgora.Translate("@SUPERUSER") & "]"
        End If

        Return Description

    End Function
End Class

''' =======================================================================
''' <summary>
''' A user defined field
''' </summary>
''' =======================================================================
Public Class VbmUserDefinedField
    Implements ICloneable
    Implements IBackupAndRestoreable


    '   ----------------
    '   Public variables
    '   ----------------
    Public Guid As String = ""
    Public UdfName As String = ""
    Public UdfType As VbmUdfStyle = VbmUdfStyle.String

    Public Overloads Function Equals(ByVal o As VbmUserDefinedField) As Boolean

        '   ----------------------------------------------------
        '   Equality comparison, using all significant members
        '   ----------------------------------------------------
        Equals = False
        If Me.Guid <> o.Guid Then Exit Function
        If Me.UdfName <> o.UdfName Then Exit Function
        If Me.UdfType <> o.UdfType Then Exit Function

        Return True

    End Function

    Public Function Clone() As Object Implements ICloneable.Clone
        Clone = Me.MemberwiseClone()
    End Function
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter,
                            ByVal WorkingFolder As String) As Boolean _
                            Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("Guid", Me.Guid)
        Writer.WriteElementString("UdfName", Me.UdfName)
        Writer.WriteElementString("UdfType", CInt(Me.UdfType).ToString)

        Return True

    End Function
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader,
                            ByVal BackupVersion As Integer,
                            ByVal WorkingFolder As String) As Boolean _
                            Implements IBackupAndRestoreable.Restore

        Me.Guid = Reader.ReadElementString("Guid")
        Me.UdfName = Reader.ReadElementString("UdfName")
        ' The stored integer is cast without a range check, so unknown values are kept and
        ' display as "??".
        Me.UdfType = CType(CInt(Reader.ReadElementString("UdfType")), VbmUdfStyle)

        Return True

    End Function
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Shared Function ConvertStyleToString(ByVal Style As VbmUdfStyle) As String

        Select Case Style
        Case VbmUdfStyle.String : Return oAgora.Translate("@STRING")
        Case VbmUdfStyle.Numeric : Return oAgora.Translate("@SQL_NUMERIC")
        Case VbmUdfStyle.DateTime : Return oAgora.Translate("@DATE_TIME")
        Case Else : Return "??"
        End Select

    End Function

    ''' ===================================================================
    ''' <summary>
    ''' Get the default value for this type of UDF
    ''' </summary>
    ''' <param name="UdfType">UDF to consider</param>
    ''' <returns>A string representing the default value</returns>
    ''' <remarks>
    ''' The default value is returned as a database-formatted value
    ''' </remarks>
    ''' ===================================================================
    Public Shared Function GetDefaultValue(ByVal UdfType As VbmUdfStyle) As String

        '   ----------------------------
        '   Get some default UDF Values
        '   ----------------------------
        Select Case UdfType
        Case VbmUdfStyle.String : Return ""
        Case VbmUdfStyle.Numeric : Return "0"
        ' The date default uses the same 14-digit database format as
        ' ConvertValueDateToDatabaseFormat.
        Case VbmUdfStyle.DateTime : Return VbmUserDefinedField.ConvertValueDateToDatabaseFormat(DateTimeDefault)
        Case Else : Return ""
        End Select

    End Function

    '   +++++++++++++++++++++++++++++++++++++++++++++++
    '   Conversion between the database and user format
    '   +++++++++++++++++++++++++++++++++++++++++++++++
    Public Shared Function ConvertValueStringToDatabaseFormat(ByVal Value As String) As String
        Return Value
    End Function
    Public Shared Function ConvertValueDateToDatabaseFormat(ByVal Value As Date) As String
        ' This gives 14 digits with no separators, year down to seconds.
        ' ConvertValueDateToUserFormat must parse the same pattern.
        Return Value.ToString("yyyyMMddHHmmss")
    End Function
    Public Shared Function ConvertValueNumericToDatabaseFormat(ByVal Value As Double) As String
        ' The invariant culture keeps "." as the decimal mark and adds no grouping, so 1234.5
        ' is stored as "1234.5" under any user culture.
        Return Value.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function
    Public Shared Function ConvertValueStringToUserFormat(ByVal Value As String) As String
        Return Value
    End Function
    Public Shared Function ConvertValueDateToUserFormat(ByVal Value As String) As Date
        ' ParseExact throws a FormatException for input that does not match the 14-digit
        ' pattern, including "".
        Return Date.ParseExact(Value, "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture)
    End Function
    Public Shared Function ConvertValueNumericToUserFormat(ByVal Value As String) As Double
        ' Parsing uses the invariant culture to match the stored format. An empty or
        ' non-numeric string throws.
        Return Double.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' ===================================================================
    ''' <summary>
    ''' Create a complete copy of the list passed in
    ''' </summary>
    ''' <param name="Items">List to clone</param>
    ''' <returns>A cloned copy</returns>
    ''' <remarks>
    ''' Cloned items are not strictly cast, so need to be forced into type.
    ''' </remarks>
    ''' ===================================================================
    Public Shared Function CloneList(ByVal Items As List(Of VbmUserDefinedField)) As List(Of VbmUserDefinedField)

        Dim Index As Integer
        Dim List As New List(Of VbmUserDefinedField)

        For Index = 0 To Items.Count - 1
            ' Members are strings and an enum, so each shallow clone is independent of its
            ' source. An empty list gives an empty list.
            List.Add(CType(Items(Index).Clone, VbmUserDefinedField))
        Next

        Return List

    End Function

    ''' ===================================================================
    ''' <summary>
    ''' Get a list of all available field values for a particular profile
    ''' </summary>
    ''' <param name="ProfileGuid">Profile Guid to consider; "" for none</param>
    ''' <param name="Connection">Related TreeItemConnection object</param>
    ''' <returns>A sorted list of values available for this UDF</returns>
    ''' <remarks>
    ''' This function will first interrogate the user profile for a list of
    ''' valid values.  
    ''' 
    ''' If no profile is defined, or if no values are returned by the Profile function,
    ''' then all the user-defined value records will be returned instead.  Note
    ''' that this latter implementation is not sorted alphabetically.
    ''' </remarks>
    ''' ===================================================================
    Public Function ValueListGet(ByVal ProfileGuid As String, Connection As TreeItemConnection) As List(Of String)

        Dim ValueList As New List(Of String)
        Dim ProfileItem As VbmProfileItem
        Dim ProfileMap As VbmUserDefinedFieldFentenoItemMap
        Dim UdfValues As List(Of VbmUserDefinedFieldValue)

        '   --------------------------------------
        '   No value list required without a Guid
        '   --------------------------------------
        If Me.Guid = "" Then Return ValueList

        '   ------------------------------------
        '   A profile is required to consider --
        '   the profile's fenteno map
        '   ------------------------------------
        If ProfileGuid <> "" Then

            '   --------------------------------------------------
            '   Profile is defined 
            '   --------------------------------------------------
            ProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(ProfileGuid)
            If ProfileItem IsNot Nothing Then

                '   -----------------------------------------------
                '   Extract the mapped value from the fentenoMap
                '   -----------------------------------------------
                ProfileMap = Connection.Database.TableHandlers.UserDefinedFieldsFentenoItemMap.FindItem(ProfileGuid, Me)
                If ProfileMap IsNot Nothing Then

                    ValueList = Connection.GEM.Active.AnalysisCodeGetValues(ProfileItem, ProfileMap)

                    ' An empty result from the analysis codes is treated the same as having no
                    ' map.
                    If ValueList.Count <> 0 Then Return ValueList

                End If

            End If
        End If


        '   ------------------------
        '   Otherwise, read a list
        '   of  valid values from
        '   the UDF values table
        '   ------------------------
        UdfValues = Connection.Database.TableHandlers.UserDefinedFieldsValues.FindListByUdfGuid(Me)
        ValueList = VbmUserDefinedFieldValue.ConvertListToValueList(UdfValues)

        Return ValueList

    End Function
End Class

''' =======================================================================
''' <summary>
''' Defines details for a UDF associated with a VBM budget item
''' </summary>
''' =======================================================================
Public Class VbmUserDefinedFieldBudgetItemMap
    Implements ICloneable
    Implements IBackupAndRestoreable


    '   ----------------
    '   Public variables
    '   ----------------
    Public BudgetGuid As String = ""
    Public UdfGuid As String = ""
    Public ObjectType As VbmBudgetObjectStyle = VbmBudgetObjectStyle.Invalid
    Public DisplayIndex As Integer = 0

    ''' <summary>
    ''' Create a copy of the object, passing back as an Object to be
    ''' cast by the receiver into the correct type
    ''' </summary>
    ''' <remarks>
    ''' The alternative is to create a New() copy of the object here.  However
    ''' for most simple objects, we take advantage of the fact that VB
    ''' .MemberwiseClone() will copy all values for use.  But objects and
    ''' collections referenced within the Object will also be copied as
    ''' references only.  So for complex Objects, we should also create
    ''' independent copies of the objects within Object
    ''' </remarks>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
    Public Overloads Function Equals(ByVal o As VbmUserDefinedFieldBudgetItemMap) As Boolean

        '   ----------------------------------------------------
        '   Equality comparison, using all significant members
        '   ----------------------------------------------------
        Equals = False
        ' In a Boolean function, Return Nothing yields False, so each mismatch returns False.
        If Me.BudgetGuid <> o.BudgetGuid Then Return Nothing
        If Me.UdfGuid <> o.UdfGuid Then Return Nothing
        If Me.ObjectType <> o.ObjectType Then Return Nothing
        If Me.DisplayIndex <> o.DisplayIndex Then Return Nothing

        Return True

    End Function

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter,
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("BudgetGuid", Me.BudgetGuid)
        Writer.WriteElementString("UdfGuid", Me.UdfGuid)
        Writer.WriteElementString("ObjectType", CInt(Me.ObjectType).ToString)
        Writer.WriteElementString("DisplayIndex", Me.DisplayIndex.ToString)

        Return True

    End Function
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader,
                            ByVal BackupVersion As Integer,
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Me.BudgetGuid = Reader.ReadElementString("BudgetGuid")
        Me.UdfGuid = Reader.ReadElementString("UdfGuid")
        ' The stored integer is cast without a range check.
        Me.ObjectType = CType(CInt(Reader.ReadElementString("ObjectType")), VbmBudgetObjectStyle)
        Me.DisplayIndex = CInt(Reader.ReadElementString("DisplayIndex"))

        Return True

    End Function
    Public ReadOnly Property BackupAndRestoreName As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property
End Class

''' =======================================================================
''' <summary>
''' Defines a database map between budget items and a user-defined field
''' </summary>
''' =======================================================================
Public Class VbmUserDefinedFieldBudgetItemValue
    Implements ICloneable
    Implements IBackupAndRestoreable


    '   ----------------
    '   Public variables
    '   ----------------
    Public ObjectGuid As String = ""
    Public ObjectType As VbmBudgetObjectStyle = VbmBudgetObjectStyle.Invalid
    Public UdfGuid As String = ""
    Public UdfValue As String = ""

    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
    Public Overloads Function Equals(ByVal o As VbmUserDefinedFieldBudgetItemValue) As Boolean

        '   ----------------------------------------------------
        '   Equality comparison, using all significant members
        '   ----------------------------------------------------
        Equals = False
        ' Return Nothing yields False in a Boolean function, so any differing member gives
        ' False.
        If Me.ObjectGuid <> o.ObjectGuid Then Return Nothing
        If Me.ObjectType <> o.ObjectType Then Return Nothing
        If Me.UdfGuid <> o.UdfGuid Then Return Nothing
        If Me.UdfValue <> o.UdfValue Then Return Nothing

        Return True

    End Function

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("ObjectGuid", Me.ObjectGuid)
        Writer.WriteElementString("ObjectType", CInt(Me.ObjectType).ToString)
        Writer.WriteElementString("UdfGuid", Me.UdfGuid)
        Writer.WriteElementString("UdfValue", Me.UdfValue)

        Return True

    End Function
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, _
                            ByVal BackupVersion As Integer, _
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Me.ObjectGuid = Reader.ReadElementString("ObjectGuid")
        Me.ObjectType = CType(CInt(Reader.ReadElementString("ObjectType")), VbmBudgetObjectStyle)
        Me.UdfGuid = Reader.ReadElementString("UdfGuid")
        Me.UdfValue = Reader.ReadElementString("UdfValue")

        Return True

    End Function
    Public ReadOnly Property BackupAndRestoreName As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Shared Function FindIndexByGuid(ByVal ItemList As List(Of VbmUserDefinedFieldBudgetItemValue), ByVal SearchGuid As String) As Integer
        '   ---------------------------------------------
        '   Search for the Guid, returning the index if
        '   the item is found, else returning -1
        '   --------------------------------------------
        Dim Index As Integer

        For Index = 0 To ItemList.Count - 1
            ' This matches on UdfGuid, not ObjectGuid, and returns the first match. An empty
            ' list or no match gives -1.
            If ItemList(Index).UdfGuid = SearchGuid Then Return Index
        Next

        '   Otherwise signify 'not found'
        Return -1

    End Function
End Class

''' =======================================================================
''' <summary>
''' Maps User Defined Fields to the fenteno item
''' </summary>
''' <remarks>
''' This is a temporary solution to Fenteno mappings.  Eventually
''' we'd like to be able to map SYTAREL user-defined fields against EXTENSION
''' fields.  All this class does at the moment is map one SYTAREL user
''' defined fields to up to three GEM analysis codes.
''' </remarks>
''' =======================================================================
Public Class VbmUserDefinedFieldFentenoItemMap
    Implements ICloneable
    Implements IBackupAndRestoreable

    '    ----------------
    '    Public variable
    '    ----------------
    Public ProfileGuid As String = ""
    Public UdfGuid As String = ""
    Public FentenoData1 As String = ""
    Public FentenoData2 As String = ""
    Public FentenoData3 As String = ""

    ''' <summary>
    ''' Create a copy of the object, passing back as an Object to be
    ''' cast by the receiver into the correct type
    ''' </summary>
    ''' <remarks>
    ''' The alternative is to create a New() copy of the object here.  However
    ''' for most simple objects, we take advantage of the fact that VB
    ''' .MemberwiseClone() will copy all values for use.  But objects and
    ''' collections referenced within the Object will also be copied as
    ''' references only.  So for complex Objects, we should also create
    ''' independent copies of the objects within Object
    ''' </remarks>
    Public Function Clone() As Object Implements ICloneable.Clone
        Return Me.MemberwiseClone()
    End Function
    Public Overloads Function Equals(ByVal o As VbmUserDefinedFieldFentenoItemMap) As Boolean

        ' All three analysis-code slots take part in equality, even when unused.
        If Me.ProfileGuid <> o.ProfileGuid Then Return False
        If Me.UdfGuid <> o.UdfGuid Then Return False
        If Me.FentenoData1 <> o.FentenoData1 Then Return False
        If Me.FentenoData2 <> o.FentenoData2 Then Return False
        If Me.FentenoData3 <> o.FentenoData3 Then Return False

        Return True

    End Function

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("ProfileGuid", Me.ProfileGuid)
        Writer.WriteElementString("UdfGuid", Me.UdfGuid)
        Writer.WriteElementString("FentenoData1", Me.FentenoData1)
        Writer.WriteElementString("FentenoData2", Me.FentenoData2)
        Writer.WriteElementString("FentenoData3", Me.FentenoData3)

        Return True

    End Function
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, _
                            ByVal BackupVersion As Integer, _
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Me.ProfileGuid = Reader.ReadElementString("ProfileGuid")
        Me.UdfGuid = Reader.ReadElementString("UdfGuid")
        Me.FentenoData1 = Reader.ReadElementString("FentenoData1")
        Me.FentenoData2 = Reader.ReadElementString("FentenoData2")
        Me.FentenoData3 = Reader.ReadElementString("FentenoData3")

        Return True

    End Function
    Public ReadOnly Property BackupAndRestoreName As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property
End Class

''' =======================================================================
''' <summary>
''' Values that a user-defined field may take
''' </summary>
''' =======================================================================
Public Class VbmUserDefinedFieldValue
    Implements ICloneable
    Implements IBackupAndRestoreable

    '   ----------------
    '   Public variables
    '   ----------------
    Public UdfGuid As String = ""
    Public ItemId As Int32 = 0
    ''' <summary>
    ''' There is no initialiser, so this is Nothing until set. The VB "&lt;&gt;" in Equals
    ''' treats Nothing and "" as equal.
    ''' </summary>
    Public ItemValue As String

    Public Function Clone() As Object Implements ICloneable.Clone
        Clone = Me.MemberwiseClone()
    End Function
    Public Overloads Function Equals(ByVal o As VbmUserDefinedFieldValue) As Boolean

        '   ----------------------------------------------------
        '   Equality comparison, using all significant members
        '   ----------------------------------------------------
        Equals = False
        If Me.UdfGuid <> o.UdfGuid Then Exit Function
        If Me.ItemId <> o.ItemId Then Exit Function
        If Me.ItemValue <> o.ItemValue Then Exit Function

        Return True

    End Function

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, _
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("UdfGuid", Me.UdfGuid)
        Writer.WriteElementString("ItemId", Me.ItemId.ToString)
        Writer.WriteElementString("ItemValue", Me.ItemValue)

        Return True

    End Function
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, _
                            ByVal BackupVersion As Integer, _
                            ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Me.UdfGuid = Reader.ReadElementString("UdfGuid")
        ' CInt throws when ItemId is empty or not numeric.
        Me.ItemId = CInt(Reader.ReadElementString("ItemId"))
        Me.ItemValue = Reader.ReadElementString("ItemValue")

        Return True

    End Function
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Shared Function ConvertListToValueList(ByVal Items As List(Of VbmUserDefinedFieldValue)) As List(Of String)

        Dim Index As Integer
        Dim Result As New List(Of String)

        For Index = 0 To Items.Count - 1
            ' Entries are copied in list order, and an ItemValue that is Nothing is added as
            ' Nothing.
            Result.Add(Items(Index).ItemValue)
        Next

        Return Result

    End Function

End Class

''' =======================================================================
''' <summary>
''' SYTAREL database table model
''' </summary>
''' <remarks>
''' The Guid is used as the item identifier.  It is also used as the filename
''' when physically stored within GEM_VbVision folder.
''' </remarks>
''' =======================================================================
Public Class VbmWorkbookTemplateItem
    Implements ICloneable
    Implements IBackupAndRestoreable

    '   --------------
    '   Public members
    '   --------------
    Public Guid As String = ""
    Public TemplateName As String = ""
    Public FileImage() As Byte

    Public Sub New()
        ' Restore overwrites this generated Guid with the stored one.
        Guid = SytarelMain.oNeedle.GetSerialisedString(Now)
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' The copy is shallow, so FileImage is shared with the original.
        Clone = Me.MemberwiseClone()
    End Function

    Public Overloads Function Equals(ByVal o As VbmWorkbookTemplateItem) As Boolean

        ' Only TemplateName is compared. Templates with different Guids or images but the same
        ' name count as equal.
        Return (Me.TemplateName = o.TemplateName)

    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
        Writer.WriteElementString("Guid", Me.Guid)
        Writer.WriteElementString("Name", Me.TemplateName)
        ' The same naming rule as the stored file is used: "<name>_<Guid><extension>" built
        ' from TemplateName, which Restore must mirror.
        Dim FilePath As String = WorkingFolder & Path.DirectorySeparatorChar & System.IO.Path.GetFileNameWithoutExtension(TemplateName) & "_" & Guid & System.IO.Path.GetExtension(TemplateName)
        If Not IsInsideFolder(FilePath, WorkingFolder) Then
            oAgora.Debug.Warning("Invalid file path", Me.Guid, Me.TemplateName)
            Return False
        End If
        oNeedle.ByteArrayToFile(Me.FileImage, FilePath)
        Return True
    End Function

    Private Shared Function IsInsideFolder(ByVal FilePath As String, ByVal Folder As String) As Boolean
        Dim BaseFolder As String = Path.GetFullPath(Folder & Path.DirectorySeparatorChar)
        Return Path.GetFullPath(FilePath).StartsWith(BaseFolder, StringComparison.OrdinalIgnoreCase)
    End Function
    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
        Dim FileSize As Integer

        Me.Guid = Reader.ReadElementString("Guid")
        Me.TemplateName = Reader.ReadElementString("Name")

        ' Version 2 or lower reads the inline base64 image; later versions read the separate
        ' file in WorkingFolder.
        If BackupVersion <= 2 Then
            FileSize = CInt(Reader.ReadElementString("FileSize"))
            Reader.Read()
            ReDim Me.FileImage(FileSize - 1)
            Try
                Reader.ReadBase64(Me.FileImage, 0, FileSize)
            Catch ex As Exception
                oAgora.Debug.Warning("Unable to read File Image", Me.Guid, Me.TemplateName, CStr(FileSize), CStr(Me.FileImage.Length), ex.Message)
                Return False
            End Try
            ' These two reads step past the encoded image so the following element lines up.
            Reader.Read()
            Reader.Read()
        Else
            Dim FilePath As String = WorkingFolder & Path.DirectorySeparatorChar & System.IO.Path.GetFileNameWithoutExtension(TemplateName) & "_" & Guid & System.IO.Path.GetExtension(TemplateName)
            If Not IsInsideFolder(FilePath, WorkingFolder) Then
                oAgora.Debug.Warning("Invalid file path", Me.Guid, Me.TemplateName)
                Return False
            End If
            Me.FileImage = oNeedle.FileToByteArray(FilePath)
        End If


        '   -----------------------------------------------------------------
        '   Ensure the restored template has an extension. (BR29103)
        '   Although restored from manual backup, it's possible to restore
        '   from template tree.
        '   -----------------------------------------------------------------
        If System.IO.Path.GetFileNameWithoutExtension(TemplateName) = TemplateName Then TemplateName = TemplateName & ".xlt"

        Return True
    End Function
End Class
