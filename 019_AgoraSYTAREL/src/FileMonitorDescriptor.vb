' Declares two file-open styles and a record of one monitored file's path, style, modified date
' and identifiers.
Option Explicit On
Option Strict On

Public Enum FileMonitorFileOpenStyle

	OpenUntilClosed
	VisionExecutiveStyle

End Enum

Public Structure FileMonitorItem

	Public FilePath As String
	Public FileType As FileMonitorFileOpenStyle
	Public DateLastModified As Date
	Public SpecialPath As String
	Public Guid As String

End Structure
