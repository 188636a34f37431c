Namespace Sample1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class wnSample6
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

    Friend WithEvents cmConvertQueryToNeutral As System.Windows.Forms.Button
    Friend WithEvents cmConvertQueryToGerman As System.Windows.Forms.Button
    Friend WithEvents CmLanguageSetGerman As System.Windows.Forms.Button
    Friend WithEvents cmLanguageSetEnglish As System.Windows.Forms.Button
    Friend WithEvents lbLanguage As System.Windows.Forms.Label
    Friend WithEvents lvFilters As System.Windows.Forms.ListView
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmConvertQueryToNeutral = New System.Windows.Forms.Button
        Me.cmConvertQueryToGerman = New System.Windows.Forms.Button
        Me.CmLanguageSetGerman = New System.Windows.Forms.Button
        Me.cmLanguageSetEnglish = New System.Windows.Forms.Button
        Me.lbLanguage = New System.Windows.Forms.Label
        Me.lvFilters = New System.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'cmConvertQueryToNeutral
        '
        Me.cmConvertQueryToNeutral.Location = New System.Drawing.Point(16, 16)
        Me.cmConvertQueryToNeutral.Name = "cmConvertQueryToNeutral"
        Me.cmConvertQueryToNeutral.Size = New System.Drawing.Size(248, 32)
        Me.cmConvertQueryToNeutral.TabIndex = 0
        Me.cmConvertQueryToNeutral.Text = "Convert German Query To Neutral"
        '
        'cmConvertQueryToGerman
        '
        Me.cmConvertQueryToGerman.Location = New System.Drawing.Point(16, 56)
        Me.cmConvertQueryToGerman.Name = "cmConvertQueryToGerman"
        Me.cmConvertQueryToGerman.Size = New System.Drawing.Size(248, 32)
        Me.cmConvertQueryToGerman.TabIndex = 1
        Me.cmConvertQueryToGerman.Text = "Convert Neutral Query To German"
        '
        'CmLanguageSetGerman
        '
        Me.CmLanguageSetGerman.Location = New System.Drawing.Point(280, 16)
        Me.CmLanguageSetGerman.Name = "CmLanguageSetGerman"
        Me.CmLanguageSetGerman.Size = New System.Drawing.Size(248, 32)
        Me.CmLanguageSetGerman.TabIndex = 2
        Me.CmLanguageSetGerman.Text = "Set Language German"
        '
        'cmLanguageSetEnglish
        '
        Me.cmLanguageSetEnglish.Location = New System.Drawing.Point(280, 56)
        Me.cmLanguageSetEnglish.Name = "cmLanguageSetEnglish"
        Me.cmLanguageSetEnglish.Size = New System.Drawing.Size(248, 32)
        Me.cmLanguageSetEnglish.TabIndex = 3
        Me.cmLanguageSetEnglish.Text = "Set Language English"
        '
        'lbLanguage
        '
        Me.lbLanguage.Location = New System.Drawing.Point(280, 96)
        Me.lbLanguage.Name = "lbLanguage"
        Me.lbLanguage.Size = New System.Drawing.Size(248, 16)
        Me.lbLanguage.TabIndex = 4
        '
        'lvFilters
        '
        Me.lvFilters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvFilters.Columns.Add("Filter", 200, System.Windows.Forms.HorizontalAlignment.Left)
        Me.lvFilters.Columns.Add("Value", 200, System.Windows.Forms.HorizontalAlignment.Left)
        Me.lvFilters.Location = New System.Drawing.Point(16, 120)
        Me.lvFilters.Name = "lvFilters"
        Me.lvFilters.Size = New System.Drawing.Size(512, 232)
        Me.lvFilters.TabIndex = 5
        Me.lvFilters.View = System.Windows.Forms.View.Details
        '
        'wnSample6
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(544, 368)
        Me.Controls.Add(Me.lvFilters)
        Me.Controls.Add(Me.lbLanguage)
        Me.Controls.Add(Me.cmLanguageSetEnglish)
        Me.Controls.Add(Me.CmLanguageSetGerman)
        Me.Controls.Add(Me.cmConvertQueryToGerman)
        Me.Controls.Add(Me.cmConvertQueryToNeutral)
        Me.Name = "wnSample6"
        Me.Text = "Sample 6 / Languages and Localisation"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
