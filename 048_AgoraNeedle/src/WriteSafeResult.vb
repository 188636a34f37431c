' Outcomes of a write, each a distinct bit so results can combine; NoResult is zero.
Option Strict On
Option Explicit On

Public Enum WriteSafeResult As Integer
  NoResult = &H0
  Failed = &H1
  AddedSuccessfully = &H2
  UpdatedSuccessfully = &H4

  InvalidProfileDetected = &H8
  InvalidContactDetected = &H10

  BudgetChanged = &H20
End Enum
