Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' Developer command: writes the synchronisation record, so every console showing this database refreshes.
''' </summary>
Public Class CommandDebugSynchroniseRecordWrite
	Inherits Command

	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)
		MyBase.New("Debug: Write Synchronisation Record")
		_ConnectionIndex = ConnectionIndex
	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Public Overrides Function Execute() As Boolean
		Return Connection.WriteSynchronisationRecord()
	End Function

End Class
