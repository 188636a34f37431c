' Prompts for the value of one filter before it is applied, showing the filter's style and
' operator and editing the value in a date picker or a text box, depending on the style's data
' type. The TextChanged and ValueChanged handlers copy each edit straight into EditItem.Value, so
' Result always returns the current value. OK runs the Boolean check and then the shared form
' validation. Only if both pass does it set IsOkClicked, save the window metrics and close. Cancel
' just closes with IsOkClicked still False, but edits already made remain in EditItem.Value.
Option Strict On

Imports Agora

Public Class FilterPrompt
    ''' <summary>
    ''' Asks for the value of the filter Item (a prompted filter) before the filter is applied.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer, ByVal Item As FilterExpressionFilter)
        InitializeComponent()
        _ConnectionIndex = ConnectionIndex
        EditItem = Item
    End Sub

    Private EditItem As FilterExpressionFilter
    Private _ConnectionIndex As Integer
    Private _IsOkClicked As Boolean
    Private _WindowMetrics As Agora.Needle.WindowMetricDetail
    Private ErrorProvider As System.Windows.Forms.ErrorProvider

    Private Sub SynchroniseFormFromEditItem()
        lblFilterStyle.Text = EditItem.Style.DisplayText(Connection)
        lblFilterOperator.Text = EditItem.Operator.DisplayText()
        SynchroniseValueFromEditItem()
    End Sub

    Private Sub SynchroniseValueFromEditItem()

        Dim dft As FilterExpressionFilterStyleDataType = EditItem.Style.DataType
        If dft = FilterExpressionFilterStyleDataType.DateTime Then
            dtpFilterValue.Visible = True
            txtFilterValue.Visible = False
            dtpFilterValue.Value = CDate(EditItem.Value)

        Else
            ' When leaving date mode, the value is first overwritten with the text box's text. The
            ' text box is then refilled from that value.
            If dtpFilterValue.Visible Then
                EditItem.Value = txtFilterValue.Text
            End If
            dtpFilterValue.Visible = False
            txtFilterValue.Visible = True
            txtFilterValue.Text = CStr(EditItem.Value)
        End If
    End Sub

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' The connection is looked up again by the constructor's index on every access.
            Return ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Public ReadOnly Property IsOkClicked() As Boolean
        Get
            Return _IsOkClicked
        End Get
    End Property

    Public ReadOnly Property Result() As Object
        Get
            Return EditItem.Value
        End Get
    End Property

    ''' <summary>
    ''' Checks that the value converts to the style's type and discards the converted result. For
    ''' DateTime, a value that fails to convert is replaced by Connection.GetDateTime(). Any other
    ''' failure is caught by the outer Try and clears the text box, which sets the value to ""
    ''' through TextChanged.
    ''' </summary>
    Private Sub EnsureFilterValueIsValid()
        Try
            Select Case EditItem.Style.DataType
                Case FilterExpressionFilterStyleDataType.Boolean
                    Dim boo As Boolean = CBool(EditItem.Value)
                Case FilterExpressionFilterStyleDataType.DateTime
                    Dim tmpDt As Date
                    Try
                        tmpDt = CDate(EditItem.Value)
                    Catch ex As Exception
                        EditItem.Value = Connection.GetDateTime()
                    End Try

                Case Else
                    Dim str As String = CStr(EditItem.Value)

            End Select
        Catch ex As Exception
            txtFilterValue.Text = ""
        End Try
    End Sub

    Private Sub txtFilterValue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFilterValue.Validating
        ValidateFilterValue()
    End Sub

    Private Sub ValidateForm()
        ValidateFilterValue()
    End Sub

    ''' <summary>
    ''' Only Boolean styles are checked. CBool accepts "True"/"False" or numbers, so "1" passes and
    ''' "yes" sets the translated error. In every other case the error is cleared.
    ''' </summary>
    Private Sub ValidateFilterValue()
        If EditItem.Style.DataType = FilterExpressionFilterStyleDataType.Boolean Then
            Try
                Dim boo As Boolean = CBool(txtFilterValue.Text)
            Catch
                ErrorProvider.SetError(Me.txtFilterValue, Agora.SYTAREL.SytarelMain.oAgora.Translate("@INVALID_GEN", "@VALUE", txtFilterValue.Text))
                Return
            End Try
        End If
        ErrorProvider.SetError(txtFilterValue, "")
    End Sub

    Private Sub InitialiseErrorProvider()
        With ErrorProvider
            .BlinkStyle = Windows.Forms.ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(Me.txtFilterValue, ErrorIconAlignment.MiddleRight)
            ' The negative padding draws the icon inside the text box's right edge.
            .SetIconPadding(Me.txtFilterValue, -18)
        End With
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ValidateForm()

        ' If this returns False, the dialog stays open and IsOkClicked stays False.
        If Not _
        SytarelMain.oNeedle.FormValidation.ValidateFormForContinue( _
        Me.Controls, Me.ErrorProvider, SytarelMain.ProjectDisplayName, False, True) Then Exit Sub
        _IsOkClicked = True

        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        Close()
    End Sub

    Private Sub FilterPrompt_Resize(ByVal sender As Object, ByVal e As System.EventArgs)
        If WindowState <> FormWindowState.Normal Then Exit Sub
        ' While the window is in normal state, the height stays pinned to MinimumSize.Height, so
        ' only the width can change.
        If Height <> MinimumSize.Height Then Me.Height = MinimumSize.Height
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub txtFilterValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFilterValue.TextChanged
        ' Text edits make the value a String.
        EditItem.Value = txtFilterValue.Text
    End Sub

    Private Sub dtpFilterValue_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpFilterValue.ValueChanged
        ' Picker edits make the value a Date.
        EditItem.Value = dtpFilterValue.Value
    End Sub
End Class
