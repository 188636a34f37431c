Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' Opens the dialog that chooses how ledger balances are treated after a transfer.
''' </summary>
Public Class CommandBalanceMethodManager
	Inherits Command

	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)
		MyBase.New(oAgora.Translate("@BAL_METHOD"))
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Transfer"
		_ConnectionIndex = ConnectionIndex
	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Public Overrides Function Execute() As Boolean
		' If the display cannot be brought up to date, the command stops here and returns False
		' without building the form.
		If Not Connection.EnsureDisplayIsUpToDate Then Return False
		' A new form is built on every run and shown modally, so Execute returns only after it
		' closes. Its dialog result is ignored.
		Dim Form As New frmBalanceMethodManager(Connection)
		Form.ShowDialog()
		Return True
	End Function

End Class
