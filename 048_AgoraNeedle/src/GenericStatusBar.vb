Option Strict On
Option Explicit On

''' <summary>
''' Needle's progress window for long tasks: a title and one row per data item (a text line or a
''' progress bar). It stays on top without blocking its caller; each Show brings the rows up to
''' date with their items and lets the window repaint.
''' </summary>
Public Class GenericStatusBar
  Inherits Form

  Private ReadOnly _Data As New List(Of GenericStatusBarData)
  Private ReadOnly _Rows As New List(Of KeyValuePair(Of GenericStatusBarDataItem, Control))
  Private ReadOnly _Layout As New FlowLayoutPanel

  Public Sub New()
    MyBase.New()
    FormBorderStyle = FormBorderStyle.FixedDialog
    StartPosition = FormStartPosition.CenterScreen
    ControlBox = False
    ShowInTaskbar = False
    TopMost = True
    AutoSize = True
    AutoSizeMode = AutoSizeMode.GrowAndShrink
    _Layout.FlowDirection = FlowDirection.TopDown
    _Layout.AutoSize = True
    _Layout.Padding = New Padding(8)
    Controls.Add(_Layout)
  End Sub

  ''' <summary>
  ''' The data added last; its items are the ones the callers update.
  ''' </summary>
  Public ReadOnly Property StatusBarData() As GenericStatusBarData
    Get
      If _Data.Count = 0 Then Return Nothing
      Return _Data(_Data.Count - 1)
    End Get
  End Property

  Public Sub AddStatusBarData(ByVal Data As GenericStatusBarData)
    _Data.Add(Data)
    If _Data.Count = 1 Then Text = Data.Title
    For Each Item As GenericStatusBarDataItem In Data.Items
      Dim Row As Control
      If Item.IsBar Then
        Row = New ProgressBar With {.Width = 360, .Height = 18}
      Else
        Row = New Label With {.Width = 360, .AutoEllipsis = True}
      End If
      _Rows.Add(New KeyValuePair(Of GenericStatusBarDataItem, Control)(Item, Row))
      _Layout.Controls.Add(Row)
    Next
  End Sub

  ''' <summary>
  ''' Shows the window (the first time) and copies every item's state to its row.
  ''' </summary>
  Public Shadows Sub Show()
    For Each Row As KeyValuePair(Of GenericStatusBarDataItem, Control) In _Rows
      Dim Bar As ProgressBar = TryCast(Row.Value, ProgressBar)
      If Bar IsNot Nothing Then
        Bar.Maximum = Math.Max(Row.Key.Maximum, 0)
        Bar.Value = Math.Min(Math.Max(Row.Key.Value, 0), Bar.Maximum)
      Else
        Row.Value.Text = Row.Key.DisplayText
      End If
    Next
    If Not Visible Then MyBase.Show()
    Refresh()
    Application.DoEvents()
  End Sub

End Class

''' <summary>
''' The title and the ordered items of a status window.
''' </summary>
Public Class GenericStatusBarData

  Public Title As String
  Public ReadOnly Items As New List(Of GenericStatusBarDataItem)

  Public Sub New(ByVal Title As String)
    Me.Title = Title
  End Sub

  ''' <summary>
  ''' Adds the item and hands it back, so the caller keeps it to update.
  ''' </summary>
  Public Function AddItem(ByVal Item As GenericStatusBarDataItem) As GenericStatusBarDataItem
    Items.Add(Item)
    Return Item
  End Function

End Class

''' <summary>
''' One row of a status window: its text, or its progress as Value of Maximum.
''' </summary>
Public Class GenericStatusBarDataItem

  Public ReadOnly Style As GenericStatusBarDataItemStyle
  Public Text As String = ""
  Public Value As Integer
  Public Maximum As Integer

  Public Sub New(ByVal Style As GenericStatusBarDataItemStyle)
    Me.Style = Style
  End Sub

  Public ReadOnly Property IsBar() As Boolean
    Get
      Select Case Style
        Case GenericStatusBarDataItemStyle.IsBar, GenericStatusBarDataItemStyle.Bar, GenericStatusBarDataItemStyle.Progress, _
             GenericStatusBarDataItemStyle.ProgressBar, GenericStatusBarDataItemStyle.ProgressMeter
          Return True
      End Select
      Return False
    End Get
  End Property

  Public ReadOnly Property DisplayText() As String
    Get
      Select Case Style
        Case GenericStatusBarDataItemStyle.Count
          Return Value.ToString & "/" & Maximum.ToString
        Case GenericStatusBarDataItemStyle.Percent
          If Maximum <= 0 Then Return "0%"
          Return (Value * 100 \ Maximum).ToString & "%"
      End Select
      Return Text
    End Get
  End Property

End Class
