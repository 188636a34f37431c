Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' Developer command: rebuilds the connection's tree and menus.
''' </summary>
Public Class CommandDebugTreeReset
	Inherits Command

	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)
		MyBase.New("Debug: Tree Reset")
		_ConnectionIndex = ConnectionIndex
	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			' The connection is fetched by index each time rather than held.
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Public Overrides Function Execute() As Boolean
		' Nothing returned by Reset is checked, so the command always reports success.
		Connection.Reset(True)
		Return True
	End Function

End Class
