Option Strict On

Public Class FormValidation

    ''' <summary>
    ''' Flags t when its text is exactly empty, so text made only of spaces passes. A successful
    ''' check leaves any earlier error on t in place. Run ClearErrors before a new round of checks,
    ''' or IsErrorsExist will still report the old message.
    ''' </summary>
    Public Function ValidateMandatory( _
            ByVal t As TextBox, _
            ByVal FieldName As String, _
            ByVal ErrorProvider As ErrorProvider) As Boolean

        If t.Text = "" Then
            ErrorProvider.SetError(t, NeedleMain.oAgora.Translate( _
                "@MANDATORY_FLD", FieldName))
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Walks the control tree depth-first and stops at the first control with a non-empty error
    ''' text. It returns False only after every control and every nested child has been visited.
    ''' </summary>
    Public Function IsErrorsExist( _
            ByVal Controls As Control.ControlCollection, _
            ByVal ErrorProvider As ErrorProvider) _
            As Boolean

        ' A copy of the list: Mono's ErrorProvider adds its icon window to the parent on a control's
        ' first GetError.
        For Each c As Control In New ArrayList(Controls)

            If ErrorProvider.GetError(c) <> "" Then
                Return True
            End If

            ' A failure while reading or walking one control's children is swallowed, so one
            ' branch cannot abort the search. That branch then counts as having no errors.
            Try
                If c.Controls.Count <> 0 Then
                    If IsErrorsExist(c.Controls, ErrorProvider) Then
                        Return True
                    End If
                End If
            Catch ex As Exception
            End Try

        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns True when the form may close: either no control carries an error, or the user
    ''' answers Yes to closing anyway. An empty Caption is replaced by the translated default title.
    ''' </summary>
    Public Function ValidateFormForClose( _
            ByVal Controls As Control.ControlCollection, _
            ByVal ErrorProvider As ErrorProvider, _
            Optional ByVal Caption As String = "") As Boolean

        If Caption = "" Then
            Caption = NeedleMain.oAgora.Translate("@VISION")
        End If

        If IsErrorsExist(Controls, ErrorProvider) Then

            ' Button2 makes No the default answer, so pressing Enter keeps the form open.
            If System.Windows.Forms.MessageBox.Show( _
                    NeedleMain.oAgora.Translate("@ERR_FORM_CLS?"), _
                    Caption, _
                    MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Exclamation, _
                    MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                Return True

            Else

                Return False

            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns True when processing may go on, and True at once if no errors exist. With errors and
    ''' IsPromptToFix set, the user is asked to fix them, and Yes returns False so they stay on the
    ''' form. With no prompt and IsFixIsMandatory set, an error box is shown and False returned.
    ''' Otherwise the user decides whether to continue despite the errors.
    ''' </summary>
    Public Function ValidateFormForContinue( _
            ByVal Controls As Control.ControlCollection, _
            ByVal ErrorProvider As ErrorProvider, _
            Optional ByVal Caption As String = "", _
            Optional ByVal IsPromptToFix As Boolean = True, _
            Optional ByVal IsFixIsMandatory As Boolean = True) As Boolean

        If Caption = "" Then
            Caption = NeedleMain.oAgora.Translate("@VISION")
        End If

        If IsErrorsExist(Controls, ErrorProvider) Then

            If IsPromptToFix Then

                If System.Windows.Forms.MessageBox.Show( _
                    NeedleMain.oAgora.Translate("@ERR_FORM_FIX?"), _
                    Caption, _
                    MessageBoxButtons.YesNo, _
                    MessageBoxIcon.Question) = DialogResult.Yes Then

                    Return False

                Else

                    Return True

                End If

            Else
                If IsFixIsMandatory Then

                    System.Windows.Forms.MessageBox.Show( _
                        NeedleMain.oAgora.Translate("@ERR_FORM_PROC"), _
                        Caption, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)

                    Return False

                Else

                    If System.Windows.Forms.MessageBox.Show( _
                        NeedleMain.oAgora.Translate("@ERR_FORM_CNT?"), _
                        Caption, _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Question) = DialogResult.Yes Then

                        Return True

                    Else

                        Return False

                    End If

                End If

            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Sets an empty error on every control and recurses into child collections, so a following
    ''' IsErrorsExist starts from a clean state.
    ''' </summary>
    Public Sub ClearErrors( _
            ByVal Controls As Control.ControlCollection, _
            ByVal ErrorProvider As ErrorProvider)

        For Each c As Control In Controls
            Try
                ErrorProvider.SetError(c, "")
                If c.Controls.Count <> 0 Then
                    ClearErrors(c.Controls, ErrorProvider)
                End If
            Finally
            End Try
        Next

    End Sub

End Class
