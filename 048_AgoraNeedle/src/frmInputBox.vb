''' <summary>
''' The text prompt of InputMessageBox: a prompt of up to two lines, one text box, OK and Cancel.
''' IsOkClicked tells the two apart once the dialog is closed.
''' </summary>
Public Class frmInputBox
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblPrompt As Label
    Friend WithEvents txtInput As TextBox
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    ''' <summary>
    ''' False until OK is clicked. Escape (the CancelButton) and the window's close box both leave
    ''' it False, so a caller reads them as cancel.
    ''' </summary>
    Private _IsOkClicked As Boolean

    Public ReadOnly Property IsOkClicked() As Boolean
        Get
            Return _IsOkClicked
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.lblPrompt = New Label
        Me.txtInput = New TextBox
        Me.cmdOK = New Button
        Me.cmdCancel = New Button
        Me.SuspendLayout()
        Me.lblPrompt.Location = New Point(12, 9)
        Me.lblPrompt.Size = New Size(360, 32)
        Me.lblPrompt.Name = "lblPrompt"
        Me.txtInput.Location = New Point(12, 46)
        Me.txtInput.Size = New Size(360, 20)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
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
        Me.Controls.AddRange(New Control() {Me.lblPrompt, Me.txtInput, Me.cmdOK, Me.cmdCancel})
        Me.FormBorderStyle = FormBorderStyle.Sizable
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Name = "frmInputBox"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub frmInputBox_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Runs at Load, so the "@" captions set in InitializeComponent go to FormTranslate before
        ' the dialog is first drawn.
        NeedleMain.oAgora.FormTranslate(Me)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        _IsOkClicked = True
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        _IsOkClicked = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The size and place are kept under the key InputMessageBox loads them from.
    ''' </summary>
    Private Sub frmInputBox_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Both buttons end in Close, so the size and place are stored on OK and on cancel alike.
        NeedleMain.WindowMetrics.SaveFromForm(Me, NeedleMain.ProjectClientGroup, "wmInputBox")
    End Sub

End Class
