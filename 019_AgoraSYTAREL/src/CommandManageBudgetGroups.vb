' Opens the budget group manager for the connection at a given index, once its display is up to
' date. When the connection's user table holds no users, a yes/no question naming the project is
' shown first. Answering No stops the command, and answering Yes continues to the manager.
#Region " Imports "

Option Strict On


Imports Agora.Console

#End Region

Public Class CommandManageBudgetGroups
    Inherits Command

#Region " Properties "

    ''' <summary>
    ''' The lowercase access key is applied to this translated caption in Synchronise.
    ''' </summary>
    Private _Text As String = oAgora.Translate("@BGTG_MANAGE2")
    Private Const _AccessKey As Char = "u"c

    Private _ConnectionIndex As Integer

#End Region

#Region " Initialise "

    Public Sub New(ByVal ConnectionIndex As Integer)

        MyBase.New()

        IconHashTable = SytarelMain.IconHashTable : IconName = "Manage Budget Groups"
        CommandGroupName = oAgora.Translate("@BGT_BUDGET")
        CommandGroupDisplayOrder = 100
        CommandDisplayOrder = 400

        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


#End Region

#Region " Synchronisation "

    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub

#End Region

#Region " Execute "

    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        Dim oUsers As List(Of VbmUser) = Connection.Database.TableHandlers.User.FindList
        If oUsers.Count = 0 Then
            If SafeMessage(oAgora.Translate("@SEC_USERNO%?", New String() {SytarelMain.ProjectDisplayName}), , MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Return False
        End If

        ' Reached when users exist or the question was answered Yes. Any exception from Show is
        ' not caught here.
        Connection.FormControllers.Show(FormControllerShowStyle.BudgetGroupManager, Connection)

        Return True

    End Function

#End Region

End Class
