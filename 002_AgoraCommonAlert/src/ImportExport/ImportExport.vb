' Plain field holders that BackupFileDefinition fills while reading a backup file: a header, a
' task information list, and task data with per-task schedule strings. BackupFileData101 is the
' 1.0.1 shape, which has no trailing misc string.
Imports Microsoft.VisualBasic

Namespace ImportExport
Public Class BackupFileHeader

    Public version As String
    Public createdBy As String
    Public createdDate As DateTime
    Public description As String

End Class


Public Class BackupFileInformationData
    Public description As String
    Public createBy As String
    Public modified As DateTime
End Class
Public Class BackupFileInformation

    Public taskInfoCount As Integer
    Public taskInfo() As BackupFileInformationData

End Class
Public Class BackupFileTaskSchedule
    Public taskScheduleData As String
End Class
Public Class BackupFileTask

    Public taskData As String
    ''' <summary>
    ''' Read from the file on its own and not tied to the length of taskSchedules.
    ''' </summary>
    Public taskScheduleCount As Integer

    Public taskSchedules() As BackupFileTaskSchedule
End Class

Public Class BackupFileData
    Public taskCount As Integer
    Public taskData() As BackupFileTask
    Public taskDataMisc As String
End Class
Public Class BackupFileData101
    Public taskCount As Integer
    Public taskData() As BackupFileTask
End Class
End Namespace
