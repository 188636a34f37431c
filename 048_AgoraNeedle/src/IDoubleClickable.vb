' Contract for types whose double click can be triggered by a parameterless call.
Option Strict On
Option Explicit On

Public Interface IDoubleClickable
  Sub DoubleClick()
End Interface
