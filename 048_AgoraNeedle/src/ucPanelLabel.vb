Public Class ucPanelLabel: Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' The message is shown centered across the whole control.
  ''' </summary>
  Public Sub New(ByVal Message As String)
    MyBase.New()

    'pure Design
    'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
    InitializeComponent()

    'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    lblMessage.Text = Message
  End Sub

End Class
