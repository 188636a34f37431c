''' <summary>
''' Builds a two-column panel with one row per worksheet and lets the user choose which worksheets
''' to transfer and which budget setup file each should use. Panel1 holds a header label followed by
''' a checkbox and a read-only sheet-name textbox for each row, so row Index's checkbox is control
''' Index*2+1. Panel2 holds a header label followed by one combo per row, so row Index's combo is
''' control Index+1. GetData, ValidateForm and ValidateCombo all rely on these positions, so the
''' controls must be added in this order. Each checkbox and combo stores its row index in Tag, and
''' its event handlers use that index to recheck the row.
''' </summary>
Public Class LookupHandlerWorksheet
  Private _frm As Needle.LookupPanel
  Private _Panel As New Needle.ucPanelRepeaterTwoColumn
  Private _WorksheetsForTransfer As List(Of VbmBudgetWorksheet)
  Private _WorksheetsAll As List(Of VbmBudgetWorksheet)
  Private _ConnectionIndex As Integer
  Private _ErrorProvider As New ErrorProvider

  Public Sub New(ByVal frm As Needle.LookupPanel, ByVal ConnectionIndex As Integer, ByVal WorksheetsForTransfer As List(Of VbmBudgetWorksheet), ByVal WorksheetsAll As List(Of VbmBudgetWorksheet), ByVal DefaultTransferName As String)
    _frm = frm
    _ConnectionIndex = ConnectionIndex
    _WorksheetsForTransfer = WorksheetsForTransfer
    _WorksheetsAll = WorksheetsAll
    ' Each row takes about 21 pixels, and 20 more are added for the header.
    _Panel.Height = 21 * WorksheetsAll.Count + 20
    _frm.ErrorProvider1.BlinkStyle = ErrorBlinkStyle.NeverBlink

    AddHeader()
    ' The header must be added first, and each row must add its checkbox before its textbox, to
    ' keep the control indexes described above.
    For Index As Integer = 0 To WorksheetsAll.Count - 1
      AddColumn1(Index)
      AddColumn2(Index, DefaultTransferName)
    Next

  End Sub

#Region "Properties"
  Private ReadOnly Property Connection() As TreeItemConnection
    Get
      Return SytarelMain.ConnectionData(_ConnectionIndex)
    End Get
  End Property

  Public ReadOnly Property Panel() As UserControl
    Get
      Return _Panel
    End Get
  End Property
#End Region

#Region "Form Management"

  Private Sub AddHeader()
    Dim lblSheetName As New Label
    Dim lblTransferName As New Label
    Dim fnt As New Font(lblSheetName.Font, FontStyle.Bold)

    lblSheetName.Top = 3
    lblSheetName.Left = 20
    lblSheetName.Width = _Panel.Panel1.Width - 20
    lblSheetName.Height = 17
    lblSheetName.Text = SytarelMain.oAgora.Translate("@XLBM_SHT_NAME")
    lblSheetName.Font = fnt
    lblSheetName.Anchor = AnchorStyles.Left Or AnchorStyles.Right
    _Panel.Panel1.Controls.Add(lblSheetName)

    lblTransferName.Top = 3
    lblTransferName.Left = 0
    lblTransferName.Width = _Panel.Panel2.Width
    lblTransferName.Height = 17
    lblTransferName.Text = SytarelMain.oAgora.Translate("@TRANSFER_NAME")
    lblTransferName.Font = fnt
    lblTransferName.Anchor = AnchorStyles.Left Or AnchorStyles.Right
    _Panel.Panel2.Controls.Add(lblTransferName)

  End Sub

  Private Sub AddColumn1(ByVal Index As Integer)
    Dim chkTransfer As New CheckBox
    Dim txtSheetName As New TextBox
    Dim Item As VbmBudgetWorksheet

    Item = _WorksheetsAll.Item(Index)

    ' Rows start 21 pixels down, below the header, and step by the control height plus one. With a
    ' height of 20, row 2 sits at 20*2+2+21 = 63.
    chkTransfer.Top = txtSheetName.Height * Index + Index + 21
    chkTransfer.Left = 2
    chkTransfer.Width = 20
    chkTransfer.Height = 20
    chkTransfer.Anchor = AnchorStyles.Left
    chkTransfer.CheckAlign = ContentAlignment.MiddleCenter

    ' A sheet starts checked when a worksheet of the same sheet name is in the transfer list. When
    ' that list is Nothing, every box starts unchecked.
    If _WorksheetsForTransfer Is Nothing = False Then chkTransfer.Checked = Not (Item.FindIndexBySheetName(_WorksheetsForTransfer, Item.SheetName) = -1)
    chkTransfer.Tag = Index
    _Panel.Panel1.Controls.Add(chkTransfer)

    AddHandler chkTransfer.Validating, AddressOf CheckBoxValidating
    AddHandler chkTransfer.Click, AddressOf CheckBoxClick

    txtSheetName.Top = txtSheetName.Height * Index + Index + 21
    txtSheetName.Left = chkTransfer.Width + 2
    txtSheetName.Width = _Panel.Panel1.Width - chkTransfer.Width - 2
    txtSheetName.Anchor = AnchorStyles.Left Or AnchorStyles.Right
    txtSheetName.Text = Item.SheetName
    txtSheetName.ReadOnly = True
    _Panel.Panel1.Controls.Add(txtSheetName)

  End Sub

  Private Sub AddColumn2(ByVal Index As Integer, ByVal DefaultTransferName As String)
    Dim cboTransferFile As New ComboBox
    Dim Item As VbmBudgetWorksheet
    Dim TempItem As VbmBudgetWorksheet
    Dim TransferName As String

    Item = _WorksheetsAll.Item(Index)

    cboTransferFile.Top = cboTransferFile.Height * Index + Index + 21
    cboTransferFile.Left = 0
    cboTransferFile.Width = _Panel.Panel2.Width
    cboTransferFile.Anchor = AnchorStyles.Left Or AnchorStyles.Right
    cboTransferFile.Tag = Index

    ' The transfer file comes from the transfer-list worksheet with the same code name. It falls
    ' back to DefaultTransferName when no such worksheet exists or when its file name is empty.
    TempItem = _WorksheetsAll.Item(0).FindItemByCodeName(_WorksheetsForTransfer, Item.CodeName)
    TransferName = ""
    If TempItem Is Nothing = False Then TransferName = TempItem.TransferFileName
    If TransferName = "" Then TransferName = DefaultTransferName

    SynchroniseCombo(cboTransferFile, TransferName)
    _Panel.Panel2.Controls.Add(cboTransferFile)

    _frm.ErrorProvider1.SetIconAlignment(cboTransferFile, ErrorIconAlignment.MiddleRight)
    ' Negative padding draws the error icon inside the combo's right edge rather than beyond the
    ' column.
    _frm.ErrorProvider1.SetIconPadding(cboTransferFile, -36)

    AddHandler cboTransferFile.Validating, AddressOf ComboValidating
    AddHandler cboTransferFile.SelectedIndexChanged, AddressOf ComboSelectedIndexChanged

  End Sub

  Private Sub SynchroniseCombo(ByVal cbo As ComboBox, ByVal Value As String)
    Dim Collection As List(Of VbmBudgetSetupFile)
    Dim Found As Boolean

    cbo.Items.Add("<" & SytarelMain.oAgora.Translate("@NONE") & ">")

    Collection = Connection.Database.TableHandlers.BudgetSetupFile.FindList
    For Index As Integer = 0 To Collection.Count - 1
      cbo.Items.Add(Collection.Item(Index).Name)
      ' If several files share the name, the last one found stays selected.
      If Collection.Item(Index).Name = Value Then
        cbo.SelectedIndex = Index + 1
        Found = True
      End If
    Next

    If Not Found Then cbo.SelectedIndex = 0
    ' The style is switched to a drop-down list only after filling, so the user can only pick one
    ' of the listed names.
    cbo.DropDownStyle = ComboBoxStyle.DropDownList

  End Sub

#End Region

  Public Function GetData() As List(Of VbmBudgetWorksheet)
    Dim Result As New List(Of VbmBudgetWorksheet)
    Dim WorkbookGuid As VbmBudgetWorksheet
    Dim Item As VbmBudgetWorksheet

    ' Every returned worksheet takes its WorkbookGuid from the first worksheet in the full list.
    WorkbookGuid = _WorksheetsAll.Item(0)

    For Index As Integer = 0 To _WorksheetsAll.Count - 1
      ' Only checked rows are returned. Each one is a clone, so the source worksheets are not
      ' changed, and its transfer file name is the combo's displayed text.
      If CType(_Panel.Panel1.Controls(Index * 2 + 1), CheckBox).Checked Then
        Item = New VbmBudgetWorksheet
        Item = CType(_WorksheetsAll(Index).Clone, VbmBudgetWorksheet)
        Item.WorkbookGuid = WorkbookGuid.WorkbookGuid
        Item.TransferFileName = CType(_Panel.Panel2.Controls(Index + 1), ComboBox).Text
        Result.Add(Item)
      End If
    Next

    Return Result

  End Function

  Public Function ValidateForm() As Boolean

    ' Every row is validated first so that each combo shows its current error state before the
    ' check below.
    For Index As Integer = 0 To _WorksheetsAll.Count - 1
      ValidateCombo(Index)
    Next

    For Index As Integer = 0 To _WorksheetsAll.Count - 1
      ' The first row that has an error shows the message and fails the form.
      If _frm.ErrorProvider1.GetError(CType(_Panel.Panel2.Controls(Index + 1), ComboBox)) <> "" Then
        SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@ERR_FORM_PROC"), _frm.Text, MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
        Return False
      End If
    Next

    Return True

  End Function


#Region "Validation"

  Private Sub ValidateCombo(ByVal Index As Integer)
    Dim cboTransferFile As ComboBox = CType(_Panel.Panel2.Controls(Index + 1), ComboBox)
    Dim chkTransfer As CheckBox = CType(_Panel.Panel1.Controls(Index * 2 + 1), CheckBox)

    If chkTransfer.Checked AndAlso cboTransferFile.SelectedIndex = 0 Then
      _frm.ErrorProvider1.SetError(cboTransferFile, SytarelMain.oAgora.Translate("@MANDATORY_GEN", "@TRANSFER_FILE", "<" & SytarelMain.oAgora.Translate("@NONE") & ">"))
      Return
    End If

    _frm.ErrorProvider1.SetError(cboTransferFile, "")

  End Sub

  Public Sub ComboValidating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
    ' The Tag holds the row index stored when the combo was built.
    ValidateCombo(CInt(CType(sender, ComboBox).Tag))

  End Sub

  Public Sub CheckBoxValidating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
    ValidateCombo(CInt(CType(sender, CheckBox).Tag))

  End Sub
#End Region

  Public Sub ComboSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    ValidateCombo(CInt(CType(sender, ComboBox).Tag))

  End Sub


  Public Sub CheckBoxClick(ByVal sender As Object, ByVal e As EventArgs)
    ' Click, Validating and SelectedIndexChanged all recheck the same row, so the error icon
    ' follows every change to the checkbox or the combo.
    ValidateCombo(CInt(CType(sender, CheckBox).Tag))

  End Sub


End Class
