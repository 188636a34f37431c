Option Strict On
Option Explicit On

Public Enum GenericStatusBarDataItemStyle
  ''' <summary>
  ''' IsLabel is zero and is what an unset field holds.
  ''' </summary>
  IsLabel
  IsBar
End Enum
