' Shows a modal message dialog with an optional icon, a wrapped message and any number of
' caller-supplied buttons, and returns the zero-based index of the button that closed it. The
' constructor stores the settings and then calls Synchronise once, which lays out the icon, label,
' button row and form size in pixels. A button click records that button's index in _result and
' closes the form. FormClosing blocks any other close when there is no cancel index, and
' FormClosed falls back to the cancel index. Show wraps ShowDialog so the caller gets that index
' back.
Imports System.Text
Imports Agora.Common.UI.Base

Public Class MessageBoxForm

#Region "Fields"
    ''' <summary>
    ''' These captions are already translated by the constructor, and their order sets each button's
    ''' index, which is stored in its Tag.
    ''' </summary>
    Private _buttonText As List(Of String)
    ''' <summary>
    ''' A value of -1 means there is no cancel button: Esc then clicks nothing, and closing the form
    ''' without clicking a button is blocked.
    ''' </summary>
    Private _cancelIndex As Integer
    Private _messageText As String
    Private _caption As String
    Private _icon As Icon
    Private _defaultIndex As Integer
    Private _result As Integer
    Private _buttonSize As Size
    ''' <summary>
    ''' This is True only after a button click, which lets the closing handlers tell a click apart
    ''' from any other kind of close.
    ''' </summary>
    Private _isResult As Boolean
    Private _defaultButton As Button
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The button captions are translated here (language keys such as "@OK&amp;"), because
    ''' Synchronise adds the buttons after it has translated the form.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal caption As String, ByVal choices As List(Of String), ByVal icon As Icon, ByVal defaultIndex As Integer, ByVal cancelIndex As Integer)
        InitializeComponent()
        ' Every field must be set before Synchronise runs at the end of the constructor, because
        ' it reads all of them to build the layout.
        _messageText = text
        _caption = caption
        _buttonText = New List(Of String)
        For Each choice As String In choices
            _buttonText.Add(CommonUIBase.Translate(choice))
        Next
        _icon = icon
        _defaultIndex = defaultIndex
        _cancelIndex = cancelIndex
        _buttonSize = New Size(75, 23)
        AddHandler Me.FormClosing, AddressOf MessageBoxEx_FormClosing
        AddHandler Me.FormClosed, AddressOf MessageBoxEx_FormClosed
        AddHandler Me.Shown, AddressOf MessageBoxEx_Shown
        Synchronise()
    End Sub
#End Region

#Region "Methods"
    Private Sub Synchronise()
        'Translate form
        CommonUIBase.TranslateForm(Me)

        'The button being added
        Dim button As Button = Nothing

        'Icon
        If _icon Is Nothing Then
            picIcon.Visible = False
        Else
            picIcon.Location = New Point(12, 12)
            picIcon.Size = New Size(32, 32)
            picIcon.Visible = True
            picIcon.Image = _icon.ToBitmap
        End If

        'Set the message text
        lblMessage.Text = _messageText

        'Set the message location and size
        If _icon Is Nothing Then
            lblMessage.Location = New Point(13, 12)
            lblMessage.AutoSize = True
            ' A label wider than 959 pixels is switched to a fixed size and given the height it
            ' needs to wrap at that width. With an icon the limit drops to 932 to leave room for
            ' the icon.
            If lblMessage.Width > 959 Then
                lblMessage.AutoSize = False
                lblMessage.Size = lblMessage.GetPreferredSize(New Size(959, 0))
            End If
        Else
            lblMessage.Location = New Point(58, 12)
            lblMessage.AutoSize = True
            If lblMessage.Width > 932 Then
                lblMessage.AutoSize = False
                lblMessage.Size = lblMessage.GetPreferredSize(New Size(932, 0))
            End If
            If lblMessage.Height < picIcon.Height Then
                ' A short label is centred on the icon. For example, a 13-pixel label beside the
                ' 32-pixel icon gets Top = 12 + (19 \ 2) = 21.
                lblMessage.Top = picIcon.Top + ((picIcon.Height - lblMessage.Height) \ 2)
            End If
        End If

        'Position flpButtons
        flpButtons.Width = _buttonText.Count * (_buttonSize.Width + 30)
        flpButtons.Height = _buttonSize.Height + 3
        ' The panel was first made 105 pixels wide per button so that every button fits on one row
        ' while it lays them out. Each button's Tag holds its index, which ButtonClick reads.
        For i As Integer = 0 To _buttonText.Count - 1
            button = New Button
            button.Text = _buttonText(i)
            button.Size = _buttonSize
            button.Tag = i
            AddHandler button.Click, AddressOf ButtonClick
            AddHandler button.KeyDown, AddressOf ButtonKeyDown
            flpButtons.Controls.Add(button)

            'Check whether this is the cancel button
            If i = _cancelIndex Then
                'Set the cancel button
                Me.CancelButton = button
            End If

            'Check whether this is the default button
            If i = _defaultIndex Then
                'Set the default button
                _defaultButton = button
            End If
        Next
        If _icon Is Nothing Then
            flpButtons.Top = lblMessage.Top + lblMessage.Height + 5
        Else
            flpButtons.Top = lblMessage.Top + lblMessage.Height + 13
        End If
        ' After the buttons are laid out, the panel is shrunk so it ends 3 pixels past the right
        ' edge of the last button.
        flpButtons.Width = button.Left + button.Width + 3
        flpButtons.Height = _buttonSize.Height + 3

        'Set the form title
        Me.Text = _caption

        'Size the form's width
        Dim width As Integer
        If _icon Is Nothing Then
            width = lblMessage.Width
        Else
            width = picIcon.Width + lblMessage.Width + 15
        End If
        ' The form fits whichever is wider, the message block or the button row. For example, an
        ' icon with a 400-pixel label gives 32 + 400 + 15 = 447, so a narrower button row makes
        ' the form 473 pixels wide.
        If width > flpButtons.Width Then
            Me.Width = width + 26
        Else
            Me.Width = flpButtons.Width + 23
        End If

        'Size the form's height
        Me.Height = flpButtons.Top + flpButtons.Height + 44

        'Center flpButtons
        flpButtons.Left = (Me.Width - flpButtons.Width) \ 2
    End Sub

    Private Sub ButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Tag holds the Integer index that was given to the button when it was built.
        _result = CInt(CType(sender, Button).Tag)
        _isResult = True
        Me.Close()
    End Sub

    Private Sub ButtonKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        ' The buttons hold the focus, so the copy shortcut is caught on their KeyDown events.
        FormEventKeyDown(e)
    End Sub

    ''' <summary>
    ''' This shadows Form.Show. It blocks until the dialog closes and returns the clicked button's
    ''' index, or the cancel index if the dialog was closed another way.
    ''' </summary>
    Public Function Show() As Integer
        ShowDialog()
        Return _result
    End Function

    Private Sub MessageBoxEx_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        'If no button was clicked and there is no cancel button then ensure that it does not get closed
        If Not _isResult AndAlso _cancelIndex = -1 Then
            e.Cancel = True
            Return
        End If
    End Sub

    Private Sub MessageBoxEx_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        'If no result then set to the cancel result (if a cancel result is present)
        If Not _isResult Then
            ' Any close that was not a button click reports the cancel index.
            _result = _cancelIndex
            _isResult = False
        End If
    End Sub

    Private Sub FormEventKeyDown(ByVal e As KeyEventArgs)
        ' Only Ctrl+C or Ctrl+X, with neither Shift nor Alt held, copies the dialog. The caption,
        ' message and button captions go to the clipboard as plain text between dashed rule lines.
        If (Not e.Shift And Not e.Alt And e.Control) Then
            If e.KeyCode = Keys.C Or e.KeyCode = Keys.X Then
                Dim text As New StringBuilder
                text.Append("---------------------------" & vbCrLf)
                text.Append(_caption & vbCrLf)
                text.Append("---------------------------" & vbCrLf)
                text.Append(_messageText & vbCrLf)
                text.Append("---------------------------" & vbCrLf)
                For i As Integer = 0 To _buttonText.Count - 1
                    text.Append(_buttonText(i) & "   ")
                Next
                text.Append(vbCrLf)
                text.Append("---------------------------")
                Clipboard.Clear()
                Clipboard.SetText(text.ToString)
            End If
        End If
    End Sub

    Private Sub MessageBoxEx_Shown(ByVal sender As Object, ByVal e As System.EventArgs)
        'Set the default button
        If _defaultButton IsNot Nothing Then
            ' Focus is set here rather than in Synchronise because a control can take focus only
            ' once its form is visible.
            _defaultButton.Focus()
        End If

        'Give this form temporary focus
        Me.TopMost = True
        Me.TopMost = False
    End Sub

#End Region

End Class
