' Holds one status code: a name, a filter code and a flag saying whether transfer is allowed. It
' can be copied, compared, and written to or read from XML. Persist writes the Guid, Name,
' FilterCode and IsTransferAllowed elements in that order, and Restore reads them back in the same
' order, because each ReadElementString call expects the next element.
Imports System.Xml
Imports Agora.Console.Library

Public Class VbmStatusCodeItem
    Implements ICloneable
    Implements IBackupAndRestoreable

    Public Guid As String = ""
    Public Name As String = ""
    Public FilterCode As String = ""
    Public IsTransferAllowed As Boolean = False

    Public Function Clone() As Object Implements System.ICloneable.Clone
        '**************************************************************************************************************************
        'Purpose:   Create a copy of this object
        'Parameters:None
        'Returns:   A cloned copy of this object
        '**************************************************************************************************************************
        Dim oReturn As Object

        ' Every field is a string or a Boolean, so a shallow copy shares nothing that can be
        ' changed in place.
        oReturn = MemberwiseClone()

        Return oReturn

    End Function

    ''' <summary>
    ''' Guid is left out of the comparison, so two items with different guids but the same name,
    ''' filter code and flag are equal.
    ''' </summary>
    Function Equals(ByVal o As VbmStatusCodeItem) As Boolean
        '****************************************************************************************************************
        'Purpose:   See whether this item is the same as another instance of the same object
        'Accepts:   The other instance for the object
        'Returns:   True if the same, false if not
        '****************************************************************************************************************

        'no check guid; user created
        If Me.Name <> o.Name Then Return False
        If Me.FilterCode <> o.FilterCode Then Return False
        If Me.IsTransferAllowed <> o.IsTransferAllowed Then Return False
        If Me.FilterCode <> o.FilterCode Then Return False

        Return True

    End Function

#Region "Backup and Restore Implementation"

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("Guid", Me.Guid)
        Writer.WriteElementString("Name", Me.Name)
        Writer.WriteElementString("FilterCode", Me.FilterCode)
        ' Boolean.ToString writes "True" or "False", which CBool in Restore converts back.
        Writer.WriteElementString("IsTransferAllowed", Me.IsTransferAllowed.ToString)

        Return True

    End Function

    Public Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Me.Guid = Reader.ReadElementString("Guid")
        Me.Name = Reader.ReadElementString("Name")
        ' Backups of version 1 have no FilterCode element, so it is read only for later versions;
        ' otherwise the field keeps its current value.
        If BackupVersion > 1 Then
            Me.FilterCode = Reader.ReadElementString("FilterCode")
        End If
        Me.IsTransferAllowed = CBool(Reader.ReadElementString("IsTransferAllowed"))

        Return True

    End Function


#End Region

End Class
