Option Strict On
Option Explicit On

Public Enum GenericStatusBarDataItemStyle
  ''' <summary>
  ''' IsLabel is zero and is what an unset field holds.
  ''' </summary>
  IsLabel
  IsBar
  ' The names the status bar's callers use: the text styles show the item's Text, the bar styles
  ' a progress bar of Value against Maximum, Count "Value/Maximum" and Percent the share in %.
  Label
  LabelDescriptive
  Text
  Normal
  Message
  Display
  Bar
  Progress
  ProgressBar
  ProgressMeter
  Count
  Percent
End Enum
