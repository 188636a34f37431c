' Holds one user's permission value on a budget object identified by type and guid, with shallow
' cloning, field-by-field equality, and an XML backup in which Restore reads the four elements in
' the same order Persist writes them.
Imports System.Xml

Public Class VbmBudgetUser
  Implements System.ICloneable, IBackupAndRestoreable

  Public UserId As Integer
  Public ObjectType As VbmBudgetObjectStyle
  Public ObjectGuid As String
  Public Permissions As Integer

  Sub New()
    UserId = 0
    ObjectType = VbmBudgetObjectStyle.Invalid
    ObjectGuid = ""
    Permissions = 0
  End Sub

  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim o As Object
    'Clone this instance
    o = Me.MemberwiseClone

    'Return the clone
    Return o
  End Function

  ''' <summary>
  ''' A Nothing argument throws NullReferenceException, and Object.Equals never reaches this
  ''' overload.
  ''' </summary>
  Public Overloads Function Equals(ByVal o As VbmBudgetUser) As Boolean
    ' ******************************************************************************************
    ' PURPOSE: Check if this item is an exact match to the one passed to us
    ' ******************************************************************************************
    'compare the properties of the items
    With Me
      If Not .UserId = o.UserId Then Return False
      If Not .ObjectType = o.ObjectType Then Return False
      If Not .ObjectGuid = o.ObjectGuid Then Return False
      If Not .Permissions = o.Permissions Then Return False
    End With

    'if we get to this point, the items are identical
    Return True
  End Function


  Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist
    Writer.WriteElementString("UserId", UserId.ToString())
    ' The enum is stored as its integer value, not its name, so old backups stay readable if
    ' members are renamed but not if they are renumbered.
    Writer.WriteElementString("ObjectType", CInt(ObjectType).ToString())
    Writer.WriteElementString("ObjectGuid", ObjectGuid)
    Writer.WriteElementString("Permissions", Permissions.ToString())

    Return True
  End Function

  ''' <summary>
  ''' BackupVersion and WorkingFolder are not used, so every backup is read in this single layout; a
  ''' missing or misnamed element throws XmlException.
  ''' </summary>
  Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore
    'restore the properties of the item
    With Me
      .UserId = Reader.ReadElementString("UserId")
      ' CInt parses the stored number and VB then converts it implicitly to the enum, so a number
      ' with no matching member is still accepted.
      .ObjectType = CInt(Reader.ReadElementString("ObjectType"))
      .ObjectGuid = Reader.ReadElementString("ObjectGuid")
      .Permissions = Reader.ReadElementString("Permissions")
    End With

    Return True
  End Function

  Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
    Get
      Return ""
    End Get
  End Property

End Class
