' A logon dialog that takes its data and its decisions from an inUserLogonInterface, and a
' translation service for its text. When it loads, it fills itself with licence rows, product rows
' with icons, a language list and the default user code. The OK and password-save buttons pass the
' typed values to the interface, and only the interface closes the window. SetInterface must be
' called before the form loads, because every handler uses both stored interfaces. One attempt
' counter is shared by both buttons, and a flag limits the select-on-activate step to the first
' activation.
#Region "Imports"

Imports Agora.Engine.csEngineConstants
Imports Agora.Common.UI.Base

Imports Agora.Engine.csDtoUser

#End Region

Public Class UserLogonForm

#Region "Variables - Private"

    ''' <summary>
    ''' Holds the object that supplies the details and does the logon, the password change, the
    ''' language setting and the closing. It is Nothing until SetInterface is called.
    ''' </summary>
    Private _Interface As inUserLogonInterface
    Private _TransInterface As ITranslateInterface

    'Attempts to enter the correct password
    Private _Attempts As Integer
    ''' <summary>
    ''' Load clears this flag and the first Activated event sets it, so the user code text is
    ''' selected only once.
    ''' </summary>
    Private _FormActiveDone As Boolean = False

#End Region

#Region "Methods - Forms & Menus"

    ''' <summary>
    ''' The set form parameter method.
    ''' </summary>
    ''' <param name="pInterface"></param>
    ''' <param name="pTransInterface"></param>
    ''' <remarks></remarks>
    Public Sub SetInterface(ByRef pInterface As inUserLogonInterface, _
                ByRef pTransInterface As ITranslateInterface)
        ' Only the references are kept, so the caller must set these before the form is shown.
        _Interface = pInterface
        _TransInterface = pTransInterface
    End Sub

#End Region

#Region "Methods - Forms"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Executes when the window (form) is being loaded
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub csUserLogonWindow_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            ' Both counters are reset whenever Load runs, so the attempt thresholds in the button
            ' handlers count from zero.
            _Attempts = 0
            _FormActiveDone = False

            'Usually used to set the Dialog Translation values
            Dim Details As csUserLogonDetails = _Interface.GetDetails()

            ' The caption key goes into both Tag and Text, so the raw key shows until a
            ' translation replaces it.
            Me.Tag = Details.WindowCaptionLangKey
            Me.Text = Details.WindowCaptionLangKey
            LbMode.Text = ""
            cmOK.Enabled = True

            ' Each licence mode gets a key in the label's Tag, and its Text starts empty. Only
            ' IS_INVALID also disables OK, and the password-save button stays enabled.
            Select Case Details.LicenceMode
                Case LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE.IS_DEMO
                    LbMode.Tag = "@DEMO_MODE"
                Case (LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE.IS_DEVELOPER)
                    LbMode.Tag = "@VISION_DEV_MOD"
                Case (LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE.IS_INVALID)
                    LbMode.Tag = "@SERIAL_INVALID"
                    cmOK.Enabled = False
                Case Else
                    LbMode.Tag = ""
            End Select

            txUserCode.Text = Details.DefaultUserCode

            '1. Set the Icons for each product
            ImgProducts.Images.Clear()

            '2. Set the Version and license details
            lvProducts.Items.Clear()
            lvProducts.SmallImageList = ImgProducts
            lvProducts.View = View.Details

            ' These five rows are fixed and come before the product rows. Their English labels are
            ' paired with tag keys.
            Dim item As ListViewItem = lvProducts.Items.Add("End-User")
            item.SubItems.Add(Details.LicenceEndUser)
            item.Tag = "@USER_END"

            item = lvProducts.Items.Add("Licence No.")
            item.SubItems.Add(Details.LicenceNo)
            item.Tag = "@LICENSEE_NO"

            item = lvProducts.Items.Add("Expiry Date")
            ' "Short Date" formats the expiry date in the current culture.
            item.SubItems.Add(Format(Details.LicenceExpiryDate, "Short Date"))
            item.Tag = "@EXPIRY_DATE"

            item = lvProducts.Items.Add("Software Supplier")
            item.SubItems.Add(Details.LicenceSoftwareSupplier)
            item.Tag = "@SOFT_SUPPLIER"

            item = lvProducts.Items.Add("Version")
            item.SubItems.Add(Details.ApplicationVersion)
            item.Tag = "@VERSION"

            If Not (Details.Products.Item Is Nothing) Then
                ' If Products.Item is Nothing, no product rows are added. Otherwise every element
                ' from index 0 to UBound gets a row.
                For Count As Integer = 0 To UBound(Details.Products.Item)

                    Dim proditem As csUserLogonDetailsProductItem = Details.Products.Item(Count)

                    item = lvProducts.Items.Add(proditem.Description)
                    item.SubItems.Add(proditem.Version)

                    If Not (proditem.IconSmall) Is Nothing Then

                        Dim ImageFromStream As System.Drawing.Image = System.Drawing.Bitmap.FromStream((New System.IO.MemoryStream(proditem.IconSmall)))

                        ImgProducts.Images.Add(ImageFromStream)
                        ' Images are added only for products that have icon bytes, so the new
                        ' image is always the last one. For example, if two earlier products had
                        ' icons, Count becomes 3 and this row uses index 2.
                        item.ImageIndex = ImgProducts.Images.Count - 1

                    End If

                Next
            End If

            ' The current year is joined after the key before TransMesPlus processes the text.
            LbCopyright.Text = _TransInterface.TransMesPlus("@COPYRIGHTINFOR +" & Now.Year())

            ' This inner Try swallows failures, such as a missing language list or an out-of-range
            ' Current index, so Load still finishes.
            Try
                For Count As Integer = 0 To UBound(Details.Languages.Item)
                    cbLanguage.Items.Add(Details.Languages.Item(Count).Description)
                Next
                ' Changing SelectedIndex raises SelectedIndexChanged, which sends the language to
                ' the interface and translates the form.
                cbLanguage.SelectedIndex = Details.Languages.Current
            Catch lEx As Exception
            End Try

            'SSO
            Try
                Dim ErrMes As String = ""
                Dim ActLanguage As LS_LANGUAGE
                If _Interface.SingleSignOnActive(ErrMes, ActLanguage) Then
                    ' The LS_LANGUAGE value is used directly as a combo index, so its values must
                    ' match the order of Details.Languages.
                    cbLanguage.SelectedIndex = ActLanguage
                    If ErrMes <> "" Then
                        ' DoEvents lets pending window messages run before the modal message box
                        ' blocks.
                        Call Application.DoEvents()
                        MsgBox(ErrMes, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
                    End If
                End If
            Catch
                'Just to catch any weird errors
            End Try


        Catch exp As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.Lf & exp.Message, MsgBoxStyle.Critical, Nothing)
        End Try

    End Sub

    Private Sub cbLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbLanguage.SelectedIndexChanged

        Try

            ' The combo index is the language value, and it is -1 when nothing is selected.
            _Interface.Language = cbLanguage.SelectedIndex

            _TransInterface.TranslateWindowsForm(Me)
            LbCopyright.Text = _TransInterface.TransMesPlus("@COPYRIGHTINFOR +" & Now.Year())


        Catch exp As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.Lf & exp.Message, MsgBoxStyle.Critical, Nothing)
        End Try

    End Sub

    Private Sub cmOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmOK.Click

        ' The counter goes up before the call, so attempts 1 and 2 pass False as the last argument
        ' and the third click onward passes True. Password saves also raise the counter.
        Try

            'Add the number of attempts to access the password
            _Attempts = _Attempts + 1

            'Log the user on
            Dim Status As csUserLogonStatus = _Interface.Logon(txUserCode.Text, txUserPassword.Text, 0, _Attempts >= 3)

            'If the user is logged on then close the form
            If Status.Status = LS_USER_VALIDATE.IS_VALID Then
                If (Status.Message <> "") Then MsgBox(Status.Message, MsgBoxStyle.Information, Me.Text)
                ' The window is closed by the interface, not by Me.Close.
                _Interface.CloseForm()
            Else

                ' A failure message is shown even when it is empty.
                MsgBox(Status.Message, MsgBoxStyle.Information, Me.Text)

                'Check to see if the PIN was expired, if it was then we need to leave the password
                'Form open and on a screen that will allow the user to change the password.
                'but we can close the user logon window
                If Status.Status = LS_USER_VALIDATE.IS_PASSWORD_CHANGE Then
                    ' A password-change status also closes this window after its message.
                    _Interface.CloseForm()
                End If

            End If

        Catch exp As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.Lf & exp.Message, MsgBoxStyle.Critical, Nothing)
        End Try

    End Sub

    Private Sub cmCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmCancel.Click

        ' Cancel hands closing to the interface as well.
        _Interface.CloseForm()

    End Sub

    Private Sub cmPasswordSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmPasswordSave.Click

        Try

            'Add the number of attempts to access the password
            _Attempts = _Attempts + 1

            Dim ErrMessage As String = ""

            ' The flag is True from attempt 4. For example, after two failed logons, the first
            ' save is attempt 3 and passes False, the next passes True, and a failing attempt 5
            ' closes the form.
            If _Interface.PasswordChange(txUserCode.Text, txPasswordOld.Text, txPasswordNew.Text, txPasswordConfirm.Text, _Attempts >= 4, ErrMessage) Then
                If (ErrMessage <> "") Then MsgBox(ErrMessage, MsgBoxStyle.Information, Me.Text)
            Else
                MsgBox(ErrMessage, MsgBoxStyle.Exclamation, Me.Text)
                If (_Attempts > 4) Then _Interface.CloseForm()
            End If


        Catch exp As Exception
            MsgBox(Me.GetType.FullName & "." & Reflection.MethodBase.GetCurrentMethod.Name & ControlChars.Lf & exp.Message, MsgBoxStyle.Critical, Nothing)
        End Try

    End Sub

    Private Sub fmUserLogon_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            ' Activated fires each time the window regains focus, so this flag stops later
            ' activations from re-selecting the user code.
            If _FormActiveDone Then Exit Sub
            _FormActiveDone = True
            txUserCode.SelectAll()
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
