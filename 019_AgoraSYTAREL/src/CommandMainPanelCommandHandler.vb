' Wraps another Command so that it runs from the main panel against one connection. The
' constructor copies the wrapped command's text, grouping, display order and icon settings, so the
' wrapper appears exactly like it. Execute checks the display, then runs a permission check
' through the connection's GEM for the filter's current user, passing along a super-user flag.
' Only then does it run the wrapped command and report its outcome. Any exception along the way is
' logged as a warning and yields False.
#Region " Imports "

Option Strict On


Imports Agora.Console
Imports Agora.Engine

#End Region

Public Class CommandMainPanelCommandHandler
    Inherits Command

#Region " Properties "

    ''' <summary>
    ''' After Execute, the wrapped command's Tag is read as a SytarelReturnStatus, so the command
    ''' must leave its status there.
    ''' </summary>
    Private _GemCommand As Command
    Private _ConnectionIndex As Integer

#End Region

#Region " Initialise "

    Public Sub New(ByVal ConnectionIndex As Integer, ByVal Command As Command)

        MyBase.New(Command.Text)

        _GemCommand = Command

        CommandGroupName = Command.CommandGroupName
        CommandGroupDisplayOrder = Command.CommandGroupDisplayOrder
        CommandDisplayOrder = Command.CommandDisplayOrder
        IconManager = Command.IconManager
        Icon = Command.Icon
        IconHashTable = Command.IconHashTable
        IconName = Command.IconName

        _ConnectionIndex = ConnectionIndex

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


#End Region

#Region " Execute "

    Public Overrides Function Execute() As Boolean

        Try
            If Not Connection.EnsureDisplayIsUpToDate Then Return False

            Dim oUser As VbmUser = Connection.Filter.CurrentUser
            ' True when the user's profile grants generic super-user access. The security check
            ' receives this flag together with the user.
            Dim bSecure As Boolean = oAgora.User.ProfileGrantsAccessTo(oUser.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER)

            If Not Connection.GEM.Active.MainPanelCommandsSecurityCheck(_GemCommand, oUser, bSecure) Then
                SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), , , MessageBoxIcon.Error)
                Return False
            End If

            Dim bSucceeded As Boolean = _GemCommand.Execute()

            ' The message shown is chosen from the wrapped command's Tag, read as a
            ' SytarelReturnStatus, and not from its return value. Cancelled shows nothing, and any
            ' status other than Succeeded shows the failure message.
            Select Case CType(_GemCommand.Tag, SytarelReturnStatus)
                Case SytarelReturnStatus.Succeeded
                    SafeMessage(oAgora.Translate("@BGT_FINISHED"), , , MessageBoxIcon.Information)
                Case SytarelReturnStatus.Cancelled
                Case Else
                    SafeMessage(oAgora.Translate("@OPERATION_FAIL"), , , MessageBoxIcon.Error)
            End Select

            ' The wrapped command's own result is returned, whatever message was shown. For
            ' example, if the Tag says Succeeded but Execute returned False, the finished message
            ' appears and False is returned.
            Return bSucceeded

        Catch e As Exception
            oAgora.Debug.Warning(e.Message)
            Return False
        End Try

    End Function

#End Region

End Class
