''' <summary>
''' The splitters resize Panel1 and Panel2. Panel3 fills the remaining width.
''' </summary>
Public Class ucPanelRepeaterThreeColumn
  Inherits System.Windows.Forms.UserControl

  Public Sub New()
    MyBase.New()

    'pure Design
    'Diese Methode ist für den Windows Form-Designer erforderlich.
    'Das Design-Tool für Windows Form erfordert diesen Aufruf.
    InitializeComponent()

    'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
  End Sub

End Class
