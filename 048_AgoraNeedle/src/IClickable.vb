' Contract for types whose click can be triggered by a parameterless call.
Option Strict On
Option Explicit On

Public Interface IClickable
  Sub Click()
End Interface
