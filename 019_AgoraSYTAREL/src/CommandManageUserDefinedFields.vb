' Menu command that opens the user defined field manager form for one connection, at position 700
' in the @BGT_BUDGET group. Its only gate is EnsureDisplayIsUpToDate: on False, Execute returns
' False at once. Otherwise the form is requested from the connection's form controllers and True
' is returned, with no permission or user-count check.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageUserDefinedFields
	Inherits Command

	Private _Text As String = oAgora.Translate("@UDF_MANAGE")
	Const _AccessKey As Char = "U"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage User Defined Fields"
		Me.CommandGroupName = oAgora.Translate("@BGT_BUDGET")
		Me.CommandGroupDisplayOrder = 100
		Me.CommandDisplayOrder = 700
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

		Connection.FormControllers.Show(FormControllerShowStyle.UserDefinedFieldManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
