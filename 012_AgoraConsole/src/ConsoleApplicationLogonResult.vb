''' <summary>
''' Unavailable is distinct from Failed: no logon was attempted because none was needed.
''' </summary>
Public Enum ConsoleApplicationLogonResult
  ' Indicates the logon failed.
  Failed

  ' Indicates the logon succeeded.
  Succeeded

  ' Indicates the logon attempt did nothing because no logon is required.
  Unavailable
End Enum
