' Menu command that builds a plain-text security report for one connection and shows it in a modal
' TextViewer. After the display and GeneralSecurityManager checks, Execute writes a heading, then
' the text of the User and BudgetUser table handlers, separated by 104-underscore rules, while a
' status message is shown. It then fills the viewer, wires its help button to HelpClick, and
' disposes the viewer once it is closed.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandReportSecurity
	Inherits Command

	Private _Text As String = oAgora.Translate("@SEC_REPT")
	Const _AccessKey As Char = "R"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Security Report"
		Me.CommandGroupName = oAgora.Translate("@SECURITY")
		Me.CommandGroupDisplayOrder = 500
		Me.CommandDisplayOrder = 300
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

		Dim MyWindowMetricDetail As WindowMetricDetail
		Dim MyText As TextViewer
		Dim Message As System.Text.StringBuilder
		Dim CurrentUser As VbmUser

		If Not Connection.EnsureDisplayIsUpToDate Then
			Return False
		End If

		CurrentUser = Connection.Filter.CurrentUser
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralSecurityManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		' The window metrics key includes the connection's AlchemyConnectionIndex, so each
		' connection keeps its own entry.
		MyWindowMetricDetail = New WindowMetricDetail("SYTAREL", "wmSecurityReport" & Connection.AlchemyConnectionIndex.ToString)
		MyText = New TextViewer(MyWindowMetricDetail, False)

		AddHandler MyText.cmdHelp.Click, AddressOf HelpClick

		' The status message covers the time spent in the table handlers' ToString calls and is
		' closed before the viewer opens.
		SytarelMain.oConsole.StatusForm.Message = oAgora.Translate("@BUILDING_REPT")

		Message = New System.Text.StringBuilder
		Message.Append(oAgora.Translate("@SEC_REPT").ToUpper)
		Message.Append(vbNewLine)
		Message.Append(New String("_"c, 104))
		Message.Append(vbNewLine)
		Message.Append(vbNewLine)
		Message.Append(Connection.Database.TableHandlers.User.ToString)
		Message.Append(New String("_"c, 104))
		Message.Append(vbNewLine)
		Message.Append(vbNewLine)
		Message.Append(Connection.Database.TableHandlers.BudgetUser.ToString)
		Message.Append(New String("_"c, 104))

		SytarelMain.oConsole.StatusForm.Close()

		MyText.txtMessage.Text = Message.ToString
		' Puts the caret at the start with nothing selected.
		MyText.txtMessage.Select(0, 0)
		' A fixed-pitch font keeps the 104-character rules and the table text in column alignment.
		MyText.txtMessage.Font = New Drawing.Font("Courier New", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
		MyText.Text = oAgora.Translate("@SEC_REPT")
		MyText.FormIcon = oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Security Report", IconManager.IconStyle.Tree)

		MyText.ShowDialog()
		MyText.Dispose()
		MyText.txtMessage.Font.Dispose()

		Execute = True

	End Function

	''' <summary>
	''' Handler for the viewer's help button; opens the SYTAREL:SecurityReport help topic.
	''' </summary>
	Sub HelpClick(ByVal sender As Object, ByVal e As System.EventArgs)
		oAgora.HelpDisplay("SYTAREL:SecurityReport")
	End Sub

End Class
