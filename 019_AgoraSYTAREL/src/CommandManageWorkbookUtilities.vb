' Menu command that opens the workbook utility manager form for one connection, second in the
' @OTHER group after the filter command. Execute needs only EnsureDisplayIsUpToDate to succeed,
' then shows the form and returns True. WorkbookUtilityStyle.RecalculateVisionFormulasNot is
' passed to Show here, as in every sibling command.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageWorkbookUtilities
	Inherits Command

	Private _Text As String = oAgora.Translate("@WB_UTILITYMAN")
	Const _AccessKey As Char = "W"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Workbook Utilities"
		Me.CommandGroupName = oAgora.Translate("@OTHER")
		Me.CommandGroupDisplayOrder = 600
		Me.CommandDisplayOrder = 200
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

		Connection.FormControllers.Show(FormControllerShowStyle.WorkbookUtilityManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
