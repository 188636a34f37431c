Imports System.ComponentModel

Public Class frmStatusForm

  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call

  End Sub

  ''' <summary>
  ''' False by default, so a user close only hides the form; StatusForm.Close sets this True
  ''' before closing for real.
  ''' </summary>
  Public IsCloseAllowed As Boolean

  Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    If Not Me.IsCloseAllowed Then
      ' Cancelling keeps the form instance alive, so the wrapper's reference stays usable after
      ' a user close.
      e.Cancel = True
      Me.Hide()
    End If
  End Sub

  Private Sub frmStatusForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    oAgora.FormTranslate(Me)
  End Sub
End Class

''' <summary>
''' Wraps a lazily created frmStatusForm; after Close, any member access builds a fresh one.
''' </summary>
Public Class StatusForm

  '   ##################    Private Parts - Enjoy   ##################
  Private _Form As frmStatusForm


  '	SUB:				EnsureFormIsReady	-	Ensures the development of the form and its deployability.
  '	
  '	Description:		Ensures that Me._Form is initialised and ready for use.
  '
  '	Modification history:
  '
  '	Date			Reason
  '	07.10.20		Created
  '	07.12.09		Modified to ensure that a window save isn't possible if the form isn't visible.
  '
  Private Sub EnsureFormIsReady()

    'If the form has been previously disposed then create it again.
    If Me._Form Is Nothing Then

      Me._Form = New frmStatusForm
      Me._Form.lblMessage.Text = ""
      ' Keeps status messages visible above other windows.
      Me._Form.TopMost = True

      ' Restores the saved placement under "wmStatusForm"; Close saves under the same group and
      ' key, so both must change together.
      oNeedle.WindowMetrics.LoadToForm(Me._Form, LsMain.ProjectClientGroup, "wmStatusForm")
    End If
  End Sub


  '	FUNCTION:			Form.Caption
  '	
  '	Description:		Caption to be presented on the form
  '
  '	Modification history:
  '
  '	Date			Reason
  '	07.10.20		Created
  '
  Property Caption() As String
    Get
      Me.EnsureFormIsReady()
      Caption = Me._Form.Text
    End Get
    Set(ByVal Value As String)
      Me.EnsureFormIsReady()
      ' An empty caption falls back to the translated @STATUS text instead of a blank title bar.
      If Value = "" Then
        Me._Form.Text = oAgora.Translate("@STATUS")
      Else
        Me._Form.Text = Value
      End If
    End Set
  End Property


  '	FUNCTION:			Form.Message
  '	
  '	Description:		Message to be presented on the form
  '
  '	Modification history:
  '
  '	Date			Reason
  '	07.10.20		Created
  '
  Property Message() As String
    Get
      Me.EnsureFormIsReady()
      Message = Me._Form.lblMessage.Text
    End Get
    Set(ByVal Value As String)
      Me.EnsureFormIsReady()
      ' Setting a message is what shows the form; reading it or setting Caption or Icon never
      ' does.
      Me._Form.lblMessage.Text = Value
      'We show the form here because this is when the need for it becomes apparent.
      If Me._Form.Visible = False Then Me._Form.Show()

      'Refresh the form so the message can be seen instantly.
      Me._Form.Refresh()
    End Set
  End Property

  Property Icon() As System.Drawing.Icon
    Get
      Me.EnsureFormIsReady()
      Return Me._Form.Icon
    End Get
    Set(ByVal Value As System.Drawing.Icon)
      Me.EnsureFormIsReady()
      Me._Form.Icon = Value
    End Set
  End Property


  ''' <summary>
  ''' Does nothing if the form was never created or is already closed.
  ''' </summary>
  Sub Close()

    If Me._Form Is Nothing Then
      Exit Sub
    Else

      'Save the form dimenstions if the window is indeed visible to the user.
      If Me._Form.Visible Then
        ' Only a visible form is saved, so a hidden one never overwrites the stored placement.
        oNeedle.WindowMetrics.SaveFromStatusForm(_Form, "VisionConsole", "wmStatusForm")
      End If

      Me._Form.IsCloseAllowed = True
      Me._Form.Close()
      ' Clearing the reference makes the next member access create a new form.
      Me._Form = Nothing

    End If

  End Sub

  ''' <summary>
  ''' Creates the form at once but does not show it until a message is set.
  ''' </summary>
  Sub New()
    Me.EnsureFormIsReady()
  End Sub

End Class
