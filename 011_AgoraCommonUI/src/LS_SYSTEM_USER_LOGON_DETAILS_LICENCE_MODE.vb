''' <summary>
''' Enumerates four licence modes: normal, demo, developer and invalid.
''' </summary>
Public Enum LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE
    IS_NORMAL
    IS_DEMO
    IS_DEVELOPER
    IS_INVALID
End Enum
