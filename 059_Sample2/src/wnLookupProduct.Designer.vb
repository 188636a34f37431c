Namespace Sample2
Partial Public Class wnLookupProduct
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lvProducts As System.Windows.Forms.ListView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cmOK As System.Windows.Forms.Button
    Friend WithEvents cmCancel As System.Windows.Forms.Button
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.lvProducts = New System.Windows.Forms.ListView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmOK = New System.Windows.Forms.Button
        Me.cmCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvProducts
        '
        Me.lvProducts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvProducts.Location = New System.Drawing.Point(8, 8)
        Me.lvProducts.Name = "lvProducts"
        Me.lvProducts.Size = New System.Drawing.Size(368, 176)
        Me.lvProducts.TabIndex = 4
        Me.lvProducts.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmOK
        '
        Me.cmOK.Location = New System.Drawing.Point(256, 192)
        Me.cmOK.Name = "cmOK"
        Me.cmOK.Size = New System.Drawing.Size(120, 24)
        Me.cmOK.TabIndex = 5
        Me.cmOK.Text = "&OK"
        '
        'cmCancel
        '
        Me.cmCancel.Location = New System.Drawing.Point(128, 192)
        Me.cmCancel.Name = "cmCancel"
        Me.cmCancel.Size = New System.Drawing.Size(112, 24)
        Me.cmCancel.TabIndex = 6
        Me.cmCancel.Text = "&Cancel"
        '
        'wnLookupProduct
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(392, 230)
        Me.Controls.Add(Me.cmCancel)
        Me.Controls.Add(Me.cmOK)
        Me.Controls.Add(Me.lvProducts)
        Me.Name = "wnLookupProduct"
        Me.Text = "Lookup Product"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
