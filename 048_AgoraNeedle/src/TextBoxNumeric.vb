Option Strict On

''' <summary>
''' A text box for whole numbers from 0 to MaximumValue: keys other than digits and editing keys
''' are refused, and a typed value above the maximum is brought down to it.
''' </summary>
Public Class TextBoxNumeric
    Inherits TextBox

    Public Property MaximumValue As Integer = Integer.MaxValue

    ''' <summary>
    ''' The number typed (0 when the box is empty).
    ''' </summary>
    Public Property IntegerValue As Integer
        Get
            Dim Value As Integer
            Integer.TryParse(Me.Text, Value)
            Return Value
        End Get
        Set(ByVal Value As Integer)
            Me.Text = Value.ToString
        End Set
    End Property

    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then e.Handled = True
        MyBase.OnKeyPress(e)
    End Sub

    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        Dim Value As Long
        If Long.TryParse(Me.Text, Value) AndAlso Value > MaximumValue Then
            Me.Text = MaximumValue.ToString
            Me.SelectionStart = Me.Text.Length
            Exit Sub
        End If
        MyBase.OnTextChanged(e)
    End Sub

End Class
