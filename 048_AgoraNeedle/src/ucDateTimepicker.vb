''' <summary>
''' Pairs a text box with a date picker so a date can be typed, picked or left blank. _Value holds
''' the date; Synchronise pushes it to both controls while _IsIgnoreEvents is set, so the controls'
''' own change handlers do not feed it back, and raises ValueChanged. When _Value equals NoDateValue
''' the text is cleared and the picker shows the current time. ShowTime decides whether the text and
''' Value include the time of day.
''' </summary>
Public Class ucDateTimePicker

    Public Event ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    Private _NoDateValue As Date
    Private _Value As Date
    Private _IsIgnoreEvents As Boolean
    Private _TextBoxPad As Integer

    ''' <summary>
    ''' Re-synchronises, so the text clears at once if the new sentinel equals the current value.
    ''' </summary>
    Public Property NoDateValue() As Date
        Get
            Return _NoDateValue
        End Get
        Set(ByVal Value As Date)
            _NoDateValue = Value
            Synchronise()
        End Set
    End Property

    Public Property Value() As Date
        Get
            If (_ShowTime) Then
                Return _Value
            Else
                ' Without ShowTime the time is dropped from the result, e.g. 14:30 on a day
                ' returns midnight, though _Value keeps it.
                Return New Date(_Value.Year, _Value.Month, _Value.Day, 0, 0, 0, 0)
            End If
        End Get
        Set(ByVal Value As Date)
            _Value = Value
            Synchronise()
        End Set
    End Property

    Public Property TextBoxPad() As Integer
        Get
            Return _TextBoxPad
        End Get
        Set(ByVal Value As Integer)
            _TextBoxPad = Value
            ' The text box ends pad units short of the picker: picker at 200 with pad 4 gives
            ' width 196.
            txtDate.Width = dtpDate.Left - _TextBoxPad
        End Set
    End Property

    Private Sub Synchronise()
        Try
            _IsIgnoreEvents = True
            If _Value = _NoDateValue Then
                txtDate.Text = ""
                dtpDate.Value = Now
            Else
                If _ShowTime Then
                    txtDate.Text = _Value.ToString
                Else
                    txtDate.Text = _Value.Date.ToShortDateString
                End If

                Try
                    ' A date outside the picker's allowed range throws; the picker then keeps its
                    ' old value while the text shows _Value.
                    dtpDate.Value = _Value
                Catch ex As Exception
                    'Silent
                End Try
            End If
            RaiseEvent ValueChanged(Me, New EventArgs)

        Finally
            _IsIgnoreEvents = False
        End Try
    End Sub

    Private Sub txtDate_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDate.LostFocus
        If _IsIgnoreEvents Then Exit Sub

        ' Empty text clears the date; text CDate cannot parse leaves _Value unchanged and
        ' Synchronise writes it back over the typed text.
        If txtDate.Text = "" Then
            _Value = _NoDateValue
        Else
            Try
                _Value = CDate(txtDate.Text)
            Catch ex As Exception
                'Silent
            End Try
        End If
        Synchronise()
    End Sub

    Private _ShowTime As Boolean

    Public Property ShowTime() As Boolean
        Get
            Return _ShowTime
        End Get
        Set(ByVal Value As Boolean)
            _ShowTime = Value
            Synchronise()
        End Set
    End Property

    Private Sub dtpDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpDate.ValueChanged
        ' Picker changes made by Synchronise itself are ignored here because the flag is set.
        If _IsIgnoreEvents Then Exit Sub

        _Value = dtpDate.Value
        Synchronise()
        RaiseEvent ValueChanged(Me, e)

    End Sub

    ''' <summary>
    ''' Only the text box colour is read and set.
    ''' </summary>
    Public Overrides Property ForeColor() As System.Drawing.Color
        Get
            Return Me.txtDate.ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.txtDate.ForeColor = Value
        End Set
    End Property
End Class
