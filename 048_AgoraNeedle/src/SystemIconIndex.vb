' Holds a general icon choice, of which Help is the only one.
Option Strict On
Option Explicit On

Public Structure SystemIconIndex
  Public General As GeneralIcons

  Public Enum GeneralIcons
    Help
  End Enum
End Structure
