''' <summary>
''' Property pane of the query tool: shows the properties of the node selected in the
''' product/table/field tree (clsCommon.Display*PropertiesOnPropertyGridNEW).
''' </summary>
Public Class UCPropertyList
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid

    Public Sub New()
        MyBase.New()
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.PropertyGrid1.Dock = DockStyle.Fill
        Me.PropertyGrid1.ToolbarVisible = False
        Me.Controls.Add(Me.PropertyGrid1)
    End Sub
End Class
