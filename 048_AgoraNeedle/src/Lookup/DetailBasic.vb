' Gathers what a lookup list needs: columns, rows, title, icon, images, help key and display
' options.
Option Strict On
Option Explicit On

Namespace Lookup
Public Structure DetailBasic
  Public ColumnHeader() As ColumnItem
  Public Item() As DataItem
  Public Text As String
  Public Icon As System.Drawing.Icon
  Public ImageList As System.Windows.Forms.ImageList
  Public HelpKey As String
  Public IsShowHeaders As Boolean
  Public IsAutoSizeColumnLast As Boolean
  ''' <summary>
  ''' The group and key under which the list window's size and place are stored.
  ''' </summary>
  Public WindowMetrics As WindowMetricDetail
  Public ManagedButtons As System.Collections.Generic.List(Of System.Windows.Forms.Button)
  Public SuppressSorting As Boolean
End Structure
End Namespace
