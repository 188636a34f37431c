' Menu command that opens the workbook manager form for one connection, at position 500 in the
' @BGT_BUDGET group. Execute first requires an up-to-date display, then reads the full user list
' from the database. When the list is empty the user is asked whether to continue, and only a Yes,
' or a non-empty list, leads to the form.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageWorkbooks
	Inherits Command

	Private _Text As String = oAgora.Translate("@WB_MANAGE2")
	Const _AccessKey As Char = "W"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Workbooks"
		Me.CommandGroupName = oAgora.Translate("@BGT_BUDGET")
		Me.CommandGroupDisplayOrder = 100
		Me.CommandDisplayOrder = 500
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


		Dim VbmUsers As List(Of VbmUser)
		Dim Response As DialogResult

		If Not Connection.EnsureDisplayIsUpToDate Then
			Return False
		End If

		VbmUsers = Connection.Database.TableHandlers.User.FindList
		' Only the count is used; the list itself is not passed on. A No answer returns False.
		If VbmUsers.Count = 0 Then
			Response = SytarelMain.SafeMessage(oAgora.Translate("@SEC_USERNO%?", SytarelMain.ProjectDisplayName), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing)
			If Response = DialogResult.No Then
				Execute = False
				Exit Function
			End If
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.WorkbookManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
