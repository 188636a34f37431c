' Collects a search string and two match options for clsCommon and hands the search off to it. All
' state lives in the clsCommon instance: Load copies its option flags into the checkboxes, each
' checkbox change writes straight back, and a Find click stores the text before calling
' StartFindText. Disposing the form, including through Cancel, calls FindFormClose.
Partial Public Class frmFind
    Private clsCommon As clsCommon

    Public Sub New(ByVal classobj As Object)
        MyBase.New()
        ' CType throws InvalidCastException when classobj is some other type, so a wrong argument
        ' fails here instead of at first use.
        Me.clsCommon = CType(classobj, clsCommon)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        ' An empty box does nothing and the form stays open; the text is stored before
        ' StartFindText so the search reads the new value.
        If txtboxFind.Text <> "" Then
            clsCommon.pFindText = txtboxFind.Text
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.clsCommon.StartFindText()
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Dispose still raises Disposed, so FindFormClose runs on this path too.
        Me.Dispose()
    End Sub
    Private Sub frmFind_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me.clsCommon.FindFormClose()
    End Sub

    Private Sub frmFind_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        clsCommon.poAgora.Culture.TransWindowsForm(Me)
        ' Assigning Checked raises CheckedChanged when the value differs, which writes the same
        ' value back to clsCommon.
        Me.chkFindMatchCase.Checked = Me.clsCommon.pChkFindMatchCase
        Me.chkFindMatchWholeWord.Checked = Me.clsCommon.pChkFindMatchWholeWord
        Me.txtboxFind.Focus()
    End Sub


    Private Sub chkFindMatchCase_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFindMatchCase.CheckedChanged
        Me.clsCommon.pChkFindMatchCase = Me.chkFindMatchCase.Checked
    End Sub

    Private Sub chkFindMatchWholeWord_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFindMatchWholeWord.CheckedChanged
        Me.clsCommon.pChkFindMatchWholeWord = Me.chkFindMatchWholeWord.Checked
    End Sub
End Class ' CLASS frmFind
