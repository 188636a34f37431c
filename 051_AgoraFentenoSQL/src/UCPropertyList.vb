''' <summary>
''' Property pane of the query tool: shows the properties of the node selected in the
''' product/table/field tree (clsCommon.Display*PropertiesOnPropertyGridNEW).
''' </summary>
Public Class UCPropertyList
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents pgProperties As System.Windows.Forms.PropertyGrid

    Public Sub New()
        MyBase.New()
        Me.pgProperties = New System.Windows.Forms.PropertyGrid
        Me.pgProperties.Dock = DockStyle.Fill
        Me.pgProperties.ToolbarVisible = False
        Me.Controls.Add(Me.pgProperties)
    End Sub
End Class
