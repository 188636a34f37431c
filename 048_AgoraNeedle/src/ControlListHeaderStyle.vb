' Names the header styles, label or checkbox, with zero reserved as Invalid.
Option Strict On
Option Explicit On

Public Enum ControlListHeaderStyle As Integer
  Invalid = 0
  Label = 1
  Checkbox = 2
End Enum
