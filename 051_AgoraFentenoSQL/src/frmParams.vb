''' <summary>
''' Parameter dialog of RunSql: one row per "@name" of the SQL (ParamList(i)(0)), whose entered
''' value is written back into ParamList(i)(1) on OK. The list is clsCommon's ParamCollection, so
''' values entered once are shown again on the next run.
''' </summary>
Public Class frmParams
    Inherits System.Windows.Forms.Form

    Private clsCommon As clsCommon
    ''' <summary>
    ''' Each inner array holds the parameter name at index 0 and its value at index 1. The
    ''' constructor keeps the caller's array reference, so values written on OK are visible to the
    ''' caller.
    ''' </summary>
    Private ParamList As String()()
    Friend WithEvents dgvParams As System.Windows.Forms.DataGridView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

    Public Sub New(ByVal ParamCollection As String()(), ByVal classobj As Object)
        MyBase.New()
        Me.ParamList = ParamCollection
        Me.clsCommon = CType(classobj, clsCommon)
        Me.dgvParams = New DataGridView
        Me.btnOK = New Button
        Me.btnCancel = New Button
        Me.dgvParams.SetBounds(12, 12, 400, 200)
        ' Users cannot add or delete rows, so row i always matches ParamList(i) when the values
        ' are copied back.
        Me.dgvParams.AllowUserToAddRows = False
        Me.dgvParams.AllowUserToDeleteRows = False
        Me.dgvParams.Columns.Add("Parameter", "Parameter")
        Me.dgvParams.Columns.Add("Value", "Value")
        ' Only the Value column can be edited, so the names stay as read from the list.
        Me.dgvParams.Columns(0).ReadOnly = True
        Me.dgvParams.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' An empty list has a UBound of -1, so this loop adds no rows.
        For i As Integer = 0 To UBound(ParamList)
            Me.dgvParams.Rows.Add(ParamList(i)(0), ParamList(i)(1))
        Next
        Me.btnOK.SetBounds(256, 220, 75, 23)
        Me.btnOK.Text = "OK"
        Me.btnCancel.SetBounds(337, 220, 75, 23)
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = DialogResult.Cancel
        ' With AcceptButton set, Enter in the grid runs the same copy-back as clicking OK.
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.Controls.AddRange(New Control() {Me.dgvParams, Me.btnOK, Me.btnCancel})
        Me.ClientSize = New Size(424, 255)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Parameters"
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' EndEdit commits the cell still being edited; without it, a value typed but not yet left
        ' would be lost.
        Me.dgvParams.EndEdit()
        For i As Integer = 0 To UBound(ParamList)
            ' An empty Value cell becomes "", so the list never holds Nothing after OK.
            ParamList(i)(1) = CStr(IIf(Me.dgvParams.Rows(i).Cells(1).Value Is Nothing, "", Me.dgvParams.Rows(i).Cells(1).Value))
        Next
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
