Option Strict On
Option Explicit On

''' <summary>
''' Gathers the messages and named counters of a batch task (dispatch, receive, validate,
''' transfer, restore) and shows them at the end as one report.
''' </summary>
Public Class MessageCollector

  Private ReadOnly _Messages As New List(Of String)
  Private ReadOnly _Counters As New List(Of MessageCollectorCounter)

  Public Sub AddMessage(ByVal Message As String)
    _Messages.Add(Message)
  End Sub

  ''' <summary>
  ''' The message as it was added, or Nothing.
  ''' </summary>
  Public Function FindMessage(ByVal Message As String) As String
    Return _Messages.Find(Function(m) m = Message)
  End Function

  Public Function AddCounter(ByVal Name As String) As MessageCollectorCounter
    Dim Counter As MessageCollectorCounter = FindCounter(Name)
    If Counter Is Nothing Then
      Counter = New MessageCollectorCounter(Name)
      _Counters.Add(Counter)
    End If
    Return Counter
  End Function

  Public Function FindCounter(ByVal Name As String) As MessageCollectorCounter
    Return _Counters.Find(Function(c) String.Equals(c.Name, Name, StringComparison.OrdinalIgnoreCase))
  End Function

  Public Function ToList() As List(Of String)
    Return New List(Of String)(_Messages)
  End Function

  ''' <summary>
  ''' Shows the messages, one a line, in Needle's text viewer.
  ''' </summary>
  Public Sub Report(ByVal Title As String, ByVal WindowMetrics As WindowMetricDetail, ByVal HelpClickAddress As EventHandler)
    NeedleMain.Report(Title, WindowMetrics, String.Join(Environment.NewLine, _Messages), HelpClickAddress)
  End Sub

End Class

Public Class MessageCollectorCounter

  Public ReadOnly Name As String
  Public Value As Integer

  Public Sub New(ByVal Name As String)
    Me.Name = Name
  End Sub

End Class
