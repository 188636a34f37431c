Partial Class ProductLookupForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProductLookupForm))
        Me.lvProducts = New System.Windows.Forms.ListView
        Me.ImgProducts = New System.Windows.Forms.ImageList(Me.components)
        Me.cmCancel = New System.Windows.Forms.Button
        Me.cmOK = New System.Windows.Forms.Button
        Me.cmHelp = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvProducts
        '
        Me.lvProducts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                                      Or System.Windows.Forms.AnchorStyles.Left) _
                                     Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvProducts.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvProducts.Location = New System.Drawing.Point(8, 8)
        Me.lvProducts.Name = "lvProducts"
        Me.lvProducts.Size = New System.Drawing.Size(428, 217)
        Me.lvProducts.TabIndex = 5
        Me.lvProducts.UseCompatibleStateImageBehavior = False
        Me.lvProducts.View = System.Windows.Forms.View.Details
        '
        'ImgProducts
        '
        Me.ImgProducts.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgProducts.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgProducts.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmCancel
        '
        Me.cmCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmCancel.Location = New System.Drawing.Point(329, 241)
        Me.cmCancel.Name = "cmCancel"
        Me.cmCancel.Size = New System.Drawing.Size(113, 24)
        Me.cmCancel.TabIndex = 8
        Me.cmCancel.Tag = "@CANCEL&"
        Me.cmCancel.Text = "&Cancel"
        '
        'cmOK
        '
        Me.cmOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmOK.Location = New System.Drawing.Point(210, 241)
        Me.cmOK.Name = "cmOK"
        Me.cmOK.Size = New System.Drawing.Size(113, 24)
        Me.cmOK.TabIndex = 7
        Me.cmOK.Tag = "@OK&"
        Me.cmOK.Text = "&OK"
        '
        'cmHelp
        '
        Me.cmHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmHelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmHelp.Location = New System.Drawing.Point(8, 241)
        Me.cmHelp.Name = "cmHelp"
        Me.cmHelp.Size = New System.Drawing.Size(113, 24)
        Me.cmHelp.TabIndex = 9
        Me.cmHelp.Tag = "@HELP&"
        Me.cmHelp.Text = "&Help"
        '
        'fmProductList
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(444, 271)
        Me.Controls.Add(Me.cmHelp)
        Me.Controls.Add(Me.cmCancel)
        Me.Controls.Add(Me.cmOK)
        Me.Controls.Add(Me.lvProducts)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "fmProductLookup"
        Me.Tag = "@PRODUCT"
        Me.Text = "Product"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvProducts As System.Windows.Forms.ListView
    Friend WithEvents ImgProducts As System.Windows.Forms.ImageList
    Friend WithEvents cmCancel As System.Windows.Forms.Button
    Friend WithEvents cmOK As System.Windows.Forms.Button
    Friend WithEvents cmHelp As System.Windows.Forms.Button
End Class
