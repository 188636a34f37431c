' One lookup row: its strings in Value, with image, selection and check state.
Option Strict On
Option Explicit On

Namespace Lookup
Public Structure DataItem
  Public Value() As String
  Public ImageIndex As Integer
  Public IsSelected As Boolean
  Public IsChecked As Boolean
  Public Tag As Object
End Structure
End Namespace
