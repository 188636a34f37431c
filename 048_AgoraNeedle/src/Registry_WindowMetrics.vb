Imports system.Windows.Forms.Form

''' <summary>
''' Identifies where one window's metrics are stored: the Group and KeyId passed to
''' oAgora.Client.GetValue and SetValue.
''' </summary>
Public Structure WindowMetricDetail
  Public Group As String
  Public KeyId As String

  Public Sub New(ByVal Group As String, ByVal KeyId As String)
    Me.Group = Group
    Me.KeyId = KeyId
  End Sub
End Structure

''' <summary>
''' Stored window bounds. All zero with State Normal is what a failed or empty load leaves behind.
''' </summary>
Public Structure WindowMetricData
  Public Top As Integer
  Public Left As Integer
  Public Width As Integer
  Public Height As Integer
  Public State As FormWindowState
End Structure

''' <summary>
''' Saves a form's bounds and state as an XML string and restores them when the form opens.
''' </summary>
Public Class WindowMetrics
  Implements IXmlSerialisable
  Sub New()
  End Sub

  Private _Data As WindowMetricData

  Public Overloads Sub LoadToForm(ByVal f As System.Windows.Forms.Form, ByVal wmd As WindowMetricDetail)
    LoadToForm(f, wmd.Group, wmd.KeyId)
  End Sub

  Public Overloads Sub LoadToForm(ByVal f As System.Windows.Forms.Form, ByVal Group As String, ByVal KeyId As String)
    Dim oScreen As Screen

    Try
      ' Any failure to fetch the stored value or build the reader falls back to zeroed, Normal
      ' metrics, which leave the form at its designed size.
      Restore(New Xml.XmlTextReader(New System.IO.StringReader(oAgora.Client.GetValue(Group, KeyId))), 0)
    Catch
      With _Data
        .Top = 0
        .Left = 0
        .Width = 0
        .Height = 0
        .State = System.Windows.Forms.FormWindowState.Normal
      End With
    End Try

    ' The form is moved and resized from _Data here. A zero Width or Height from a failed load
    ' leaves the form as designed.
    SynchroniseDataToForm(f)

    oScreen = Screen.FromControl(f)
    With _Data
      If .Top < oScreen.WorkingArea.Top Or _
       .Top > oScreen.WorkingArea.Bottom Then
        .Top = 0
      End If
      If .Left < oScreen.WorkingArea.Left Or _
       .Left > oScreen.WorkingArea.Right Then
        .Left = 0
      End If
    End With
    SynchroniseDataToForm(f)
  End Sub

  Private Sub SynchroniseDataToForm(ByVal f As System.Windows.Forms.Form)
    If _Data.Width <= 0 Or _Data.Height <= 0 Then Exit Sub
    ' Without Manual, Windows Forms would ignore Location and pick its own start position.
    f.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    f.Location = New Point(_Data.Left, _Data.Top)
    f.Width = _Data.Width
    f.Height = _Data.Height
    f.WindowState = _Data.State
  End Sub

  Private Sub SynchroniseDataFromForm(ByVal f As System.Windows.Forms.Form)
    Dim oPlacement As WindowManagement.WINDOWPLACEMENT
    Try
      ' rcNormalPosition holds the restored bounds even while the form is maximised, so saving a
      ' maximised form keeps its normal size.
      PlacementGet(f, oPlacement)

      With _Data
        .Top = oPlacement.rcNormalPosition.Top
        .Left = oPlacement.rcNormalPosition.Left
        .Width = oPlacement.rcNormalPosition.Width
        .Height = oPlacement.rcNormalPosition.Height
        .State = f.WindowState
      End With
    Catch e As Exception
      NeedleMain.Debug.Diagnostic(e.Message)
    End Try
  End Sub

  ''' <summary>
  ''' The form's placement from user32; under Mono, which has no user32, its normal (restored)
  ''' bounds from the form itself.
  ''' </summary>
  Private Shared Sub PlacementGet(ByVal f As System.Windows.Forms.Form, ByRef oPlacement As WindowManagement.WINDOWPLACEMENT)
    If Not oAgora.IsRunningOnMONO Then
      WindowManagement.GetWindowPlacement(f.Handle, oPlacement)
      Exit Sub
    End If
    Dim Normal As Rectangle = If(f.WindowState = System.Windows.Forms.FormWindowState.Normal, f.Bounds, f.RestoreBounds)
    With oPlacement.rcNormalPosition
      .Left = Normal.Left
      .Top = Normal.Top
      .Right = Normal.Right
      .Bottom = Normal.Bottom
    End With
  End Sub

  ''' <summary>
  ''' The stored place of a form that keeps its metrics under its own name ("wm" and the form's
  ''' name) in the group of its application (the last part of the form's namespace).
  ''' </summary>
  Public Function Add(ByVal f As System.Windows.Forms.Form) As WindowMetricDetail
    Return New WindowMetricDetail(ApplicationGroup(f), "wm" & f.Name)
  End Function

  ''' <summary>
  ''' Stores the form's present (designed) size as its metrics under KeyId, replacing any stored
  ''' before, and returns where they are kept.
  ''' </summary>
  Public Function SetToDefault(ByVal f As System.Windows.Forms.Form, ByVal KeyId As String) As WindowMetricDetail
    Dim Detail As New WindowMetricDetail(ApplicationGroup(f), KeyId)
    SaveFromForm(f, Detail)
    Return Detail
  End Function

  Private Shared Function ApplicationGroup(ByVal f As System.Windows.Forms.Form) As String
    Dim Name As String = If(f.GetType.Namespace, "")
    Return Name.Substring(Name.LastIndexOf("."c) + 1)
  End Function

  Public Overloads Sub SaveFromForm(ByVal f As System.Windows.Forms.Form, ByVal wmd As WindowMetricDetail)
    SaveFromForm(f, wmd.Group, wmd.KeyId)
  End Sub

  Public Overloads Sub SaveFromForm(ByVal f As System.Windows.Forms.Form, ByVal Group As String, ByVal KeyId As String)
    Dim oString As New System.Text.StringBuilder
    Dim oWriter As New Xml.XmlTextWriter(New System.IO.StringWriter(oString))

    ' A minimised form is never saved, so the last normal or maximised metrics stay stored.
    If f.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub

    With oWriter
      ' Begin writing to the stream
      .WriteStartDocument()
      ' Use friendly formatting for the file
      .Formatting = Xml.Formatting.Indented
      ' Include a comment and the current date in the file
      .WriteComment("Generated " & Now.ToString)

      ' Reads the form's current placement into _Data just before it is written.
      SynchroniseDataFromForm(f)
      Persist(oWriter)

      .WriteEndDocument()
      .Close()
    End With

    Try
      ' A failed write is ignored, and the earlier stored value stays in place.
      oAgora.Client.SetValue(Group, KeyId, oString.ToString)
    Catch
      ' In case the machine is chocka
    End Try
  End Sub

  ''' <summary>
  ''' Only Top, Left and State are refreshed. Width and Height keep whatever _Data already held.
  ''' </summary>
  Private Sub SynchroniseDataFromStatusForm(ByVal f As System.Windows.Forms.Form)
    Dim oPlacement As WindowManagement.WINDOWPLACEMENT
    Try
      PlacementGet(f, oPlacement)

      With _Data
        .Top = oPlacement.rcNormalPosition.Top
        .Left = oPlacement.rcNormalPosition.Left
        .State = f.WindowState
      End With
    Catch e As Exception
      NeedleMain.Debug.Diagnostic(e.Message)
    End Try
  End Sub

  Public Sub SaveFromStatusForm(ByVal f As System.Windows.Forms.Form, ByVal Group As String, ByVal KeyId As String)
    Dim oString As New System.Text.StringBuilder
    Dim oWriter As New Xml.XmlTextWriter(New System.IO.StringWriter(oString))

    If f.WindowState = System.Windows.Forms.FormWindowState.Minimized Then Exit Sub

    With oWriter
      ' Begin writing to the stream
      .WriteStartDocument()
      ' Use friendly formatting for the file
      .Formatting = Xml.Formatting.Indented
      ' Include a comment and the current date in the file
      .WriteComment("Generated " & Now.ToString)

      SynchroniseDataFromStatusForm(f)
      Persist(oWriter)

      .WriteEndDocument()
      .Close()
    End With

    Try
      oAgora.Client.SetValue(Group, KeyId, oString.ToString)
    Catch
      ' In case the machine is chocka
    End Try
  End Sub

  ''' <summary>
  ''' The element order must match Restore, which reads the elements one after another. State is
  ''' written as the enum's numeric value, for example 2 for Maximized.
  ''' </summary>
  Private Sub Persist(ByVal Writer As System.Xml.XmlTextWriter) Implements IXmlSerialisable.Persist
    With Writer
      .WriteStartElement("WindowMetrics")
      .WriteElementString("Top", _Data.Top.ToString)
      .WriteElementString("Left", _Data.Left.ToString)
      .WriteElementString("Width", _Data.Width.ToString)
      .WriteElementString("Height", _Data.Height.ToString)
      .WriteElementString("State", _Data.State)
      .WriteEndElement()
    End With
  End Sub

  Private Sub Restore(ByVal Reader As System.Xml.XmlTextReader, ByVal BackupVersion As Integer) Implements IXmlSerialisable.Restore
    ' PLEASE DO NOT REMOVE THE ON ERROR STATEMENT BELOW
    ' this is designed to catch an empty window metric
    ' the restore proc must take place on initialisation - generally I have InitApplication()
    On Error Resume Next
    ' Zeroing first means any element that fails to read leaves a default instead of a stale
    ' value.
    With _Data
      .Top = 0
      .Left = 0
      .Width = 0
      .Height = 0
      .State = System.Windows.Forms.FormWindowState.Normal
    End With

    With Reader
      .ReadStartElement("WindowMetrics")
      _Data.Top = .ReadElementString("Top")
      _Data.Left = .ReadElementString("Left")
      _Data.Width = .ReadElementString("Width")
      _Data.Height = .ReadElementString("Height")
      _Data.State = .ReadElementString("State")
      .ReadEndElement()
    End With
  End Sub
End Class
