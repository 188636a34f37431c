' Specializes the abstract lookup list for dates by adding the current date setting and a list of
' reporting codes. It inherits Dummy, which the serializer writes before these two members.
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
Public Class csDtoLookupDateList
    Inherits csDtoLookupList
    
    ''' <summary>
    ''' Both members are independent references. Nothing here ties a code in ReportingCodes to the
    ''' reporting period codes carried in Current's items.
    ''' </summary>
    Private currentField As csDtoLookupDateCurrent
    
    Private reportingCodesField As csDtoLookupDateReportingCodeList
    
    Public Property Current() As csDtoLookupDateCurrent
        Get
            Return Me.currentField
        End Get
        Set
            Me.currentField = value
        End Set
    End Property
    
    Public Property ReportingCodes() As csDtoLookupDateReportingCodeList
        Get
            Return Me.reportingCodesField
        End Get
        Set
            Me.reportingCodesField = value
        End Set
    End Property
End Class
End Namespace
