''' <summary>
''' A vertical list control with a header that is either a clickable label or a master check box,
''' chosen once in the constructor. Add stacks each item below the previous one and grows the
''' control to fit. In label style, clicks on the header cycle or clear the state of every check box
''' child. In check box style, the header and the added check boxes are kept in step through the
''' list held in chkHeader.Tag. The shared _IsIgnoreEvents flag stops the two CheckedChanged
''' handlers from re-entering each other.
''' </summary>
Public Class ucPanelControlListWithHeader
  Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' Set by lblHeader_MouseDown and read by lblHeader_Click, because the Click event carries no
  ''' button information; it is reset to None after each click.
  ''' </summary>
  Private MouseButton As MouseButtons
  Private _HeaderStyle As ControlListHeaderStyle
  ''' <summary>
  ''' Re-entrancy guard: while one CheckedChanged handler is pushing state, the other handler sees
  ''' it set and returns at once.
  ''' </summary>
  Private _IsIgnoreEvents As Boolean

  Public Sub New(Optional ByVal HeaderStyle As ControlListHeaderStyle = ControlListHeaderStyle.Label)
    MyBase.New()

    'pure Design
    'Diese Methode ist für den Windows Form-Designer erforderlich.
    'Das Design-Tool für Windows Form erfordert diesen Aufruf.
    InitializeComponent()

    _HeaderStyle = HeaderStyle

    lblHeader.Visible = _HeaderStyle = ControlListHeaderStyle.Label
    chkHeader.Visible = _HeaderStyle = ControlListHeaderStyle.Checkbox

    ' Only check box style gets the item list, so the list-based code in Add, the check box
    ' handlers and Synchronise relies on this style.
    If _HeaderStyle = ControlListHeaderStyle.Checkbox Then
      chkHeader.Tag = New Generic.List(Of CheckBox)
    End If
  End Sub

  Public Property HeaderText() As String
    Get
      Return Me.lblHeader.Text
    End Get
    Set(ByVal Value As String)
      Me.lblHeader.Text = Value
      Me.chkHeader.Text = Value
    End Set
  End Property

  Public Sub Add(ByVal Item As Control, Optional ByVal OffsetY As Integer = 0, Optional ByVal OffsetX As Integer = 24, Optional ByVal InitialHeight As Integer = 20)
    Try
      Dim prevControl As System.Windows.Forms.Control = Nothing
      ' With exactly two controls, only the designer's label and check box exist, so the new item
      ' is placed under whichever header is the visible one. If neither test matches, the loop
      ' leaves prevControl on the second control.
      If Me.Controls.Count = 2 Then
        For i As Integer = 0 To 1
          prevControl = Me.Controls(i)
          If TypeOf prevControl Is Label Then
            If _HeaderStyle <> ControlListHeaderStyle.Label Then
              'next loop
            Else
              Exit For
            End If
          ElseIf TypeOf prevControl Is CheckBox AndAlso _HeaderStyle = ControlListHeaderStyle.Checkbox Then
            Exit For
          End If
        Next
      Else
        ' Otherwise the new item goes under the last control added, so items stack in insertion
        ' order.
        prevControl = Me.Controls(Me.Controls.Count - 1)
      End If

      ' Example: a header at Top 0, Height 20 with OffsetY 4 places the item at Top 24; with the
      ' default height of 20 the control becomes 44 high.
      Item.Top = prevControl.Top + prevControl.Height + OffsetY
      Item.Left = OffsetX
      Item.Width = Me.Width
      Item.Height = InitialHeight
      Item.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right

      Me.Controls.Add(Item)
      Me.Height = Item.Top + Item.Height
      ' Only check box items added in check box style are tracked by the header. Other controls
      ' are laid out but not synchronised.
      If _HeaderStyle = ControlListHeaderStyle.Checkbox AndAlso TypeOf Item Is CheckBox Then
        Dim chkItem As CheckBox = DirectCast(Item, CheckBox)
        Dim chkList As Generic.List(Of CheckBox) = CType(Me.chkHeader.Tag, Generic.List(Of CheckBox))
        chkList.Add(chkItem)
        AddHandler chkItem.CheckedChanged, AddressOf CheckBox_CheckedChanged
      End If
    Catch ex As Exception
      NeedleMain.Debug.Diagnostic(ex.Message)
    End Try
  End Sub

  Private Sub HeaderClickStyle2()
    Try
      If _HeaderStyle <> ControlListHeaderStyle.Label Then
        Exit Sub
      End If

      Dim con As Control
      Dim chk As CheckBox

      ' A right click clears every child check box except the header check box.
      For Each con In Me.Controls
        If TypeOf con Is CheckBox AndAlso con.Name <> "chkHeader" Then
          chk = CType(con, CheckBox)
          chk.Checked = False
        End If
      Next
    Catch ex As Exception
      NeedleMain.Debug.Diagnostic(ex.Message)
    End Try
  End Sub
  Private Sub HeaderClick()
    Try
      If _HeaderStyle <> ControlListHeaderStyle.Label Then
        Exit Sub
      End If

      Dim con As Control
      Dim chk As CheckBox

      For Each con In Me.Controls
        If TypeOf con Is CheckBox AndAlso con.Name <> "chkHeader" Then
          chk = CType(con, CheckBox)
          ' Three-state boxes cycle Checked → Indeterminate → Unchecked → Checked, and two-state
          ' boxes simply toggle.
          If chk.ThreeState Then
            If chk.CheckState = CheckState.Checked Then
              chk.CheckState = CheckState.Indeterminate
            ElseIf chk.CheckState = CheckState.Indeterminate Then
              chk.CheckState = CheckState.Unchecked
            ElseIf chk.CheckState = CheckState.Unchecked Then
              chk.CheckState = CheckState.Checked
            End If
          Else
            If chk.CheckState = CheckState.Checked Then
              chk.CheckState = CheckState.Unchecked
            ElseIf chk.CheckState = CheckState.Unchecked Then
              chk.CheckState = CheckState.Checked
            End If
          End If
        End If
      Next
    Catch ex As Exception
      NeedleMain.Debug.Diagnostic(ex.Message)
    End Try
  End Sub

  Private Sub lblHeader_Click(ByVal sender As Object, ByVal e As EventArgs) Handles lblHeader.Click
    Try
      If _HeaderStyle <> ControlListHeaderStyle.Label Then
        Exit Sub
      End If

      ' This depends on MouseDown having fired before Click on the same label to record the
      ' button.
      If MouseButton = MouseButtons.Right Then
        HeaderClickStyle2()
      Else
        HeaderClick()
      End If

      MouseButton = MouseButtons.None
    Catch ex As Exception
      NeedleMain.Debug.Diagnostic(ex.Message)
    End Try
  End Sub
  Private Sub lblHeader_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lblHeader.DoubleClick
    Try
      If _HeaderStyle <> ControlListHeaderStyle.Label Then
        Exit Sub
      End If
      HeaderClick()
    Catch ex As Exception
      NeedleMain.Debug.Diagnostic(ex.Message)
    End Try
  End Sub
  Private Sub lblHeader_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles lblHeader.MouseDown
    Try
      If _HeaderStyle <> ControlListHeaderStyle.Label Then
        Exit Sub
      End If
      MouseButton = e.Button
    Catch ex As Exception
      NeedleMain.Debug.Diagnostic(ex.Message)
    End Try
  End Sub

  Private Sub chkHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHeader.CheckedChanged
    ' Setting the guard before the loop makes each item's CheckedChanged return early, so the
    ' header's value is pushed unchanged to all items.
    If _IsIgnoreEvents Then Exit Sub
    _IsIgnoreEvents = True

    Try
      Dim checkheader As CheckBox = DirectCast(sender, CheckBox)
      Dim chklist As Generic.List(Of CheckBox) = CType(checkheader.Tag, Generic.List(Of CheckBox))
      Dim check As Boolean = checkheader.Checked
      Dim i As Integer

      For i = 0 To chklist.Count - 1
        chklist(i).Checked = check
      Next
    Catch ex As Exception
      NeedleMain.Debug.Diagnostic(ex.Message)
    End Try

    ' This is reset after the Try block, so a logged exception does not leave events blocked.
    _IsIgnoreEvents = False
  End Sub

  Public Sub CheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    If _IsIgnoreEvents Then Exit Sub
    _IsIgnoreEvents = True
    Dim NeedSynchronise As Boolean
    Try
      Dim chkZiel As CheckBox
      Dim chkHeaderZiel As CheckBox = chkHeader
      Dim chklistziel As Generic.List(Of CheckBox) = CType(chkHeaderZiel.Tag, Generic.List(Of CheckBox))
      Dim i As Integer
      Dim checkbasis As Boolean

      ' The first item sets the reference value, and any later item that differs makes the header
      ' Indeterminate. Example: items [True, True, False] stop at index 2 and give Indeterminate.
      For i = 0 To chklistziel.Count - 1
        chkZiel = chklistziel.Item(i)
        If chkZiel Is sender Then
          chkZiel = CType(sender, CheckBox)
        End If

        If i = 0 Then
          checkbasis = chkZiel.Checked
        Else
          If chkZiel.Checked <> checkbasis Then
            chkHeader.CheckState = CheckState.Indeterminate
            NeedSynchronise = True
            Exit For
          End If
        End If
      Next

      ' All items agree here. An empty list leaves checkbasis False, so the header becomes
      ' Unchecked.
      If Not NeedSynchronise Then
        If checkbasis Then
          chkHeader.CheckState = CheckState.Checked
        Else
          chkHeader.CheckState = CheckState.Unchecked
        End If
      End If
    Catch ex As Exception
      NeedleMain.Debug.Diagnostic(ex.Message)
    End Try
    _IsIgnoreEvents = False
  End Sub

  Public Sub Synchronise()
    ' This reuses the header handler to push the header's current Checked value onto every
    ' registered item.
    chkHeader_CheckedChanged(chkHeader, Nothing)
  End Sub
End Class
