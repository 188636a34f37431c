Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Agora.Alrivik
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoSystemEmail
        
        ''' <summary>
        ''' csDtoSystemEmail carries mail settings as a flat bag of values. Every property reads and
        ''' writes its backing field directly, with no validation, defaults or cross-checks, so
        ''' later code sees exactly what a caller or the XML reader stored. XmlSerializer maps each
        ''' public property to an element of the same name in the namespace set by the XmlType
        ''' attribute. Renaming a property therefore changes the XML, while renaming a private field
        ''' matters only to the runtime serialization enabled by the Serializable attribute.
        ''' </summary>
        Private mailSystemField As LS_EMAIL_SYSTEM
        
        ''' <summary>
        ''' An unset Boolean stays False and is written as the text false. Nothing here ties this
        ''' flag to the other settings, so it only reflects whatever was last assigned.
        ''' </summary>
        Private passedTestField As Boolean
        
        Private userNameField As String
        
        Private passwordField As String
        
        Private replyAddressField As String
        
        ''' <summary>
        ''' TimeOut is a plain Integer with no unit or range check. An unset value is 0 and negative
        ''' numbers pass straight through, so code that uses it must decide what 0 or a negative
        ''' value means.
        ''' </summary>
        Private timeOutField As Integer
        
        ''' <summary>
        ''' SMTP, MAPI, POP and LOTUS are independent references that start as Nothing.
        ''' XmlSerializer omits the element of a property that is Nothing, and leaves the property
        ''' Nothing when the element is missing on read, so consumers must null-check before
        ''' reaching into them. Nothing here makes MailSystem agree with which of these is filled
        ''' in.
        ''' </summary>
        Private sMTPField As csDtoSystemEmailSMTP
        
        Private mAPIField As csDtoSystemEmailMAPI
        
        Private pOPField As csDtoSystemEmailPOP
        
        Private lOTUSField As csDtoSystemEmailLOTUS
        
        '''<remarks/>
        Public Property MailSystem() As LS_EMAIL_SYSTEM
            Get
                ' An unset enum field holds 0. XmlSerializer writes enum values by member name, so
                ' serializing a value that matches no named member raises
                ' InvalidOperationException, and reading an unknown name fails the same way.
                Return Me.mailSystemField
            End Get
            Set
                ' The setter stores any number, even one outside the declared members, because VB
                ' does not range-check enum assignment; the serializer is the first place such a
                ' value fails.
                Me.mailSystemField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PassedTest() As Boolean
            Get
                Return Me.passedTestField
            End Get
            Set
                Me.passedTestField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ReplyAddress() As String
            Get
                ' The address format is not checked. Nothing and an empty string differ here:
                ' Nothing drops the element from the XML, while an empty string writes an empty
                ' element that reads back as an empty string.
                Return Me.replyAddressField
            End Get
            Set
                Me.replyAddressField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property TimeOut() As Integer
            Get
                Return Me.timeOutField
            End Get
            Set
                Me.timeOutField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SMTP() As csDtoSystemEmailSMTP
            Get
                ' The getter hands back the stored instance, not a copy, so changing a property on
                ' the returned object changes this object as well.
                Return Me.sMTPField
            End Get
            Set
                Me.sMTPField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property MAPI() As csDtoSystemEmailMAPI
            Get
                Return Me.mAPIField
            End Get
            Set
                Me.mAPIField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property POP() As csDtoSystemEmailPOP
            Get
                Return Me.pOPField
            End Get
            Set
                Me.pOPField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LOTUS() As csDtoSystemEmailLOTUS
            Get
                Return Me.lOTUSField
            End Get
            Set
                Me.lOTUSField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoSystemSerialisation
        
        ''' <summary>
        ''' Like the other classes here, each property is a direct field read or write. ModeDemo,
        ''' ModeDeveloper and IsInvalid are independent Booleans, so nothing stops several from
        ''' being True together, and consumers must decide which one wins.
        ''' </summary>
        Private licenseeField As String
        
        Private licenseeNoField As String
        
        ''' <summary>
        ''' Date is a value type and is never Nothing. An unset field holds Date.MinValue, midnight
        ''' at the start of year 1, and the serializer writes it like any real date. As a result, a
        ''' missing expiry and that earliest date look the same after a round trip, and a missing
        ''' element on read also yields Date.MinValue.
        ''' </summary>
        Private expiryDateField As Date
        
        Private softwareSupplierField As String
        
        Private modeDemoField As Boolean
        
        Private modeDeveloperField As Boolean
        
        ''' <summary>
        ''' IsInvalid defaults to False, so an object built with New and never filled in reads as
        ''' not invalid.
        ''' </summary>
        Private isInvalidField As Boolean
        
        '''<remarks/>
        Public Property Licensee() As String
            Get
                Return Me.licenseeField
            End Get
            Set
                ' Licensee and LicenseeNo are strings and are kept verbatim, so a number such as
                ' 007 keeps its leading zeros; converting it to an Integer would turn it into 7.
                Me.licenseeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property LicenseeNo() As String
            Get
                Return Me.licenseeNoField
            End Get
            Set
                Me.licenseeNoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ExpiryDate() As Date
            Get
                Return Me.expiryDateField
            End Get
            Set
                Me.expiryDateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SoftwareSupplier() As String
            Get
                Return Me.softwareSupplierField
            End Get
            Set
                Me.softwareSupplierField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ModeDemo() As Boolean
            Get
                Return Me.modeDemoField
            End Get
            Set
                Me.modeDemoField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ModeDeveloper() As Boolean
            Get
                Return Me.modeDeveloperField
            End Get
            Set
                Me.modeDeveloperField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property IsInvalid() As Boolean
            Get
                Return Me.isInvalidField
            End Get
            Set
                Me.isInvalidField = value
            End Set
        End Property
    End Class
    
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoStoreServerList
        
        ''' <summary>
        ''' csDtoStoreServerList wraps a single array. With no XmlElement or XmlArray attribute,
        ''' XmlSerializer writes Item as one wrapper element holding one child per entry, each named
        ''' csDtoStoreServerItem. Nothing leaves the wrapper out and an empty array writes an empty
        ''' wrapper; on read, an empty wrapper gives a zero-length array and a missing one leaves
        ''' Nothing.
        ''' </summary>
        Private itemField() As csDtoStoreServerItem
        
        '''<remarks/>
        Public Property Item() As csDtoStoreServerItem()
            Get
                ' The getter returns the stored array, not a copy, so writing to an element of the
                ' result changes this list in place. Because arrays have a fixed length, assigning
                ' a new array through the setter is the only way to add or remove entries.
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoStoreServerItem
        
        ''' <summary>
        ''' csDtoStoreServerItem is a row made of a Group and Code pair, one Integer and four text
        ''' slots. The class gives the slots no meaning and does not check that Group and Code pairs
        ''' are unique within a list, so duplicates survive serialization unchanged.
        ''' </summary>
        Private groupField As String
        
        Private codeField As String
        
        ''' <summary>
        ''' DataInteger defaults to 0 and is always written, since an Integer cannot be Nothing; a
        ''' reader cannot tell an explicit 0 from one never set.
        ''' </summary>
        Private dataIntegerField As Integer
        
        ''' <summary>
        ''' Each DataText slot is independent. A slot left as Nothing is dropped from the XML and
        ''' comes back as Nothing, not as an empty string.
        ''' </summary>
        Private dataText1Field As String
        
        Private dataText2Field As String
        
        Private dataText3Field As String
        
        Private dataText4Field As String
        
        '''<remarks/>
        Public Property Group() As String
            Get
                Return Me.groupField
            End Get
            Set
                ' Group and Code keep case and surrounding spaces exactly as assigned, because
                ' nothing here trims or normalizes them.
                Me.groupField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataInteger() As Integer
            Get
                Return Me.dataIntegerField
            End Get
            Set
                Me.dataIntegerField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataText1() As String
            Get
                Return Me.dataText1Field
            End Get
            Set
                Me.dataText1Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataText2() As String
            Get
                Return Me.dataText2Field
            End Get
            Set
                Me.dataText2Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataText3() As String
            Get
                Return Me.dataText3Field
            End Get
            Set
                Me.dataText3Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataText4() As String
            Get
                Return Me.dataText4Field
            End Get
            Set
                Me.dataText4Field = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupHierarchyListItem
        
        ''' <summary>
        ''' csDtoLookupHierarchyListItem describes one node. Nothing here checks that a ParentID
        ''' matches another item's ID, or that Depth agrees with the chain of parents. Both ID and
        ''' ParentID default to 0, so an item whose parent was never set carries ParentID 0, exactly
        ''' like one deliberately given 0.
        ''' </summary>
        Private categoryField As LS_LOOKUP_HIERARCHY_ITEM_CATEGORY
        
        Private filterCodeField As String
        
        Private idField As Integer
        
        ''' <summary>
        ''' Depth is a Short, with range -32768 to 32767. Under Option Strict Off, assigning an
        ''' Integer such as 40000 compiles; with integer overflow checks on, as by default, it then
        ''' fails at run time with an OverflowException instead of wrapping.
        ''' </summary>
        Private depthField As Short
        
        Private parentIDField As Integer
        
        Private parentCodeField As String
        
        Private childCodeField As String
        
        ''' <summary>
        ''' Value holds the node's strings and is written as a Value element with one string child
        ''' per entry. No length is required, so code that reads it by position must check Length,
        ''' and Value is Nothing when the element was absent.
        ''' </summary>
        Private valueField() As String
        
        '''<remarks/>
        Public Property Category() As LS_LOOKUP_HIERARCHY_ITEM_CATEGORY
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FilterCode() As String
            Get
                Return Me.filterCodeField
            End Get
            Set
                Me.filterCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ID() As Integer
            Get
                Return Me.idField
            End Get
            Set
                ' Any Integer is accepted, including negatives and an ID already used by another
                ' item in the same list.
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Depth() As Short
            Get
                Return Me.depthField
            End Get
            Set
                Me.depthField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ParentID() As Integer
            Get
                Return Me.parentIDField
            End Get
            Set
                Me.parentIDField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ParentCode() As String
            Get
                Return Me.parentCodeField
            End Get
            Set
                Me.parentCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ChildCode() As String
            Get
                Return Me.childCodeField
            End Get
            Set
                Me.childCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Value() As String()
            Get
                ' The stored array itself is returned, so changing an element of the result
                ' changes this item without going through the setter.
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupDateReportingCodeItem
        
        ''' <summary>
        ''' csDtoLookupDateReportingCodeItem pairs a Code with a Date. DateValue cannot be Nothing,
        ''' so a code given no date still carries Date.MinValue and is written with that value.
        ''' </summary>
        Private codeField As String
        
        Private dateValueField As Date
        
        '''<remarks/>
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DateValue() As Date
            Get
                Return Me.dateValueField
            End Get
            Set
                Me.dateValueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupDateReportingCodeList
        
        ''' <summary>
        ''' No index or uniqueness rule exists for these items, so finding an entry by Code means
        ''' scanning the array, and the first match may not be the only one.
        ''' </summary>
        Private itemField() As csDtoLookupDateReportingCodeItem
        
        '''<remarks/>
        Public Property Item() As csDtoLookupDateReportingCodeItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupDateCurrentItem
        
        ''' <summary>
        ''' csDtoLookupDateCurrentItem keeps three separate Integer offsets for day, month and year,
        ''' each defaulting to 0. Nothing here applies them or bounds them, so an offset of 40 days
        ''' or -3 years is stored as given, and 0 cannot be told apart from unset.
        ''' </summary>
        Private offsetDayField As Integer
        
        Private offsetMonthField As Integer
        
        Private offsetYearField As Integer
        
        ''' <summary>
        ''' ReportingPeriodCode is independent of the offsets; either may be set without the other.
        ''' </summary>
        Private reportingPeriodCodeField As String
        
        '''<remarks/>
        Public Property OffsetDay() As Integer
            Get
                Return Me.offsetDayField
            End Get
            Set
                Me.offsetDayField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property OffsetMonth() As Integer
            Get
                Return Me.offsetMonthField
            End Get
            Set
                Me.offsetMonthField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property OffsetYear() As Integer
            Get
                Return Me.offsetYearField
            End Get
            Set
                Me.offsetYearField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ReportingPeriodCode() As String
            Get
                Return Me.reportingPeriodCodeField
            End Get
            Set
                Me.reportingPeriodCodeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupDateCurrent
        
        ''' <summary>
        ''' csDtoLookupDateCurrent groups a ShowTime flag, a selection mode and the offset items.
        ''' ShowTime defaults to False and SelectionMode to the enum's zero value, so an object
        ''' built without setting them is serialized with those values rather than leaving them out.
        ''' </summary>
        Private showTimeField As Boolean
        
        Private selectionModeField As LS_LOOKUP_DATE_SELECTION
        
        ''' <summary>
        ''' Item may hold any number of offset entries, including none, or be Nothing; the class
        ''' does not tie the count to SelectionMode.
        ''' </summary>
        Private itemField() As csDtoLookupDateCurrentItem
        
        '''<remarks/>
        Public Property ShowTime() As Boolean
            Get
                Return Me.showTimeField
            End Get
            Set
                Me.showTimeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SelectionMode() As LS_LOOKUP_DATE_SELECTION
            Get
                Return Me.selectionModeField
            End Get
            Set
                Me.selectionModeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Item() As csDtoLookupDateCurrentItem()
            Get
                ' The returned array is the one held here, so replacing one of its elements
                ' changes this object directly.
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupPeriodReportingCodeList
        
        Private itemField() As csDtoLookupPeriodReportingCodeItem
        
        '''<remarks/>
        Public Property Item() As csDtoLookupPeriodReportingCodeItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupPeriodCalTypeItem
        
        ''' <summary>
        ''' csDtoLookupPeriodCalTypeItem pairs a Code with a Description and three visibility flags.
        ''' Each flag is a separate Boolean defaulting to False, so an item built without setting
        ''' them reports all three as not visible.
        ''' </summary>
        Private codeField As String
        
        Private descriptionField As String
        
        Private plus1VisibleField As Boolean
        
        Private plus2VisibleField As Boolean
        
        Private plus3VisibleField As Boolean
        
        ''' <summary>
        ''' This SelectionMode uses LS_LOOKUP_PERIOD_SELECTION, a different enum from the one on
        ''' csDtoLookupDateCurrent. Under Option Strict Off, assigning one to the other compiles
        ''' implicitly through the underlying number, which copies the number but not necessarily
        ''' the same member.
        ''' </summary>
        Private selectionModeField As LS_LOOKUP_PERIOD_SELECTION
        
        '''<remarks/>
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Plus1Visible() As Boolean
            Get
                Return Me.plus1VisibleField
            End Get
            Set
                Me.plus1VisibleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Plus2Visible() As Boolean
            Get
                Return Me.plus2VisibleField
            End Get
            Set
                Me.plus2VisibleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Plus3Visible() As Boolean
            Get
                Return Me.plus3VisibleField
            End Get
            Set
                Me.plus3VisibleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SelectionMode() As LS_LOOKUP_PERIOD_SELECTION
            Get
                Return Me.selectionModeField
            End Get
            Set
                Me.selectionModeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupPeriodCalTypeList
        
        Private itemField() As csDtoLookupPeriodCalTypeItem
        
        '''<remarks/>
        Public Property Item() As csDtoLookupPeriodCalTypeItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupPeriodCurrent
        
        ''' <summary>
        ''' csDtoLookupPeriodCurrent carries a period range as separate numbers and display strings.
        ''' Nothing checks that FromValue is not above ToValue, or that either lies within
        ''' MaxPeriods. FromValueDisplay and ToValueDisplay are stored text the class never
        ''' recomputes: after FromValue changes from 3 to 5, the display string still shows whatever
        ''' was set for 3 until a caller updates it.
        ''' </summary>
        Private maxPeriodsField As Short
        
        Private currentPeriodField As Integer
        
        ''' <summary>
        ''' AllowZeroPeriods is only carried as data. This class does not enforce it against
        ''' FromValue, ToValue or CurrentPeriod, all of which default to 0 anyway.
        ''' </summary>
        Private allowZeroPeriodsField As Boolean
        
        Private fromValueField As Integer
        
        Private toValueField As Integer
        
        Private fromValueDisplayField As String
        
        Private toValueDisplayField As String
        
        ''' <summary>
        ''' CalType is a free string. Nothing here checks that it matches the Code of an entry in
        ''' the CalTypes list held by csDtoLookupPeriodList.
        ''' </summary>
        Private calTypeField As String
        
        ''' <summary>
        ''' Plus1 and Plus2 default to 0 and are always written, so a reader cannot tell 0 from
        ''' unset.
        ''' </summary>
        Private plus1Field As Integer
        
        Private plus2Field As Integer
        
        Private reportingPeriodCodeField As String
        
        '''<remarks/>
        Public Property MaxPeriods() As Short
            Get
                Return Me.maxPeriodsField
            End Get
            Set
                ' MaxPeriods is a Short, so values above 32767 fail on assignment. CurrentPeriod
                ' is an Integer, so it can hold a number such as 40000 that MaxPeriods could never
                ' hold.
                Me.maxPeriodsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CurrentPeriod() As Integer
            Get
                Return Me.currentPeriodField
            End Get
            Set
                Me.currentPeriodField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property AllowZeroPeriods() As Boolean
            Get
                Return Me.allowZeroPeriodsField
            End Get
            Set
                Me.allowZeroPeriodsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FromValue() As Integer
            Get
                Return Me.fromValueField
            End Get
            Set
                Me.fromValueField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ToValue() As Integer
            Get
                Return Me.toValueField
            End Get
            Set
                Me.toValueField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property FromValueDisplay() As String
            Get
                Return Me.fromValueDisplayField
            End Get
            Set
                Me.fromValueDisplayField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ToValueDisplay() As String
            Get
                Return Me.toValueDisplayField
            End Get
            Set
                Me.toValueDisplayField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CalType() As String
            Get
                Return Me.calTypeField
            End Get
            Set
                Me.calTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Plus1() As Integer
            Get
                Return Me.plus1Field
            End Get
            Set
                Me.plus1Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Plus2() As Integer
            Get
                Return Me.plus2Field
            End Get
            Set
                Me.plus2Field = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ReportingPeriodCode() As String
            Get
                Return Me.reportingPeriodCodeField
            End Get
            Set
                Me.reportingPeriodCodeField = value
            End Set
        End Property
    End Class
    
    
    
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupColumnList
        
        ''' <summary>
        ''' csDtoLookupColumnList can be referenced through Columns by more than one list object.
        ''' XmlSerializer does not preserve shared references and writes the columns once per
        ''' reference, so an instance shared in memory becomes separate copies after a round trip.
        ''' </summary>
        Private itemField() As csDtoLookupColumnItem
        
        '''<remarks/>
        Public Property Item() As csDtoLookupColumnItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupHierarchyList
        Inherits Global.Agora.WS.Admin.Agora.Alrivik.csDtoLookupList
        
        ''' <summary>
        ''' csDtoLookupHierarchyList extends csDtoLookupList with a current position, a default
        ''' filter code, column definitions and the node array. CurrentIndex is not clamped when
        ''' Item changes. For example, after a 10-element array is replaced by a 3-element one, a
        ''' stored CurrentIndex of 7 no longer points at an element, and indexing Item with it
        ''' throws IndexOutOfRangeException.
        ''' </summary>
        Private currentIndexField As Integer
        
        ''' <summary>
        ''' Nothing here checks DefaultFilterCode against the FilterCode of any item in Item.
        ''' </summary>
        Private defaultFilterCodeField As String
        
        ''' <summary>
        ''' Columns and Item are set separately. If code pairs each item's Value entries with
        ''' columns by position, it must handle arrays whose lengths differ from the column count,
        ''' since nothing here makes them match.
        ''' </summary>
        Private columnsField As csDtoLookupColumnList
        
        Private itemField() As csDtoLookupHierarchyListItem
        
        '''<remarks/>
        Public Property CurrentIndex() As Integer
            Get
                Return Me.currentIndexField
            End Get
            Set
                Me.currentIndexField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DefaultFilterCode() As String
            Get
                Return Me.defaultFilterCodeField
            End Get
            Set
                Me.defaultFilterCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Columns() As csDtoLookupColumnList
            Get
                Return Me.columnsField
            End Get
            Set
                Me.columnsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Item() As csDtoLookupHierarchyListItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupDateList
        Inherits Global.Agora.WS.Admin.Agora.Alrivik.csDtoLookupList
        
        ''' <summary>
        ''' csDtoLookupDateList adds a current-date description and its reporting codes to the base
        ''' list. XmlSerializer writes base-class members before these. Both references start as
        ''' Nothing, so an instance built with New has neither element until they are assigned.
        ''' </summary>
        Private currentField As csDtoLookupDateCurrent
        
        Private reportingCodesField As csDtoLookupDateReportingCodeList
        
        '''<remarks/>
        Public Property Current() As csDtoLookupDateCurrent
            Get
                Return Me.currentField
            End Get
            Set
                Me.currentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ReportingCodes() As csDtoLookupDateReportingCodeList
            Get
                Return Me.reportingCodesField
            End Get
            Set
                Me.reportingCodesField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupPeriodValueList
        Inherits Global.Agora.WS.Admin.Agora.Alrivik.csDtoLookupList
        
        ''' <summary>
        ''' csDtoLookupPeriodValueList is itself a csDtoLookupList and also appears as ValueList
        ''' inside csDtoLookupPeriodList. A period list can therefore carry a second base-list
        ''' object nested within it; the two are separate instances, and nothing keeps their base
        ''' members in step.
        ''' </summary>
        Private itemField() As csDtoLookupPeriodValueItem
        
        '''<remarks/>
        Public Property Item() As csDtoLookupPeriodValueItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupPeriodList
        Inherits Global.Agora.WS.Admin.Agora.Alrivik.csDtoLookupList
        
        ''' <summary>
        ''' csDtoLookupPeriodList combines four parts, each Nothing until set and omitted from the
        ''' XML while Nothing. Readers must null-check Current before using its range, and CalTypes
        ''' before matching Current.CalType against a Code.
        ''' </summary>
        Private currentField As csDtoLookupPeriodCurrent
        
        Private calTypesField As csDtoLookupPeriodCalTypeList
        
        Private reportingCodesField As csDtoLookupPeriodReportingCodeList
        
        Private valueListField As csDtoLookupPeriodValueList
        
        '''<remarks/>
        Public Property Current() As csDtoLookupPeriodCurrent
            Get
                Return Me.currentField
            End Get
            Set
                Me.currentField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CalTypes() As csDtoLookupPeriodCalTypeList
            Get
                Return Me.calTypesField
            End Get
            Set
                Me.calTypesField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ReportingCodes() As csDtoLookupPeriodReportingCodeList
            Get
                Return Me.reportingCodesField
            End Get
            Set
                Me.reportingCodesField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property ValueList() As csDtoLookupPeriodValueList
            Get
                Return Me.valueListField
            End Get
            Set
                Me.valueListField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupFixedList
        Inherits Global.Agora.WS.Admin.Agora.Alrivik.csDtoLookupList
        
        ''' <summary>
        ''' csDtoLookupFixedList shares member names with csDtoLookupHierarchyList, but the two are
        ''' related only through the base class. An instance of one cannot be cast to the other, and
        ''' code handling both must branch on the type.
        ''' </summary>
        Private currentIndexField As Integer
        
        Private defaultFilterCodeField As String
        
        Private columnsField As csDtoLookupColumnList
        
        Private itemField() As csDtoLookupFixedListItem
        
        '''<remarks/>
        Public Property CurrentIndex() As Integer
            Get
                ' As in the hierarchy list, CurrentIndex is a plain Integer that is never checked
                ' against the length of Item.
                Return Me.currentIndexField
            End Get
            Set
                Me.currentIndexField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DefaultFilterCode() As String
            Get
                Return Me.defaultFilterCodeField
            End Get
            Set
                Me.defaultFilterCodeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Columns() As csDtoLookupColumnList
            Get
                Return Me.columnsField
            End Get
            Set
                Me.columnsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Item() As csDtoLookupFixedListItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupDynamicList
        Inherits Global.Agora.WS.Admin.Agora.Alrivik.csDtoLookupList
        
        ''' <summary>
        ''' PartialListState and PartialListVisible are two independent Booleans, both False by
        ''' default. The class does not require one when the other is set, and does not check Item's
        ''' length against either.
        ''' </summary>
        Private partialListStateField As Boolean
        
        Private partialListVisibleField As Boolean
        
        Private columnsField As csDtoLookupColumnList
        
        Private itemField() As csDtoLookupDynamicListItem
        
        '''<remarks/>
        Public Property PartialListState() As Boolean
            Get
                Return Me.partialListStateField
            End Get
            Set
                Me.partialListStateField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property PartialListVisible() As Boolean
            Get
                Return Me.partialListVisibleField
            End Get
            Set
                Me.partialListVisibleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Columns() As csDtoLookupColumnList
            Get
                Return Me.columnsField
            End Get
            Set
                Me.columnsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Item() As csDtoLookupDynamicListItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupSelectionItem
        
        ''' <summary>
        ''' csDtoLookupSelectionItem wraps only a string array, so each selection is a row of
        ''' strings. An entry whose Value is Nothing is still written as a csDtoLookupSelectionItem
        ''' element, just with no Value child.
        ''' </summary>
        Private valueField() As String
        
        '''<remarks/>
        Public Property Value() As String()
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookupSelectionList
        
        ''' <summary>
        ''' Nothing prevents the same row from appearing twice, and the array order is kept through
        ''' serialization, so entries come back in the order they were stored.
        ''' </summary>
        Private itemField() As csDtoLookupSelectionItem
        
        '''<remarks/>
        Public Property Item() As csDtoLookupSelectionItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoLookup
        
        ''' <summary>
        ''' csDtoLookup ties a lookup's settings to its data. Category, SelectionMode and DataType
        ''' are enums, each defaulting to its zero value, and nothing here checks them against each
        ''' other or against the kind of object held in Details.
        ''' </summary>
        Private categoryField As LS_LOOKUP_CATEGORY
        
        Private titleField As String
        
        Private selectionModeField As LS_LOOKUP_SELECT_MODE
        
        Private dataTypeField As LS_LOOKUP_DATATYPE
        
        ''' <summary>
        ''' CodePath is stored as an unparsed string; this class does not split, trim or validate
        ''' it.
        ''' </summary>
        Private codePathField As String
        
        ''' <summary>
        ''' Value is the lookup's own string array, separate from SelectionList. The class does not
        ''' keep the two consistent, so code that changes one must update the other if both are read
        ''' later.
        ''' </summary>
        Private valueField() As String
        
        Private selectionListField As csDtoLookupSelectionList
        
        ''' <summary>
        ''' Details is typed as the base csDtoLookupList, so it can hold an instance of any of the
        ''' six classes here that inherit it. XmlSerializer can write a derived instance here only
        ''' if that derived type is known to the serializer; otherwise it throws
        ''' InvalidOperationException.
        ''' </summary>
        Private detailsField As csDtoLookupList
        
        '''<remarks/>
        Public Property Category() As LS_LOOKUP_CATEGORY
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set
                Me.titleField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SelectionMode() As LS_LOOKUP_SELECT_MODE
            Get
                Return Me.selectionModeField
            End Get
            Set
                Me.selectionModeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property DataType() As LS_LOOKUP_DATATYPE
            Get
                Return Me.dataTypeField
            End Get
            Set
                Me.dataTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property CodePath() As String
            Get
                Return Me.codePathField
            End Get
            Set
                Me.codePathField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Value() As String()
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property SelectionList() As csDtoLookupSelectionList
            Get
                Return Me.selectionListField
            End Get
            Set
                Me.selectionListField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property Details() As csDtoLookupList
            Get
                ' The stored object is returned as its base type. DirectCast to the wrong derived
                ' class throws InvalidCastException, while TryCast returns Nothing, so test the
                ' run-time type with TypeOf ... Is before using derived members.
                Return Me.detailsField
            End Get
            Set
                Me.detailsField = value
            End Set
        End Property
    End Class
    
End Namespace
