Option Strict On
Option Explicit On 


Namespace Tasks

''' <summary>
''' Email step. Every address, attachment and message setting lives in the wrapped Alert_EMail; this
''' class only forwards calls to it and renders the result as text.
''' </summary>
Public Class Alert_Task_Email
    Inherits Alert_Task_Process

    Private mvarEmail As Alert_EMail

#Region " EMail Specifics "

    ''' <summary>
    ''' Adds a new Email address to the collection
    ''' </summary>
    ''' <param name="SMTPAddress">The SMTP address of the recipient</param>
    ''' <param name="DisplayName">The friendly Name that goes with that email address, ie.. the Actual users name</param>
    ''' <param name="SendAs">How the users will be sent the email, to, cc, or bcc.</param>
    Public Sub Addresses_AddNew(ByVal SMTPAddress As String, ByVal DisplayName As String, ByVal SendAs As Alert_EMail.EMAIL_SEND_AS)
        mvarEmail.Addresses_AddNew(SMTPAddress, DisplayName, SendAs)
    End Sub
    ''' <summary>
    ''' Adds a new Email address to the collection
    ''' </summary>
    ''' <param name="FormatedAddress">Name and SMTP address together in the format of Name &lt;SMTPAddress&gt;</param>
    ''' <param name="SendAs">How the users will be sent the email, to, cc, or bcc.</param>
    Public Sub Addresses_AddNew(ByVal FormatedAddress As String, ByVal SendAs As Alert_EMail.EMAIL_SEND_AS)
        mvarEmail.Addresses_AddNew(FormatedAddress, SendAs)
    End Sub
    Public Sub Addresses_Clear()
        mvarEmail.Addresses_Clear()
    End Sub

    ''' <summary>
    ''' Finds the first occurance of a Send To type
    ''' </summary>
    ''' <param name="sendType">Send To Type to search for (To,CC,BCC)</param>
    ''' <returns>true if found</returns>
    Public Function Addresses_Find(ByVal sendType As Alert_EMail.EMAIL_SEND_AS) As Boolean
        Return mvarEmail.Addresses_Find(sendType)
    End Function
    Public Function Addresses_EOF() As Boolean
        Return mvarEmail.Addresses_EOF
    End Function
    Public Sub Addresses_MoveNext()
        mvarEmail.Addresses_MoveNext()
    End Sub
    Public ReadOnly Property Addresses_DisplayName() As String
        Get
            Return mvarEmail.Addresses_DisplayName
        End Get
    End Property
    Public ReadOnly Property Addresses_SMTPAddress() As String
        Get
            Return mvarEmail.Addresses_SMTPAddress
        End Get
    End Property
    Public Property Message() As String
        Get
            Return mvarEmail.Message
        End Get
        Set(ByVal Value As String)
            mvarEmail.Message = Value
        End Set
    End Property
    ''' <summary>
    ''' Subject of the Email
    ''' </summary>
    Public Property Subject() As String
        Get
            Return mvarEmail.Subject
        End Get
        Set(ByVal Value As String)
            mvarEmail.Subject = Value
        End Set
    End Property
    ''' <summary>
    ''' If true, includes the log in the attachments to be sent
    ''' </summary>
    Public Property IncludeLog() As Boolean
        Get
            Return mvarEmail.IncludeLog
        End Get
        Set(ByVal Value As Boolean)
            mvarEmail.IncludeLog = Value
        End Set
    End Property
    ''' <summary>
    ''' If true, zips the upploaded files into a single zip file before sending.
    ''' </summary>
    Public Property ZipAttachments() As Boolean
        Get
            Return mvarEmail.ZipAttachments
        End Get
        Set(ByVal Value As Boolean)
            mvarEmail.ZipAttachments = Value
        End Set
    End Property
    ''' <summary>
    ''' Adds an Attachment to the Email
    ''' </summary>
    ''' <param name="Filename">Filename of the attachment</param>
    Public Sub Attachments_AddNew(ByVal Filename As String)
        mvarEmail.Attachment_AddNew(Filename)
    End Sub
    Public Sub Attachments_Clear()
        mvarEmail.Attachments_Clear()
    End Sub
    Public Function Attachments_Count() As Integer
        Return mvarEmail.Attachments_Count
    End Function
    Public Function Attachments_GetFileName(ByVal Index As Integer) As String
        Return mvarEmail.Attachments_GetFilename(Index)
    End Function

#End Region
    ''' <summary>
    ''' The subject, message and flags are copied into the wrapped email. Addresses and attachments
    ''' must be added afterwards.
    ''' </summary>
    Sub New(ByVal Message As String, ByVal Subject As String, ByVal IncludeLog As Boolean, ByVal ZipAttachments As Boolean)
        MyBase.New("@EMAIL", "Images/Email.gif", ProcessTypes.Is_Email)
        mvarEmail.Message = Message
        mvarEmail.IncludeLog = IncludeLog
        mvarEmail.Subject = Subject
        mvarEmail.ZipAttachments = ZipAttachments
    End Sub
    Sub New()
        MyBase.New("@EMAIL", "Images/Email.gif", ProcessTypes.Is_Email)
    End Sub
    Public Overrides ReadOnly Property Description() As String
        Get
            Dim retValue As String
            ' The step name is a translation key shown in blue, and the address list follows the
            ' dash.
            retValue = "<Font color=" & ConvertColorToColorCode(System.Drawing.Color.Blue) & ">" & Common.oGlobLang.TransMes(Name) & "</Font> - "
            ' When Addresses_Find returns True, the text ends with "No Addresses" and the list is
            ' skipped.
            If Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO) = True Then
                retValue = retValue & "No Addresses"
                Return retValue
            End If

            ' This walks the shared address cursor to its end, so reading this property leaves the
            ' cursor at EOF. An empty display name falls back to the SMTP address. Every entry
            ' ends in "; ", so two entries give "Sales; a@b; ".
            Do While Addresses_EOF = False
                If Addresses_DisplayName = "" Then
                    retValue = retValue & Addresses_SMTPAddress & "; "
                Else
                    retValue = retValue & Addresses_DisplayName & "; "
                End If
                Addresses_MoveNext()
            Loop

            Return retValue
        End Get
    End Property
    Overrides Sub AppendProcessScript(ByRef CurrentBuffer As String)
        ' The email settings are written before the base step settings. Both go into the same
        ' buffer, one setting per line, so no value may contain a line break.
        mvarEmail.AppendProcessScript(CurrentBuffer)
        MyBase.AppendProcessScript(CurrentBuffer)
    End Sub
    Overrides Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
        mvarEmail.AppendProcessDebugScript(CurrentBuffer)
        MyBase.AppendProcessDebugScript(CurrentBuffer)
    End Sub
    Overrides Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
        ' Every decoded pair is passed to both the base step and the email. Each one ignores codes
        ' it does not recognise.
        MyBase.DecodeProcessScript(Code, Value)
        mvarEmail.DecodeProcessScript(Code, Value)
    End Sub
    Overrides Sub BuildProcessDetails(ByRef ProcessCounter As String, ByRef Details As String)
        ' Details and ProcessCounter are parallel columns. Each line added to one gets a matching
        ' line in the other, so the counter stays beside its row.
        AppendProcessCounter(ProcessCounter)
        Details = Details & "<Font color = " & ConvertColorToColorCode(System.Drawing.Color.Red) & ">" & Common.oGlobLang.TransMes("@EMAIL") & "</Font><br>"
        If Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO) = True Then
            Details = Details & "No Addresses<Br>"
            ProcessCounter = ProcessCounter & "<Br>"
        Else
            ' One counter line per address keeps both columns the same length.
            Do While Addresses_EOF = False
                ProcessCounter = ProcessCounter & "&nbsp;" & Common.oGlobLang.TransMes("@BGT_EMAIL") & "<br>"
                If Addresses_DisplayName = "" Then
                    Details = Details & Addresses_SMTPAddress & "<br>"
                Else
                    Details = Details & Addresses_DisplayName & "<br>"
                End If
                Addresses_MoveNext()
            Loop
        End If
        Details = Details & "<br>"
        ProcessCounter = ProcessCounter & "<br>"
    End Sub
    ''' <summary>
    ''' This gives the same text as Description without the colour markup. It also moves the address
    ''' cursor to its end.
    ''' </summary>
    Public Overrides ReadOnly Property UnformatedDescription() As String
        Get
            Dim retValue As String
            retValue = Common.oGlobLang.TransMes(Name) & " - "
            If Addresses_Find(Alert_EMail.EMAIL_SEND_AS.AS_TO) = True Then
                retValue = retValue & "No Addresses"
                Return retValue
            End If

            Do While Addresses_EOF = False
                If Addresses_DisplayName = "" Then
                    retValue = retValue & Addresses_SMTPAddress & "; "
                Else
                    retValue = retValue & Addresses_DisplayName & "; "
                End If
                Addresses_MoveNext()
            Loop

            Return retValue
        End Get
    End Property

End Class
End Namespace
