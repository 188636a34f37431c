' Menu command that opens the stored file form for one connection, at position 800 in the
' @BGT_BUDGET group. Execute follows the same flow as the budgets and workbooks commands: an
' up-to-date display first, then a check for an empty user table that asks whether to continue,
' then the form. No permission bit is tested.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageStoredFiles
	Inherits Command

	Private _Text As String = oAgora.Translate("@FILE_STORE_MA2")
	Const _AccessKey As Char = "S"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Stored Files"
		Me.CommandGroupName = oAgora.Translate("@BGT_BUDGET")
		Me.CommandGroupDisplayOrder = 100
		Me.CommandDisplayOrder = 800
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
		' Only an empty list prompts; a count of 1 or more goes straight to the form. Answering No
		' returns False.
		If VbmUsers.Count = 0 Then
			Response = SytarelMain.SafeMessage(oAgora.Translate("@SEC_USERNO%?", SytarelMain.ProjectDisplayName), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing)
			If Response = DialogResult.No Then
				Execute = False
				Exit Function
			End If
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.StoredFile, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
