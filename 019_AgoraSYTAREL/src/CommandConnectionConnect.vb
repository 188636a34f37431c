Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' Opens the connection: expands its node in the console tree, which builds the budget tree.
''' </summary>
Public Class CommandConnectionConnect
	Inherits Command

	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)
		MyBase.New(oAgora.Translate("@MENU_CONNECT"))
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Connection Open"
		_ConnectionIndex = ConnectionIndex
	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Public Overrides Function Execute() As Boolean
		Dim Node As TreeNode = Connection.Extender
		If Node Is Nothing Then Return False
		Node.Expand()
		Return True
	End Function

End Class
