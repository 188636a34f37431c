''' <summary>
''' Needle's lookup dialog around a panel of the caller's controls: an instruction (Label1), the
''' panel (Panel1) and OK, Cancel and Help. OK raises ProcessData, where the caller checks and
''' takes the values; the dialog closes with IsResultValid set unless the caller cancels.
''' </summary>
Public Class LookupPanel
  Inherits Form

  Public Event HelpClick()
  Public Event ProcessData(ByRef Cancel As Boolean)

  Public WithEvents Label1 As New Label
  Public WithEvents Panel1 As New Panel
  Public WithEvents ErrorProvider1 As New ErrorProvider
  Public WithEvents cmdOk As New Button
  Public WithEvents cmdCancel As New Button
  Public WithEvents cmdHelp As New Button
  Private _IsResultValid As Boolean

  Public Sub New()
    MyBase.New()
    SuspendLayout()
    ClientSize = New Size(388, 180)
    StartPosition = FormStartPosition.CenterParent
    ShowInTaskbar = False
    MinimizeBox = False
    MaximizeBox = False
    Label1.SetBounds(8, 8, 372, 28)
    Label1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
    Panel1.SetBounds(8, 40, 372, 87)
    Panel1.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
    Panel1.AutoScroll = True
    cmdHelp.Text = "&Help"
    cmdHelp.SetBounds(8, 148, 75, 23)
    cmdHelp.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
    cmdOk.Text = "OK"
    cmdOk.SetBounds(224, 148, 75, 23)
    cmdOk.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    cmdCancel.Text = "Cancel"
    cmdCancel.DialogResult = DialogResult.Cancel
    cmdCancel.SetBounds(305, 148, 75, 23)
    cmdCancel.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
    Controls.AddRange(New Control() {Label1, Panel1, cmdHelp, cmdOk, cmdCancel})
    AcceptButton = cmdOk
    CancelButton = cmdCancel
    ErrorProvider1.ContainerControl = Me
    ResumeLayout(False)
  End Sub

  ''' <summary>
  ''' True once OK was accepted.
  ''' </summary>
  Public ReadOnly Property IsResultValid() As Boolean
    Get
      Return _IsResultValid
    End Get
  End Property

  ''' <summary>
  ''' Does what the OK button does.
  ''' </summary>
  Public Sub OkClick()
    Dim Cancel As Boolean = False
    RaiseEvent ProcessData(Cancel)
    If Cancel Then Return
    _IsResultValid = True
    DialogResult = DialogResult.OK
    Close()
  End Sub

  Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOk.Click
    OkClick()
  End Sub

  Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
    RaiseEvent HelpClick()
  End Sub

End Class

''' <summary>
''' The lookup dialog for a single control (a list, a text box, a date picker) that its caller
''' places in Panel1; it works as LookupPanel does.
''' </summary>
Public Class LookupControl
  Inherits LookupPanel
End Class
