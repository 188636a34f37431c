Imports System.Xml
Imports Agora.Engine


''' <summary>
''' One named extended value for a profile, with its key, mandatory flag and version.
''' </summary>
Public Class VbmProfileExtend
    Implements ICloneable
    Implements IBackupAndRestoreable

    Public ProfileGuid As String = ""
    Public ProductCode As String = ""
    Public ItemIndex As Integer = 0
    Public Name As String = ""
    Public Value As String = ""
    Public ItemKey As String = ""
    Public IsMandatory As Boolean = False
    Public Version As Integer = 0

    Public Function Clone() As Object Implements System.ICloneable.Clone
        '**************************************************************************************************************************
        'Purpose:   Create a copy of this object
        'Parameters:None
        'Returns:   A cloned copy of this object
        '**************************************************************************************************************************
        Dim oReturn As Object

        ' Every field is a string, integer or boolean, so a shallow copy is independent.
        oReturn = MemberwiseClone()

        Return oReturn

    End Function

    Function Equals(ByVal o As VbmProfileExtend) As Boolean
        '****************************************************************************************************************
        'Purpose:   See whether this item is the same as another instance of the same object
        'Accepts:   The other instance for the object
        'Returns:   True if the same, false if not
        '****************************************************************************************************************

        If Me.ProfileGuid <> o.ProfileGuid Then Return False
        If Me.ProductCode <> o.ProductCode Then Return False
        If Me.ItemIndex <> o.ItemIndex Then Return False
        If Me.Name <> o.Name Then Return False
        If Me.Value <> o.Value Then Return False
        If Me.ItemKey <> o.ItemKey Then Return False
        If Me.IsMandatory <> o.IsMandatory Then Return False
        If Me.Version <> o.Version Then Return False

        Return True

    End Function
#Region "Backup and Restore Implementation"
    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("ProfileGuid", Me.ProfileGuid)
        Writer.WriteElementString("ProductCode", Me.ProductCode)
        ' Numbers and booleans are written with ToString, and Restore reads them back with CInt
        ' and CBool. Those conversions throw on an empty or non-numeric value.
        Writer.WriteElementString("ItemIndex", Me.ItemIndex.ToString)
        Writer.WriteElementString("Name", Me.Name)
        Writer.WriteElementString("Value", Me.Value)
        Writer.WriteElementString("ItemKey", Me.ItemKey)
        Writer.WriteElementString("IsMandatory", Me.IsMandatory.ToString)
        Writer.WriteElementString("Version", Me.Version.ToString)
        Return True

    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Me.ProfileGuid = Reader.ReadElementString("ProfileGuid")
        Me.ProductCode = Reader.ReadElementString("ProductCode")
        Me.ItemIndex = CInt(Reader.ReadElementString("ItemIndex"))
        Me.Name = Reader.ReadElementString("Name")
        Me.Value = Reader.ReadElementString("Value")
        Me.ItemKey = Reader.ReadElementString("ItemKey")
        Me.IsMandatory = CBool(Reader.ReadElementString("IsMandatory"))
        Me.Version = CInt(Reader.ReadElementString("Version"))
        Return True

    End Function

#End Region

    ''' <summary>
    ''' Only name, value, key and mandatory flag are copied. ProfileGuid, ProductCode, ItemIndex and
    ''' Version are not carried over.
    ''' </summary>
    Public Function ToSytarelExtensionModuleProfileItem() As SytarelExtensionModuleProfileItem
        '**********************************************************************************************************
        'Purpose: Convert this item into an extension module profile item
        'Returns: The new profile item
        '**********************************************************************************************************

        Dim oReturn As New SytarelExtensionModuleProfileItem
        oReturn.Name = Me.Name
        oReturn.Value = Me.Value
        oReturn.Key = Me.ItemKey
        oReturn.IsMandatory = Me.IsMandatory

        Return oReturn

    End Function

End Class


''' <summary>
''' A profile with one value per super field of its connection.
''' </summary>
Public Class VbmProfileItem
    Implements ICloneable
    Implements IBackupAndRestoreable

    Public Guid As String = ""
    Public Name As String = ""
    Public SuperFieldValue() As String
    Public TemplateGuid As String = ""
    Public TransferName As String = ""

    Private _ConnectionSuperFieldCount As Integer

    ''' <summary>
    ''' The array has one slot per super field, indexed 0 to count-1, and each slot starts as
    ''' Nothing. A count of 0 gives an empty array.
    ''' </summary>
    Public Sub New(ByVal ConnectionSuperFieldCount As Integer)
        '*********************************************************************************************************
        'Purpose: Initialise the item
        'Inputs:  ConnectionSuperFieldCount: The number of super fields in the connection
        '*********************************************************************************************************

        _ConnectionSuperFieldCount = ConnectionSuperFieldCount
        ReDim Me.SuperFieldValue(_ConnectionSuperFieldCount - 1)

    End Sub
    Public Function Clone() As Object Implements System.ICloneable.Clone
        '**************************************************************************************************************************
        'Purpose:   Create a copy of this object
        'Parameters:None
        'Returns:   A cloned copy of this object
        '**************************************************************************************************************************
        Dim oReturn As Object

        oReturn = MemberwiseClone()
        ' The array is copied so that changing a value in the clone leaves the original alone.
        CType(oReturn, VbmProfileItem).SuperFieldValue = CType(Me.SuperFieldValue.Clone, String())

        Return oReturn

    End Function

    Function Equals(ByVal o As VbmProfileItem) As Boolean
        '****************************************************************************************************************
        'Purpose:   See whether this item is the same as another instance of the same object
        'Accepts:   The other instance for the object
        'Returns:   True if the same, false if not
        '****************************************************************************************************************

        If Me.Guid <> o.Guid Then Return False
        If Me.Name <> o.Name Then Return False

        ' Both loops here and in Persist use the stored count, which Restore keeps equal to the
        ' array length. Items holding a different number of values are not the same.
        If Me.SuperFieldValue.Length <> o.SuperFieldValue.Length Then Return False
        For i As Integer = 0 To _ConnectionSuperFieldCount - 1
            If Me.SuperFieldValue(i) <> o.SuperFieldValue(i) Then Return False
        Next

        If Me.TemplateGuid <> o.TemplateGuid Then Return False
        If Me.TransferName <> o.TransferName Then Return False

        Return True

    End Function
#Region "Backup and Restore Implementation"
    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("Guid", Me.Guid)
        Writer.WriteElementString("Name", Me.Name)
        ' The count is written first so Restore knows how many SuperFieldValue elements follow.
        ' Their order gives the index.
        Writer.WriteElementString("SuperFieldCount", _ConnectionSuperFieldCount.ToString)
        For i As Integer = 0 To _ConnectionSuperFieldCount - 1
            Writer.WriteElementString("SuperFieldValue", Me.SuperFieldValue(i))
        Next
        Writer.WriteElementString("TemplateGuid", Me.TemplateGuid)
        Writer.WriteElementString("TransferName", Me.TransferName)
        Return True

    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Me.Guid = Reader.ReadElementString("Guid")
        Me.Name = Reader.ReadElementString("Name")
        Dim SuperFieldCount As Integer = CInt(Reader.ReadElementString("SuperFieldCount"))
        ' The array is resized to the stored count, which may differ from the connection count set
        ' in the constructor, so the count is taken from the backup as well.
        ReDim Me.SuperFieldValue(SuperFieldCount - 1)
        _ConnectionSuperFieldCount = SuperFieldCount
        For i As Integer = 0 To SuperFieldCount - 1
            Me.SuperFieldValue(i) = Reader.ReadElementString("SuperFieldValue")
        Next

        ' Version 1 backups have no template or transfer name, so those fields keep their current
        ' values.
        If BackupVersion > 1 Then
            Me.TemplateGuid = Reader.ReadElementString("TemplateGuid")
            Me.TransferName = Reader.ReadElementString("TransferName")
        End If

        Return True
    End Function


    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property
#End Region

    ''' <summary>
    ''' This is an overload, so the parameterless ToString is unchanged. Extended items come from
    ''' the database and are listed after the name, one per line.
    ''' </summary>
    Public Overloads Function ToString(ByVal Connection As TreeItemConnection) As String
        '************************************************************************************************************
        'Purpose: Create the display text for the profile, including its extended items
        'Inputs: Connection: The connection holding the profile
        'Returns: A string
        '************************************************************************************************************

        Dim oTextBuilder As New System.Text.StringBuilder

        'get name 
        oTextBuilder.Append(oAgora.Translate("@NAME") & " : " & Me.Name)

        'get extend
        Dim oProfileDetail As SytarelExtensionModuleProfileDetail

        oProfileDetail = Connection.Database.TableHandlers.ProfileExtend.GetDetail(Me.Guid, Connection.FentenoProductCode)

        For i As Integer = 0 To oProfileDetail.Item.Count - 1
            Dim oProfileItem As SytarelExtensionModuleProfileItem = oProfileDetail.Item(i)
            oTextBuilder.AppendLine()
            oTextBuilder.Append(oProfileItem.Name & " : " & oProfileItem.Value)
        Next

        'finally return the result 
        Return oTextBuilder.ToString

    End Function

End Class
