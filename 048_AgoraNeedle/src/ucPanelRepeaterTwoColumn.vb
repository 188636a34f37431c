''' <summary>
''' The two-column form of ucPanelRepeaterThreeColumn: rows of controls added to Panel1 (left,
''' resized by the splitter) and Panel2 (the remaining width).
''' </summary>
Public Class ucPanelRepeaterTwoColumn
  Inherits System.Windows.Forms.UserControl

  Public WithEvents Panel1 As New System.Windows.Forms.Panel
  Public WithEvents Splitter1 As New System.Windows.Forms.Splitter
  Public WithEvents Panel2 As New System.Windows.Forms.Panel

  Public Sub New()
    MyBase.New()
    SuspendLayout()
    Panel1.BackColor = System.Drawing.SystemColors.Control
    Panel1.Dock = DockStyle.Left
    Panel1.Size = New Size(120, 16)
    Splitter1.Size = New Size(3, 16)
    Splitter1.TabStop = False
    Panel2.BackColor = System.Drawing.SystemColors.Control
    Panel2.Dock = DockStyle.Fill
    Controls.Add(Panel2)
    Controls.Add(Splitter1)
    Controls.Add(Panel1)
    Size = New Size(376, 16)
    ResumeLayout(False)
  End Sub

End Class
