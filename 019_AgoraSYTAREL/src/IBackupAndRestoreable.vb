' A contract for objects that Persist saves to XML and Restore reads back, given the backup
' version.
Option Explicit On
Option Strict On
Public Interface IBackupAndRestoreable

    ReadOnly Property BackupAndRestoreName() As String
    Function Persist(ByVal Writer As System.Xml.XmlTextWriter, ByVal WorkingFolder As String) As Boolean
    Function Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean

End Interface
