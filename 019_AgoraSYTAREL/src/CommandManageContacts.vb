' Menu command that opens the contact manager form for the connection at the given index, first in
' the @BGT_BUDGET group at display order 100. Execute has a single gate: when
' EnsureDisplayIsUpToDate returns False it returns False and shows nothing. Otherwise it shows the
' form and returns True, with no permission or user-count check.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageContacts
	Inherits Command

	Private _Text As String = oAgora.Translate("@CONTACT_MANAG2")
	Const _AccessKey As Char = "C"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Contacts"
		Me.CommandGroupName = oAgora.Translate("@BGT_BUDGET")
		Me.CommandGroupDisplayOrder = 100
		Me.CommandDisplayOrder = 100
		_ConnectionIndex = ConnectionIndex

		Me.Synchronise()

	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Connection = SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Private Sub Synchronise()
		Me.Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)
	End Sub

	Public Overrides Function Execute() As Boolean

		If Not Connection.EnsureDisplayIsUpToDate Then
			Return False
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.ContactManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
