''' <summary>
''' The list prompt of InputComboBox: a prompt, a drop-down of ComboBoxItems, OK, Cancel and Help.
''' Result is the Tag (the index in the caller's list) of the chosen item, -1 when none is chosen.
''' </summary>
Public Class frmInputCombo
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblPrompt As Label
    Friend WithEvents cboItems As ComboBox
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents cmdHelp As Button

    ''' <summary>
    ''' Set it before the form loads. Load reads it once to show or hide Help, and an empty key
    ''' keeps Help hidden.
    ''' </summary>
    Public HelpKey As String = ""
    Private _IsOkClicked As Boolean

    Public ReadOnly Property IsOkClicked() As Boolean
        Get
            Return _IsOkClicked
        End Get
    End Property

    Public ReadOnly Property Result() As Integer
        Get
            ' SelectedItem is Nothing when no entry is chosen, and an entry that is not a
            ' ComboBoxItem fails TryCast. Either way Result is -1, which no list index can equal.
            Dim Item As ComboBoxItem = TryCast(cboItems.SelectedItem, ComboBoxItem)
            If Item Is Nothing Then Return -1
            ' CInt needs the Tag to hold a number. With items tagged 0, 1 and 2, picking the third
            ' gives 2.
            Return CInt(Item.Tag)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblPrompt = New Label
        Me.cboItems = New ComboBox
        Me.cmdOK = New Button
        Me.cmdCancel = New Button
        Me.cmdHelp = New Button
        Me.SuspendLayout()
        Me.lblPrompt.Location = New Point(12, 9)
        Me.lblPrompt.Size = New Size(360, 32)
        Me.lblPrompt.Name = "lblPrompt"
        Me.cboItems.Location = New Point(12, 46)
        Me.cboItems.Size = New Size(360, 21)
        Me.cboItems.Name = "cboItems"
        Me.cboItems.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        Me.cmdHelp.Location = New Point(12, 76)
        Me.cmdHelp.Size = New Size(75, 23)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Text = "@HELP"
        Me.cmdHelp.Anchor = AnchorStyles.Left Or AnchorStyles.Bottom
        Me.cmdOK.Location = New Point(216, 76)
        Me.cmdOK.Size = New Size(75, 23)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Text = "@OK"
        Me.cmdOK.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
        Me.cmdCancel.Location = New Point(297, 76)
        Me.cmdCancel.Size = New Size(75, 23)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Text = "@CANCEL"
        Me.cmdCancel.Anchor = AnchorStyles.Right Or AnchorStyles.Bottom
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New Size(384, 108)
        Me.Controls.AddRange(New Control() {Me.lblPrompt, Me.cboItems, Me.cmdHelp, Me.cmdOK, Me.cmdCancel})
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "frmInputCombo"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Help shows only where the caller gave a help key.
    ''' </summary>
    Private Sub frmInputCombo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        NeedleMain.oAgora.FormTranslate(Me)
        cmdHelp.Visible = (HelpKey <> "")
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        _IsOkClicked = True
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        _IsOkClicked = False
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdHelp.Click
        NeedleMain.oAgora.HelpDisplay(HelpKey)
    End Sub

    Private Sub frmInputCombo_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Runs for OK, Cancel and the close box. Its key is separate from the text prompt's, so
        ' each dialog keeps its own size.
        NeedleMain.WindowMetrics.SaveFromForm(Me, NeedleMain.ProjectClientGroup, "wmInputComboBox")
    End Sub

End Class
