''' <summary>
''' Shows a modal message box with any number of captioned buttons and answers with the zero-based
''' index of the chosen button. The constructor stores its arguments and Synchronise builds the
''' whole layout at once, so the form is complete before Show runs it through ShowDialog. A click
''' stores the button's Tag as the result and closes the box. If no button set a result, FormClosed
''' fills in the cancel index, so Show always returns an index. Ctrl+C or Ctrl+X on a focused button
''' copies the caption, message and button captions as text.
''' </summary>
Public Class MessageBoxEx

  ''' <summary>
  ''' ButtonText holds the captions in order; CancelIndex is what Escape or closing the box
  ''' answers, DefaultIndex the button that has the focus first.
  ''' </summary>
  Public Sub New(ByVal MessageText As String, ByVal Caption As String, ByVal ButtonText As List(Of String), ByVal Icon As Icon, ByVal CancelIndex As Integer, ByVal DefaultIndex As Integer)
    InitializeComponent()
    _MessageText = MessageText
    _Caption = Caption
    _ButtonText = ButtonText
    _Icon = Icon
    _CancelIndex = CancelIndex
    _DefaultIndex = DefaultIndex
    ' Every button gets this fixed size, and the width sums in Synchronise are built on it.
    _ButtonSize = New Drawing.Size(75, 23)
    Synchronise()
  End Sub

  Private Sub Synchronise()
    NeedleMain.oAgora.FormTranslate(Me)

    Dim myLC As Integer
    Dim myWidth As Integer
    Dim mybutton As Button = Nothing
    If _Icon Is Nothing Then
      picIcon.Visible = False
    Else
      picIcon.Location = New Point(12, 12)
      picIcon.Size = New Size(32, 32)
      picIcon.Visible = True
      picIcon.Image = _Icon.ToBitmap
    End If
    lblMessage.Text = _MessageText
    If _Icon Is Nothing Then
      lblMessage.Location = New Point(13, 12)
      lblMessage.AutoSize = True
      ' The label first grows to fit its text on one line. Past 959 pixels it is wrapped by asking
      ' for the preferred size at that width with height 0, which leaves the height free. With an
      ' icon the limit drops to 932 because the text starts at x 58 instead of 13.
      If lblMessage.Width > 959 Then
        lblMessage.AutoSize = False
        lblMessage.Size = lblMessage.GetPreferredSize(New Size(959, 0))
      End If
    Else
      lblMessage.Location = New Point(58, 12)
      lblMessage.AutoSize = True
      If lblMessage.Width > 932 Then
        lblMessage.AutoSize = False
        lblMessage.Size = lblMessage.GetPreferredSize(New Size(932, 0))
      End If
      If lblMessage.Height < picIcon.Height Then
        ' A short message is centred on the icon; for example, a 13-pixel label gets Top = 12 +
        ' (32 - 13) \ 2 = 21.
        lblMessage.Top = picIcon.Top + (picIcon.Height - lblMessage.Height) \ 2
      End If
    End If

    ' The panel starts wide enough for 105 pixels per button (315 for three), so the flow panel
    ' keeps every button on one row while they are added.
    flpButtons.Width = (_ButtonText.Count * (_ButtonSize.Width + 30))
    flpButtons.Height = (_ButtonSize.Height + 3)

    For myLC = 0 To _ButtonText.Count - 1
      mybutton = New Button
      mybutton.Text = _ButtonText(myLC)
      mybutton.Size = _ButtonSize
      ' The Tag carries the index that ButtonClick returns as the result.
      mybutton.Tag = myLC
      AddHandler mybutton.Click, AddressOf Me.ButtonClick
      AddHandler mybutton.KeyDown, AddressOf Me.ButtonKeyDown
      flpButtons.Controls.Add(mybutton)
      ' Escape clicks this button, so it answers CancelIndex through ButtonClick. An index outside
      ' the list leaves the form without a cancel button.
      If myLC = _CancelIndex Then
        Me.CancelButton = mybutton
      End If
      If myLC = _DefaultIndex Then
        _DefaultButton = mybutton
      End If
    Next
    If _Icon Is Nothing Then
      flpButtons.Top = lblMessage.Top + lblMessage.Height + 5
    Else
      flpButtons.Top = lblMessage.Top + lblMessage.Height + 13
    End If
    ' Now that the buttons are placed, the panel shrinks to end 3 pixels past the last button's
    ' right edge.
    flpButtons.Width = mybutton.Left + mybutton.Width + 3
    flpButtons.Height = _ButtonSize.Height + 3

    Text = _Caption

    If _Icon Is Nothing Then
      myWidth = lblMessage.Width
    Else
      myWidth = picIcon.Width + lblMessage.Width + 15
    End If

    ' The form takes the wider of the content and the button row. An icon with a 300-pixel label
    ' gives 32 + 300 + 15 = 347, so the form is 373 wide.
    If myWidth > flpButtons.Width Then
      Width = myWidth + 26
    Else
      Width = flpButtons.Width + 23
    End If
    Height = flpButtons.Top + flpButtons.Height + 44
    flpButtons.Left = (Width - flpButtons.Width) \ 2
  End Sub

  Private Sub ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs)
    _Result = CInt(CType(sender, Button).Tag)
    _ResultSet = True
    Close()
  End Sub

  Private Sub ButtonKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    FormEventKeyDown(e)
  End Sub

  Private _ButtonText As List(Of String)
  Private _CancelIndex As Integer
  Private _MessageText As String
  Private _Caption As String
  Private _Icon As Icon
  Private _DefaultIndex As Integer
  Private _Result As Integer
  Private _ButtonSize As Drawing.Size
  Private _ResultSet As Boolean
  Private _DefaultButton As Button

  Public Function Show() As Integer
    ShowDialog()
    Return _Result
  End Function

  Private Sub MessageBoxEx_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' This runs without a button click when the box is shut through its close box, so the caller
    ' gets CancelIndex.
    If Not _ResultSet Then
      _Result = _CancelIndex
      _ResultSet = True
    End If
  End Sub

  Private Sub FormEventKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
    ' Only Ctrl with neither Shift nor Alt counts. The handler is attached to the buttons, so
    ' these keys are seen only while a button has the focus.
    If (Not e.Shift) And (Not e.Alt) And e.Control Then
      If (e.KeyCode = Keys.C) Or (e.KeyCode = Keys.X) Then
        Dim s As New System.Text.StringBuilder
        Dim myLC As Integer
        s.Append("---------------------------" & vbCrLf)
        s.Append(_Caption & vbCrLf)
        s.Append("---------------------------" & vbCrLf)
        s.Append(_MessageText & vbCrLf)
        s.Append("---------------------------" & vbCrLf)
        For myLC = 0 To _ButtonText.Count - 1
          s.Append(_ButtonText(myLC) & "   ")
        Next
        s.Append(vbCrLf)
        s.Append("---------------------------")
        Clipboard.Clear()
        Clipboard.SetText(s.ToString)
        Exit Sub
      End If
    End If
  End Sub

  Private Sub MessageBoxEx_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
    If Not _DefaultButton Is Nothing Then
      _DefaultButton.Focus()
    End If
    ' Raising and then dropping TopMost brings the box in front of other windows without leaving
    ' it always on top.
    TopMost = True
    TopMost = False
  End Sub

End Class
