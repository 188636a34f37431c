' Declares a contract for user logon. It covers checking credentials with a timeout and a
' last-attempt flag, detecting single sign-on, and changing a password. It also exposes the
' language and the logon details.
Imports Agora.Engine.csEngineConstants

Public Interface inUserLogonInterface

    Sub CloseForm()

    Function Logon(ByVal UserCode As String, _
                   ByVal UserPassword As String, _
                   ByVal TimeoutMintues As Integer, _
                   ByVal LastAttempt As Boolean) _
                   As csUserLogonStatus

    Property Language() As LS_LANGUAGE

    ''' <summary>
    ''' The Boolean says whether single sign-on is active. A user message and language can come back
    ''' through the by-reference arguments.
    ''' </summary>
    Function SingleSignOnActive(ByRef UserMessage As String, _
                                ByRef Language As LS_LANGUAGE) As Boolean

    Function GetDetails() As csUserLogonDetails

    ''' <summary>
    ''' Takes the new password twice alongside the old one. A message for display can be returned
    ''' through DisplayMessage.
    ''' </summary>
    Function PasswordChange(ByVal UserCode As String, _
                            ByVal PasswordOld As String, _
                            ByVal PasswordNew As String, _
                            ByVal PasswordConfirm As String, _
                            ByVal LastAttempt As Boolean, _
                            ByRef DisplayMessage As String) As Boolean

End Interface
