' Holds one current-date entry as day, month and year offsets plus a reporting period code. The
' type itself does not apply the offsets to any date.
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
Public Class csDtoLookupDateCurrentItem
    
    ''' <summary>
    ''' The three offsets are signed Integers with no range check, so values such as a day offset of
    ''' -1 or 400 are stored unchanged. All three default to 0 and are always serialized.
    ''' </summary>
    Private offsetDayField As Integer
    
    Private offsetMonthField As Integer
    
    Private offsetYearField As Integer
    
    ''' <summary>
    ''' Nothing leaves this element out.
    ''' </summary>
    Private reportingPeriodCodeField As String
    
    Public Property OffsetDay() As Integer
        Get
            Return Me.offsetDayField
        End Get
        Set
            Me.offsetDayField = value
        End Set
    End Property
    
    Public Property OffsetMonth() As Integer
        Get
            Return Me.offsetMonthField
        End Get
        Set
            Me.offsetMonthField = value
        End Set
    End Property
    
    Public Property OffsetYear() As Integer
        Get
            Return Me.offsetYearField
        End Get
        Set
            Me.offsetYearField = value
        End Set
    End Property
    
    Public Property ReportingPeriodCode() As String
        Get
            Return Me.reportingPeriodCodeField
        End Get
        Set
            Me.reportingPeriodCodeField = value
        End Set
    End Property
End Class
End Namespace
