' One column of a lookup list: its heading text and width.
Option Strict On
Option Explicit On

Namespace Lookup
Public Structure ColumnItem
  Public Text As String
  Public Width As Integer
End Structure
End Namespace
