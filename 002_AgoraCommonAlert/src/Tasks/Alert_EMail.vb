Namespace Tasks

    ''' <summary>
    ''' The e-mail settings that the Email, Excel, Word and Executive steps carry: addresses with
    ''' how each is sent, subject, message, attachments and flags. A Structure, so a field of this
    ''' type is ready without New. Addresses are written one per line as EMAIL_TO, EMAIL_CC or
    ''' EMAIL_BCC, in the form "Name{[address]}" or the bare address.
    ''' </summary>
    Public Structure Alert_EMail

        ''' <summary>
        ''' SendAsCode writes CC and BCC under their own codes, and any other value, AS_TO included,
        ''' under EMAIL_TO. So a number outside 0 to 2 is written as a To address.
        ''' </summary>
        Public Enum EMAIL_SEND_AS
            AS_TO = 0
            AS_CC = 1
            AS_BCC = 2
        End Enum

        ''' <summary>
        ''' Addresses of every send type share one list, in the order they were added. The cursor
        ''' picks out one type at a time by skipping the others.
        ''' </summary>
        Private Structure EMailAddress
            Dim SMTPAddress As String
            Dim DisplayName As String
            Dim SendAs As EMAIL_SEND_AS
        End Structure

        ''' <summary>
        ''' In a fresh Structure these lists are Nothing until Addresses() or Attachments() first
        ''' creates them. After that, a copy of the structure holds the same list reference as the
        ''' original, so adding through either copy changes both. A copy made before first use gets
        ''' a list of its own later.
        ''' </summary>
        Private mvarAddresses As List(Of EMailAddress)
        Private mvarAttachments As List(Of String)
        ''' <summary>
        ''' mvarCursor is an index into Addresses(). Addresses_Find sets it to -1 before the first
        ''' move. mvarCursorType is the send type that Addresses_MoveNext stops on.
        ''' </summary>
        Private mvarCursor As Integer
        Private mvarCursorType As EMAIL_SEND_AS
        Public Subject As String
        Public Message As String
        Public IncludeLog As Boolean
        Public ZipAttachments As Boolean

        Private Function Addresses() As List(Of EMailAddress)
            If mvarAddresses Is Nothing Then mvarAddresses = New List(Of EMailAddress)
            Return mvarAddresses
        End Function

        Private Function Attachments() As List(Of String)
            If mvarAttachments Is Nothing Then mvarAttachments = New List(Of String)
            Return mvarAttachments
        End Function

        ''' <summary>
        ''' Duplicates are kept, and the address is not checked.
        ''' </summary>
        Public Sub Addresses_AddNew(ByVal SMTPAddress As String, ByVal DisplayName As String, ByVal SendAs As EMAIL_SEND_AS)
            Dim a As EMailAddress
            a.SMTPAddress = SMTPAddress
            a.DisplayName = DisplayName
            a.SendAs = SendAs
            Addresses.Add(a)
        End Sub

        ''' <summary>
        ''' Takes "Name{[address]}" or a bare address.
        ''' </summary>
        Public Sub Addresses_AddNew(ByVal FormatedAddress As String, ByVal SendAs As EMAIL_SEND_AS)
            Dim p As Integer = InStr(FormatedAddress, "{[")
            If p > 0 And Right(FormatedAddress, 2) = "]}" Then
                Addresses_AddNew(Mid(FormatedAddress, p + 2, Len(FormatedAddress) - p - 3), Left(FormatedAddress, p - 1), SendAs)
            Else
                Addresses_AddNew(FormatedAddress, "", SendAs)
            End If
        End Sub

        Public Sub Addresses_Clear()
            Addresses.Clear()
            ' Clearing leaves mvarCursorType as it was. With Count at 0, a cursor of 0 reads as
            ' EOF.
            mvarCursor = 0
        End Sub

        ''' <summary>
        ''' Moves to the first address sent as sendType and returns True when there is none (EOF).
        ''' </summary>
        Public Function Addresses_Find(ByVal sendType As EMAIL_SEND_AS) As Boolean
            ' The cursor starts at -1, so MoveNext checks index 0 first. The result is inverted:
            ' False means an address of that type was found.
            mvarCursorType = sendType
            mvarCursor = -1
            Addresses_MoveNext()
            Return Addresses_EOF()
        End Function

        Public Function Addresses_EOF() As Boolean
            ' In a new structure, before any Find, the cursor is 0, so EOF is False whenever there
            ' is any address. The properties then read the first address whatever its type.
            Return mvarCursor < 0 Or mvarCursor >= Addresses.Count
        End Function

        Public Sub Addresses_MoveNext()
            mvarCursor += 1
            ' The loop stops on the next address of the cursor's type or at Count. Calling it
            ' again after EOF moves the cursor further past the end, and EOF stays True.
            Do While mvarCursor < Addresses.Count
                If Addresses(mvarCursor).SendAs = mvarCursorType Then Exit Sub
                mvarCursor += 1
            Loop
        End Sub

        Public ReadOnly Property Addresses_DisplayName() As String
            Get
                ' At EOF this returns "" rather than throwing, and so does Addresses_SMTPAddress.
                If Addresses_EOF() Then Return ""
                Return Addresses(mvarCursor).DisplayName
            End Get
        End Property

        Public ReadOnly Property Addresses_SMTPAddress() As String
            Get
                If Addresses_EOF() Then Return ""
                Return Addresses(mvarCursor).SMTPAddress
            End Get
        End Property

        Public Sub Attachment_AddNew(ByVal Filename As String)
            Attachments.Add(Filename)
        End Sub

        Public Sub Attachments_Clear()
            Attachments.Clear()
        End Sub

        Public Function Attachments_Count() As Integer
            Return Attachments.Count
        End Function

        ''' <summary>
        ''' Index runs from 1 to Attachments_Count.
        ''' </summary>
        Public Function Attachments_GetFilename(ByVal Index As Integer) As String
            ' List indexes from 0, so Index 1 is the first file. An index of 0 or above
            ' Attachments_Count throws ArgumentOutOfRangeException.
            Return Attachments(Index - 1)
        End Function

        Private Shared Function SendAsCode(ByVal SendAs As EMAIL_SEND_AS) As String
            Select Case SendAs
                Case EMAIL_SEND_AS.AS_CC : Return "EMAIL_CC"
                Case EMAIL_SEND_AS.AS_BCC : Return "EMAIL_BCC"
                Case Else : Return "EMAIL_TO"
            End Select
        End Function

        Public Sub AppendProcessScript(ByRef CurrentBuffer As String)
            Dim oScript As Agora.Engine.csScript = NewScript()
            ' Addresses are written in list order under their own code, so DecodeProcessScript
            ' rebuilds them in the same order. The "{[...]}" form is used only when there is a
            ' display name, which matches what Addresses_AddNew parses.
            For Each a As EMailAddress In Addresses
                If a.DisplayName = "" Then
                    oScript.Add2(CurrentBuffer, SendAsCode(a.SendAs), a.SMTPAddress)
                Else
                    oScript.Add2(CurrentBuffer, SendAsCode(a.SendAs), a.DisplayName & "{[" & a.SMTPAddress & "]}")
                End If
            Next
            For Each f As String In Attachments
                oScript.Add2(CurrentBuffer, "EMAIL_ATTACHMENT", f)
            Next
            ' Concatenating with "" turns a Nothing Subject or Message into "".
            oScript.Add2(CurrentBuffer, "EMAIL_SUBJECT", Subject & "")
            oScript.Add2(CurrentBuffer, "EMAIL_MESSAGE", Message & "")
            ' The flags are written as 1 or 0. DecodeProcessScript reads back True only for "1".
            oScript.Add2(CurrentBuffer, "EMAIL_INCLUDE_LOG", IIf(IncludeLog, 1, 0))
            oScript.Add2(CurrentBuffer, "EMAIL_ZIP", IIf(ZipAttachments, 1, 0))
        End Sub

        Public Sub AppendProcessDebugScript(ByRef CurrentBuffer As String)
            For Each a As EMailAddress In Addresses
                ' This text is for display only and is never decoded. An address without a display
                ' name still prints as " <address>".
                CurrentBuffer = CurrentBuffer & SendAsCode(a.SendAs) & " = " & a.DisplayName & " <" & a.SMTPAddress & ">" & vbCrLf
            Next
            For Each f As String In Attachments
                CurrentBuffer = CurrentBuffer & "Attachment = " & f & vbCrLf
            Next
            CurrentBuffer = CurrentBuffer & "Subject = " & Subject & vbCrLf
            CurrentBuffer = CurrentBuffer & "Message = " & Message & vbCrLf
            CurrentBuffer = CurrentBuffer & "Include Log = " & IIf(IncludeLog, "Yes", "No") & vbCrLf
            CurrentBuffer = CurrentBuffer & "Zip Attachments = " & IIf(ZipAttachments, "Yes", "No") & vbCrLf
        End Sub

        ''' <summary>
        ''' Codes that are not e-mail settings are ignored.
        ''' </summary>
        Public Sub DecodeProcessScript(ByVal Code As String, ByVal Value As String)
            ' Decoding only adds to what is already there, so reading the same lines twice
            ' duplicates addresses and attachments. Subject, Message and the flags are simply
            ' overwritten.
            Select Case Code
                Case "EMAIL_TO" : Addresses_AddNew(Value, EMAIL_SEND_AS.AS_TO)
                Case "EMAIL_CC" : Addresses_AddNew(Value, EMAIL_SEND_AS.AS_CC)
                Case "EMAIL_BCC" : Addresses_AddNew(Value, EMAIL_SEND_AS.AS_BCC)
                Case "EMAIL_ATTACHMENT" : Attachment_AddNew(Value)
                Case "EMAIL_SUBJECT" : Subject = Value
                Case "EMAIL_MESSAGE" : Message = Value
                ' Only the exact text "1" gives True. "True" or "-1" give False.
                Case "EMAIL_INCLUDE_LOG" : IncludeLog = (Value = "1")
                Case "EMAIL_ZIP" : ZipAttachments = (Value = "1")
            End Select
        End Sub

    End Structure

End Namespace
