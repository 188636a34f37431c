' UserLogon runs a modal logon dialog and acts as the backend of that dialog. Show stores the
' caption key, validate mode and message suppression flag, then creates a UserLogonForm, hands
' itself over as both the logon interface and the translator, and blocks on ShowDialog. While the
' form is open, it calls back into GetDetails, SingleSignOnActive, Logon, PasswordChange and
' CloseForm, which pass the work to the gateway's Users, Culture and System services. _Cancelled
' is shared state: each Show resets it to True, _Logon sets it from the logon result, and Show
' returns its negation.
Imports Agora.Common.UI
Imports Agora.Common.UI.Base
Imports Agora.Gateway
Imports Agora.Engine
Imports Agora.Engine.csEngineConstants
Imports Agora.Engine.csDtoUser

''' <summary>
''' One product row handed to the logon form, including its branding icons and whether the current
''' permissions deny it.
''' </summary>
Public Class csUserLogonDetailsProductItem
    Public Code As String
    Public Description As String
    Public Version As String
    Public IconSmall() As Byte
    Public IconLarge() As Byte
    Public AccessDenied As Boolean
End Class

Public Class csUserLogonDetailsProductList
    Private _Count As Integer = 0
    Public Item() As csUserLogonDetailsProductItem

    ''' <summary>
    ''' Each call grows Item by exactly one slot with ReDim Preserve, which copies the array, and
    ''' returns the new empty item for the caller to fill. For example, with 3 items _Count becomes
    ''' 4, Item is resized to indices 0..3, and the new object sits at index 3.
    ''' </summary>
    Public Function Add() As csUserLogonDetailsProductItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csUserLogonDetailsProductItem
        Add = Item(_Count - 1)
    End Function

End Class

Public Class csUserLogonDetailsLanguageItem
    Public Description As String
    Public [Language] As LS_LANGUAGE
End Class

Public Class csUserLogonDetailsLanguageList
    ''' <summary>
    ''' Stays English only until GetDetails overwrites it with the default id from the culture's
    ''' language list.
    ''' </summary>
    Public Current As LS_LANGUAGE = LS_LANGUAGE.LG_ENGLISH
    Private _Count As Integer = 0
    Public Item() As csUserLogonDetailsLanguageItem

    ''' <summary>
    ''' Same one-slot growth as the product list: a Nothing array becomes a single element,
    ''' otherwise the length increases by one.
    ''' </summary>
    Public Function Add() As csUserLogonDetailsLanguageItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csUserLogonDetailsLanguageItem
        Add = Item(_Count - 1)
    End Function

End Class

''' <summary>
''' Filled by GetDetails for the form; LicenceMode starts as IS_NORMAL, so it keeps that value
''' unless a serialisation flag changes it.
''' </summary>
Public Class csUserLogonDetails
    Public WindowCaptionLangKey As String
    Public DefaultUserCode As String
    Public LicenceEndUser As String
    Public LicenceNo As String
    Public LicenceExpiryDate As Date
    Public LicenceSoftwareSupplier As String
    Public LicenceMode As LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE = LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE.IS_NORMAL
    Public ApplicationVersion As String
    Public Products As New csUserLogonDetailsProductList
    Public Languages As New csUserLogonDetailsLanguageList
End Class

''' <summary>
''' Result of one logon attempt; Status decides whether Show reports success.
''' </summary>
Public Class csUserLogonStatus
    Public Status As LS_USER_VALIDATE
    Public Message As String
    Public DeveloperMessage As String
End Class

Public Class UserLogon
    Implements inUserLogonInterface
    Implements ITranslateInterface

    Private _Win As UserLogonForm
    Private _ValidateMode As LS_USER_VALIDATE_MODE = LS_USER_VALIDATE_MODE.ST_ADMIN_REQUEST
    ''' <summary>
    ''' Starts True so that closing the dialog without a successful logon counts as cancelled.
    ''' </summary>
    Private _Cancelled As Boolean = True
    Private _WindowCaptionLangKey As String = ""
    Private _SuppressMessages As Boolean
    Private _Agora As Gateway.csAgora

    ''' <summary>
    ''' The gateway is kept for every later culture, user, system and debug call.
    ''' </summary>
    Public Sub New(ByRef Agora As Gateway.csAgora)
        _Agora = Agora
    End Sub

    ''' <summary>
    ''' The public overloads all forward to _Show, whose optional parameters supply the defaults.
    ''' </summary>
    Public Function Show() As Boolean
        Show = _Show()
    End Function

    Public Function Show(ByVal WindowCaption As String) As Boolean
        Show = _Show(WindowCaption)
    End Function

    Public Function Show(ByVal WindowCaption As String, ByVal ValidateMode As LS_USER_VALIDATE_MODE) As Boolean
        Show = _Show(WindowCaption, ValidateMode)
    End Function

    Public Function Show(ByVal WindowCaption As String, ByVal ValidateMode As LS_USER_VALIDATE_MODE, ByVal SuppressMessages As Boolean) As Boolean
        Show = _Show(WindowCaption, ValidateMode, SuppressMessages)
    End Function

    Private Function _Show(Optional ByVal WindowCaption As String = "", Optional ByVal ValidateMode As LS_USER_VALIDATE_MODE = LS_USER_VALIDATE_MODE.ST_ADMIN_REQUEST, Optional ByVal SuppressMessages As Boolean = False) As Boolean
        Try
            ' A blank or whitespace-only caption falls back to the "@USER_LOGON" key, which
            ' GetDetails passes on as WindowCaptionLangKey.
            If Trim(WindowCaption) <> "" Then
                _WindowCaptionLangKey = WindowCaption
            Else
                _WindowCaptionLangKey = "@USER_LOGON"
            End If
            ' Reset on each call so that a success from an earlier Show cannot make this call
            ' return True.
            _Cancelled = True
            _ValidateMode = ValidateMode

            _SuppressMessages = SuppressMessages

            _Win = New UserLogonForm
            ' The same object is passed twice because it implements both the logon interface and
            ' the translation interface the form needs.
            _Win.SetInterface(Me, Me)
            ' Blocks until CloseForm or the user closes the dialog; the explicit Dispose follows
            ' because a form shown with ShowDialog is hidden, not disposed, when it closes.
            _Win.ShowDialog()
            _Win.Dispose()
            Return Not _Cancelled

        Catch ex As Exception
            ' On any exception the error is displayed and Show returns False.
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            _Show = False
        End Try
    End Function


#Region "ITranslatePage"

    Private Sub ITranslateInterface_TranslateWindowsForm(ByRef WinForm As System.Windows.Forms.Form) Implements Base.ITranslateInterface.TranslateWindowsForm
        _Agora.Culture.TransWindowsForm(WinForm)
    End Sub

    Private Function ITranslateInterface_TransMes(ByVal LanguageKey As String, Optional ByRef p1 As Object = Nothing, Optional ByRef p2 As Object = Nothing, Optional ByRef p3 As Object = Nothing, Optional ByRef p4 As Object = Nothing, Optional ByRef p5 As Object = Nothing) As String Implements Base.ITranslateInterface.TransMes
        Return _Agora.Culture.TransMes(LanguageKey, CStr(p1), CStr(p2), CStr(p3), CStr(p4), CStr(p5))
    End Function

    Private Function ITranslateInterface_TransMesPlus(ByVal LanguageKey As String) As String Implements Base.ITranslateInterface.TransMesPlus
        Return _Agora.Culture.TransMesPlus(LanguageKey)
    End Function

#End Region

#Region "inUserLogonInterface"


    ''' <summary>
    ''' The setter calls LanguageSetDefault only when the language actually changes, but it always
    ''' assigns Culture.Language afterwards.
    ''' </summary>
    Private Property Language() As LS_LANGUAGE Implements inUserLogonInterface.Language
        Get
            Language = _Agora.Culture.Language
        End Get
        Set(ByVal Value As LS_LANGUAGE)
            If _Agora.Culture.Language <> Value Then
                _Agora.Culture.LanguageSetDefault(Value)
            End If
            _Agora.Culture.Language = Value
        End Set
    End Property

    Private Function GetDetails() As csUserLogonDetails Implements inUserLogonInterface.GetDetails
        ' The result is created before the Try, so if a later step throws, the caller still gets
        ' an object holding the fields that were already set.
        GetDetails = New csUserLogonDetails
        Try

            With GetDetails
                .WindowCaptionLangKey = _WindowCaptionLangKey

                Dim _AssemblyDetails As csDtoSystemAssembly = _Agora.System.AssemblyDetailsGet()
                .ApplicationVersion = _AssemblyDetails.Version

                Dim _SerialisationDetails As csDtoSystemSerialisation = _Agora.System.SerialisationDetailsGet()
                .LicenceEndUser = _SerialisationDetails.Licensee
                .LicenceNo = _SerialisationDetails.LicenseeNo
                .LicenceExpiryDate = _SerialisationDetails.ExpiryDate
                .LicenceSoftwareSupplier = _SerialisationDetails.SoftwareSupplier
                ' Demo mode wins outright; otherwise developer is applied first and invalid
                ' overrides it. For example, ModeDemo False, ModeDeveloper True and IsInvalid True
                ' gives IS_INVALID.
                .LicenceMode = LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE.IS_NORMAL
                If _SerialisationDetails.ModeDemo Then
                    .LicenceMode = LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE.IS_DEMO
                Else
                    If _SerialisationDetails.ModeDeveloper Then .LicenceMode = LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE.IS_DEVELOPER
                    If _SerialisationDetails.IsInvalid Then .LicenceMode = LS_SYSTEM_USER_LOGON_DETAILS_LICENCE_MODE.IS_INVALID
                End If


                'EnabledLanguages
                Dim languageIndex As Integer, languageItem As csUserLogonDetailsLanguageItem
                Dim _Languages As csDtoLanguageList = _Agora.Culture.ListGet()
                .Languages.Current = _Languages.IdDefault
                ' Copies each language from the culture list into the details as a description and
                ' id pair.
                For languageIndex = 0 To UBound(_Languages.Item)
                    languageItem = .Languages.Add()
                    languageItem.Description = _Languages.Item(languageIndex).Description
                    languageItem.Language = _Languages.Item(languageIndex).Id
                Next

                ' System service validation always proposes the fixed code "system"; other modes
                ' ask Users for a default, and an empty result falls back to "guest".
                Select Case _ValidateMode
                    Case LS_USER_VALIDATE_MODE.ST_SYSTEM_SERVICE
                        .DefaultUserCode = "system"
                    Case Else
                        .DefaultUserCode = _Agora.Users.DefaultUserGet()
                End Select
                If .DefaultUserCode = "" Then .DefaultUserCode = "guest"


                'Products Denied
                Dim _Alrivik As Agora.Engine.csDtoProductList = _Agora.Fenteno.Product.ListGet(True, True, True, False)
                ' A Nothing list only reports an error, so the details are still returned with no
                ' products; a list whose Item is Nothing also leaves Products empty.
                If _Alrivik Is Nothing Then
                    _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "No Alrivik found!" & vbLf & "Please recompile and restart service or application may report more errors")
                Else
                    Dim productIndex As Integer, productItem As csUserLogonDetailsProductItem
                    If Not _Alrivik.Item Is Nothing Then
                        For productIndex = 0 To UBound(_Alrivik.Item)
                            productItem = .Products.Add()
                            productItem.Code = _Alrivik.Item(productIndex).Code
                            productItem.Description = _Alrivik.Item(productIndex).Description
                            productItem.Version = _Alrivik.Item(productIndex).Version
                            productItem.IconSmall = _Alrivik.Item(productIndex).Branding.IconSmall
                            productItem.IconLarge = _Alrivik.Item(productIndex).Branding.IconLarge
                            productItem.AccessDenied = _Alrivik.Item(productIndex).Permissions.Denied
                        Next
                    End If
                End If
            End With

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Returns False if Users.PasswordChange throws, because that is a Boolean function's implicit
    ''' result; DisplayMessage is ByRef, so the service's message reaches the form.
    ''' </summary>
    Private Function PasswordChange(ByVal UserCode As String, ByVal PasswordOld As String, ByVal PasswordNew As String, ByVal PasswordConfirm As String, ByVal LastAttempt As Boolean, ByRef DisplayMessage As String) As Boolean Implements inUserLogonInterface.PasswordChange
        Try
            PasswordChange = _Agora.Users.PasswordChange(UserCode, PasswordOld, PasswordNew, PasswordConfirm, LastAttempt, DisplayMessage)
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for the loopback and the unrecognised statuses; the password-allowed,
    ''' service-allowed and disabled branches fall through to the implicit False. Language first
    ''' reports the current culture language and is replaced by the user's language whenever single
    ''' sign-on is not disabled.
    ''' </summary>
    Private Function SingleSignOnActive(ByRef UserMessage As String, ByRef Language As LS_LANGUAGE) As Boolean Implements inUserLogonInterface.SingleSignOnActive
        Dim _Message As String = ""
        Dim _UserCode As String = ""
        Try
            Language = _Agora.Culture.Language
            Dim _isSystemService As Boolean = _ValidateMode = LS_USER_VALIDATE_MODE.ST_SYSTEM_SERVICE
            Dim _LanguageFromUser As LS_LANGUAGE
            Language = _Agora.Culture.Language
            Dim _SsoStatus As LS_USER_SINGLE_SIGNON = _Agora.Users.SingleSignOnActive(_isSystemService, UserMessage, _UserCode, _LanguageFromUser)
            ' Errors while switching the culture language are swallowed so that the sign-on status
            ' is still acted on.
            Try
                If _SsoStatus <> LS_USER_SINGLE_SIGNON.SS_DISABLED Then
                    Language = _LanguageFromUser
                    _Agora.Culture.Language = _LanguageFromUser
                End If
            Catch : End Try

            Dim _LogonStatus As csUserLogonStatus
            Select Case _SsoStatus
                Case LS_USER_SINGLE_SIGNON.SS_PASSWORD_ALLOWED, LS_USER_SINGLE_SIGNON.SS_SYSTEM_SERVICE_ALLOWED
                    ' With messages suppressed, the text returned by Users is cleared before the
                    ' form can show it.
                    If _SuppressMessages Then UserMessage = ""
                    ' Attempts a logon with an empty password, a zero timeout and LastAttempt
                    ' False, so a failure is not escalated to fatal and the form stays open for
                    ' manual entry. On success, _Logon has already set _Cancelled to False, so
                    ' closing the form makes Show return True.
                    _LogonStatus = _Logon(_UserCode, "", 0, False)
                    Select Case _LogonStatus.Status
                        Case LS_USER_VALIDATE.VA_SUCCESS
                            CloseForm()
                        Case Else
                    End Select
                Case LS_USER_SINGLE_SIGNON.SS_DISABLED
                    If _SuppressMessages Then UserMessage = ""
                Case LS_USER_SINGLE_SIGNON.SS_SIGNON_OPENSSO_LOOPBACK
                    Return True
                ' Any other sign-on status cancels the logon and closes the dialog, so Show
                ' returns False.
                Case Else
                    If _SuppressMessages Then UserMessage = ""
                    _Cancelled = True
                    CloseForm()
                    Return True
            End Select

        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the _ValidateMode stored by Show. When LastAttempt is True, any non-success status
    ''' becomes VA_ERROR_FATAL; for example, a wrong password on the final try reports fatal rather
    ''' than the original status.
    ''' </summary>
    Private Function _Logon(ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMintues As Integer, ByVal LastAttempt As Boolean) As csUserLogonStatus Implements inUserLogonInterface.Logon
        Dim _Result As New csUserLogonStatus, _Message As String = "", _DeveloperMessage As String = ""
        Try
            _Result.Status = _Agora.Users.Logon(UserCode, UserPassword, _ValidateMode, TimeoutMintues, _Message, _DeveloperMessage)
            _Result.Message = _Message
            _Result.Status = _Result.Status
            _Result.DeveloperMessage = _DeveloperMessage
            If _Result.Status <> LS_USER_VALIDATE.VA_SUCCESS And LastAttempt Then _Result.Status = LS_USER_VALIDATE.VA_ERROR_FATAL
        Catch ex As Exception
            _Agora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
            ' An exception becomes a VA_INTERNAL_ERROR result carrying the message, so callers
            ' always receive a status object instead of an exception.
            _Result.Message = ex.Message
            _Result.DeveloperMessage = Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name & vbLf & ex.Message
            _Result.Status = LS_USER_VALIDATE.VA_INTERNAL_ERROR
        End Try
        ' The outcome of every attempt decides _Cancelled, which is what Show later returns in
        ' negated form.
        If _Result.Status = LS_USER_VALIDATE.VA_SUCCESS Then
            _Cancelled = False
        Else
            _Cancelled = True
        End If
        _Logon = _Result
    End Function

    ''' <summary>
    ''' Relies on _Win having been created by _Show; closing it ends the ShowDialog call there.
    ''' </summary>
    Private Sub CloseForm() Implements inUserLogonInterface.CloseForm
        _Win.Close()
    End Sub

#End Region

End Class
