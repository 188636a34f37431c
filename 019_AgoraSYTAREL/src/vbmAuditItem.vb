' Records one audited action on a budget object, and optionally on its parent, together with the
' user who performed it. It can be written to and read back from XML and can render itself as a
' translated message. Every constructor first resets all fields to empty or default values, then
' stamps the current user through InitialiseNew, and then overlays any object and parent details
' passed in. Persist and Restore must handle the elements in the same order, because reading is
' strictly sequential. ToString chooses a translation key from MessageType and, for changes, from
' MessageValue1.
Option Strict On
Option Explicit On

Imports System.Xml

Public Class VbmAuditItem

    Implements ICloneable
    Implements IBackupAndRestoreable

    Public Id As Integer
    Public DateLogged As DateTime
    Public ObjectGuid As String
    Public ObjectName As String
    ''' <summary>
    ''' The parameterless constructor never assigns this field, so there it keeps the enum's zero
    ''' value.
    ''' </summary>
    Public ObjectType As VbmBudgetObjectStyle
    Public ParentGuid As String
    Public ParentName As String
    Public ParentType As VbmBudgetObjectStyle
    Public MessageType As VbmAuditMessageStyle
    ''' <summary>
    ''' For Changed messages this is the key of the field that changed. For Created, Dispatched,
    ''' Received, Transferred and most Deleted messages, it is the key translated as the whole
    ''' message.
    ''' </summary>
    Public MessageValue1 As String
    ''' <summary>
    ''' For Changed messages this is the new value: a yyyyMMddHHmmss stamp for the date keys listed
    ''' in ToString, and a translation key otherwise.
    ''' </summary>
    Public MessageValue2 As String
    Public MessageValue3 As String
    Public UserName As String
    Public UserSiteId As String

    ''' <summary>
    ''' Each constructor calls this after clearing the fields, so the current user's name and site
    ''' replace the empty defaults.
    ''' </summary>
    Private Sub InitialiseNew()

        UserName = SytarelMain.User.UserName
        UserSiteId = SytarelMain.User.SiteId

    End Sub

    Public Sub New()

        ' Set Default Values
        Id = 0
        ' SytarelMain.DateTimeDefault serves as the "no date" value, and ToString compares its
        ' formatted form against MessageValue2.
        DateLogged = SytarelMain.DateTimeDefault
        ObjectGuid = ""
        ObjectName = ""
        ParentGuid = ""
        ParentName = ""
        ParentType = VbmBudgetObjectStyle.Invalid
        MessageType = VbmAuditMessageStyle.IsInvalid
        MessageValue1 = ""
        MessageValue2 = ""
        MessageValue3 = ""
        UserName = ""
        UserSiteId = ""

        InitialiseNew()

    End Sub

    ''' <summary>
    ''' Applies the same defaults and user stamp as the parameterless constructor, then records the
    ''' object the entry concerns. The parent fields stay empty, and the parent type stays Invalid.
    ''' </summary>
    Public Sub New(ByVal Guid As String, ByVal Name As String, ByVal Type As VbmBudgetObjectStyle)

        ' Set Default Values
        Id = 0
        DateLogged = SytarelMain.DateTimeDefault
        ObjectGuid = ""
        ObjectName = ""
        ParentGuid = ""
        ParentName = ""
        ParentType = VbmBudgetObjectStyle.Invalid
        MessageType = VbmAuditMessageStyle.IsInvalid
        MessageValue1 = ""
        MessageValue2 = ""
        MessageValue3 = ""
        UserName = ""
        UserSiteId = ""

        InitialiseNew()

        ObjectGuid = Guid
        ObjectName = Name
        ObjectType = Type

    End Sub

    ''' <summary>
    ''' The parameters share names with the parent fields, so Me. is needed to reach the fields; an
    ''' unqualified name would refer to the parameter.
    ''' </summary>
    Public Sub New(ByVal Guid As String, ByVal Name As String, ByVal Type As VbmBudgetObjectStyle, ByVal ParentGuid As String, ByVal ParentName As String, ByVal ParentType As VbmBudgetObjectStyle)

        ' Set Default Values
        Id = 0
        DateLogged = SytarelMain.DateTimeDefault
        ObjectGuid = ""
        ObjectName = ""
        Me.ParentGuid = ""
        Me.ParentName = ""
        Me.ParentType = VbmBudgetObjectStyle.Invalid
        MessageType = VbmAuditMessageStyle.IsInvalid
        MessageValue1 = ""
        MessageValue2 = ""
        MessageValue3 = ""
        UserName = ""
        UserSiteId = ""

        InitialiseNew()

        ObjectGuid = Guid
        ObjectName = Name
        ObjectType = Type
        Me.ParentGuid = ParentGuid
        Me.ParentName = ParentName
        Me.ParentType = ParentType

    End Sub

    ''' <summary>
    ''' A shallow copy is enough, because every field is either a value type or an immutable String.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone

        Return Me.MemberwiseClone()

    End Function

    ''' <summary>
    ''' Compares all fourteen fields, including Id and DateLogged, so two entries for the same
    ''' action that were logged at different times are unequal. This overload does not override
    ''' Object.Equals, so code that calls Equals(Object) still compares references. o must not be
    ''' Nothing.
    ''' </summary>
    Public Overloads Function Equals(ByVal o As VbmAuditItem) As Boolean

        If Id <> o.Id Then Return False
        If DateLogged <> o.DateLogged Then Return False
        If ObjectGuid <> o.ObjectGuid Then Return False
        If ObjectName <> o.ObjectName Then Return False
        If ObjectType <> o.ObjectType Then Return False
        If ParentGuid <> o.ParentGuid Then Return False
        If ParentName <> o.ParentName Then Return False
        If ParentType <> o.ParentType Then Return False
        If MessageType <> o.MessageType Then Return False
        If MessageValue1 <> o.MessageValue1 Then Return False
        If MessageValue2 <> o.MessageValue2 Then Return False
        If MessageValue3 <> o.MessageValue3 Then Return False
        If UserName <> o.UserName Then Return False
        If UserSiteId <> o.UserSiteId Then Return False

        Return True

    End Function

    ''' <summary>
    ''' Writes one element per field in a fixed order, with dates as yyyyMMddHHmmss and enums as
    ''' integers, which is exactly the form Restore parses. WorkingFolder is not used, and the
    ''' result is always True.
    ''' </summary>
    Public Function Persist(ByVal Writer As XmlTextWriter, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Persist

        Writer.WriteElementString("Id", Id.ToString)
        Writer.WriteElementString("DateLogged", DateLogged.ToString("yyyyMMddHHmmss"))
        Writer.WriteElementString("ObjectGuid", ObjectGuid)
        Writer.WriteElementString("ObjectName", ObjectName)
        Writer.WriteElementString("ObjectType", CInt(ObjectType).ToString)
        Writer.WriteElementString("ParentGuid", ParentGuid)
        Writer.WriteElementString("ParentName", ParentName)
        Writer.WriteElementString("ParentType", CInt(ParentType).ToString)
        Writer.WriteElementString("MessageType", CInt(MessageType).ToString)
        Writer.WriteElementString("MessageValue1", MessageValue1)
        Writer.WriteElementString("MessageValue2", MessageValue2)
        Writer.WriteElementString("MessageValue3", MessageValue3)
        Writer.WriteElementString("UserName", UserName)
        Writer.WriteElementString("UserSiteId", UserSiteId)

        Return True

    End Function

    ''' <summary>
    ''' Reads the elements in the order Persist wrote them. ReadElementString throws if the next
    ''' element has a different name, so reordering either method breaks existing backups.
    ''' BackupVersion is not consulted.
    ''' </summary>
    Public Function Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer, ByVal WorkingFolder As String) As Boolean Implements IBackupAndRestoreable.Restore

        Id = CInt(Reader.ReadElementString("Id"))
        ' Parses the fourteen-digit stamp Persist wrote; any other layout makes ParseExact throw a
        ' FormatException.
        DateLogged = Date.ParseExact(Reader.ReadElementString("DateLogged"), "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture)
        ObjectGuid = Reader.ReadElementString("ObjectGuid")
        ObjectName = Reader.ReadElementString("ObjectName")
        ' CType accepts any integer, so a value with no matching enum member is stored as it is.
        ObjectType = CType(CInt(Reader.ReadElementString("ObjectType")), VbmBudgetObjectStyle)
        ParentGuid = Reader.ReadElementString("ParentGuid")
        ParentName = Reader.ReadElementString("ParentName")
        ParentType = CType(CInt(Reader.ReadElementString("ParentType")), VbmBudgetObjectStyle)
        MessageType = CType(CInt(Reader.ReadElementString("MessageType")), VbmAuditMessageStyle)
        MessageValue1 = Reader.ReadElementString("MessageValue1")
        MessageValue2 = Reader.ReadElementString("MessageValue2")
        MessageValue3 = Reader.ReadElementString("MessageValue3")
        UserName = Reader.ReadElementString("UserName")
        UserSiteId = Reader.ReadElementString("UserSiteId")

        Return True

    End Function

    Public ReadOnly Property BackupAndRestoreName() As String Implements IBackupAndRestoreable.BackupAndRestoreName
        Get
            Return ""
        End Get
    End Property

    Public Overrides Function ToString() As String

        Select Case MessageType

            Case VbmAuditMessageStyle.Changed

                Select Case MessageValue1

                    ' For these fields MessageValue2 holds a yyyyMMddHHmmss stamp rather than a
                    ' key, so it is parsed and shown as a date instead of being translated.
                    Case "@DUE_DATE", _
                         "@DISPATCH_DATE", _
                         "@BGT_DATERECD", _
                         "@VALIDATED", _
                         "@BGT_TRANSFER"

                        ' A stamp equal to the default date means the date was cleared, so the new
                        ' value is shown as empty rather than as the default date.
                        If MessageValue2 = SytarelMain.DateTimeDefault.ToString("yyyyMMddHHmmss") Then

                            Return SytarelMain.oAgora.Translate("@AUDIT_CHGTO", _
                                                            SytarelMain.oAgora.Translate(MessageValue1), _
                                                            "")

                        Else

                            ' CStr formats the parsed date in the current culture's style.
                            Return SytarelMain.oAgora.Translate("@AUDIT_CHGTO", _
                                                            SytarelMain.oAgora.Translate(MessageValue1), _
                                                            CStr(Date.ParseExact(MessageValue2, "yyyyMMddHHmmss", System.Globalization.CultureInfo.CurrentCulture)))

                        End If

                    Case Else

                        ' For every other field the new value is itself a key, so it also goes
                        ' through Translate.
                        Return SytarelMain.oAgora.Translate("@AUDIT_CHGTO", _
                                                        SytarelMain.oAgora.Translate(MessageValue1), _
                                                        SytarelMain.oAgora.Translate(MessageValue2))

                End Select

            Case VbmAuditMessageStyle.Deleted

                ' Workbooks and groups get dedicated messages that include ObjectName; any other
                ' deleted object relies on the key in MessageValue1.
                If ObjectType = VbmBudgetObjectStyle.Workbook Then

                    Return SytarelMain.oAgora.Translate("@BGT_AUDIT19", ObjectName)

                Else

                    If ObjectType = VbmBudgetObjectStyle.Group Then

                        Return SytarelMain.oAgora.Translate("@BGT_AUDIT10", ObjectName)

                    Else

                        Return SytarelMain.oAgora.Translate(MessageValue1)

                    End If

                End If

            Case VbmAuditMessageStyle.Created, _
                 VbmAuditMessageStyle.Dispatched, _
                 VbmAuditMessageStyle.Received, _
                 VbmAuditMessageStyle.Transferred

                Return SytarelMain.oAgora.Translate(MessageValue1)

        End Select

        ' There was a problem reading the actual message    
        SytarelMain.oAgora.Debug.Warning("Unhandled Audit Message Type", MessageType.ToString)
        ' Every Case above returns, so this line is reached only for types without a case, such as
        ' IsInvalid, after the warning has been logged.
        Return "<" & SytarelMain.oAgora.Translate("@AUDIT_ERRREAD") & ">"

    End Function

End Class
