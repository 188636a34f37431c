' Specializes the lookup list for periods by combining the current period state, the calendar
' types, the reporting codes and a period value list. ValueList is itself a lookup list subclass,
' so a period value list can travel nested here or on its own as a lookup's Details.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Agora.WS.Fenteno
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLookupPeriodList
    Inherits csDtoLookupList
    
    Private currentField As csDtoLookupPeriodCurrent
    
    Private calTypesField As csDtoLookupPeriodCalTypeList
    
    Private reportingCodesField As csDtoLookupPeriodReportingCodeList
    
    ''' <summary>
    ''' Typed as the concrete subclass, so no xsi:type is needed here. It still carries its
    ''' inherited Dummy element, and Nothing omits the whole block.
    ''' </summary>
    Private valueListField As csDtoLookupPeriodValueList
    
    Public Property Current() As csDtoLookupPeriodCurrent
        Get
            Return Me.currentField
        End Get
        Set
            Me.currentField = value
        End Set
    End Property
    
    Public Property CalTypes() As csDtoLookupPeriodCalTypeList
        Get
            Return Me.calTypesField
        End Get
        Set
            Me.calTypesField = value
        End Set
    End Property
    
    Public Property ReportingCodes() As csDtoLookupPeriodReportingCodeList
        Get
            Return Me.reportingCodesField
        End Get
        Set
            Me.reportingCodesField = value
        End Set
    End Property
    
    Public Property ValueList() As csDtoLookupPeriodValueList
        Get
            Return Me.valueListField
        End Get
        Set
            Me.valueListField = value
        End Set
    End Property
End Class
End Namespace
