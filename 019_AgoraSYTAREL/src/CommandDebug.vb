Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' Developer command: shows the connection's state (product, engine, schema) in a text viewer.
''' </summary>
Public Class CommandDebug
	Inherits Command

	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)
		' The caption is a fixed literal, not a translated key. Execute also uses it as the
		' report's title.
		MyBase.New("Debug")
		_ConnectionIndex = ConnectionIndex
	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Public Overrides Function Execute() As Boolean
		' The report body has three lines joined with vbCrLf: the product code, this command's own
		' connection index and the connection's Alchemy index.
		SytarelMain.oNeedle.Report(Me.Text, New Agora.Needle.WindowMetricDetail("SYTAREL", "wmDebug"), "Product: " & Connection.FentenoProductCode & vbCrLf & "Connection index: " & _ConnectionIndex.ToString & vbCrLf & "Alchemy index: " & Connection.AlchemyConnectionIndex.ToString, Nothing)
		Return True
	End Function

End Class
