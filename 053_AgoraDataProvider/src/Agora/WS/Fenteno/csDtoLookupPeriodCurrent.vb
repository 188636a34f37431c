' Carries the current state of a period lookup: a maximum period count, a current period, a
' from/to range in numeric and display form, a calendar type code, Plus1 and Plus2, and a
' reporting period code. Every member is a plain field. The class keeps no link between the
' numbers and their display strings and checks no ordering or range.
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
Public Class csDtoLookupPeriodCurrent
    
    ''' <summary>
    ''' Short caps MaxPeriods at 32767. With Option Strict Off, assigning 40000 from an Integer
    ''' compiles but throws OverflowException at run time.
    ''' </summary>
    Private maxPeriodsField As Short
    
    Private currentPeriodField As Integer
    
    Private allowZeroPeriodsField As Boolean
    
    ''' <summary>
    ''' The class does not order FromValue and ToValue, so From 12 with To 3 is kept as is, and any
    ''' check is left to the caller.
    ''' </summary>
    Private fromValueField As Integer
    
    Private toValueField As Integer
    
    ''' <summary>
    ''' The display strings are set separately and are not derived from the numbers. Changing
    ''' FromValue therefore leaves FromValueDisplay stale until it is set too.
    ''' </summary>
    Private fromValueDisplayField As String
    
    Private toValueDisplayField As String
    
    Private calTypeField As String
    
    ''' <summary>
    ''' Plus1 and Plus2 are plain Integers that default to 0. The calendar type items carry three
    ''' Plus visibility flags, but this class holds only two values and links neither to those
    ''' flags.
    ''' </summary>
    Private plus1Field As Integer
    
    Private plus2Field As Integer
    
    Private reportingPeriodCodeField As String
    
    Public Property MaxPeriods() As Short
        Get
            Return Me.maxPeriodsField
        End Get
        Set
            Me.maxPeriodsField = value
        End Set
    End Property
    
    Public Property CurrentPeriod() As Integer
        Get
            Return Me.currentPeriodField
        End Get
        Set
            Me.currentPeriodField = value
        End Set
    End Property
    
    Public Property AllowZeroPeriods() As Boolean
        Get
            Return Me.allowZeroPeriodsField
        End Get
        Set
            Me.allowZeroPeriodsField = value
        End Set
    End Property
    
    Public Property FromValue() As Integer
        Get
            Return Me.fromValueField
        End Get
        Set
            Me.fromValueField = value
        End Set
    End Property
    
    Public Property ToValue() As Integer
        Get
            Return Me.toValueField
        End Get
        Set
            Me.toValueField = value
        End Set
    End Property
    
    Public Property FromValueDisplay() As String
        Get
            Return Me.fromValueDisplayField
        End Get
        Set
            Me.fromValueDisplayField = value
        End Set
    End Property
    
    Public Property ToValueDisplay() As String
        Get
            Return Me.toValueDisplayField
        End Get
        Set
            Me.toValueDisplayField = value
        End Set
    End Property
    
    Public Property CalType() As String
        Get
            Return Me.calTypeField
        End Get
        Set
            Me.calTypeField = value
        End Set
    End Property
    
    Public Property Plus1() As Integer
        Get
            Return Me.plus1Field
        End Get
        Set
            Me.plus1Field = value
        End Set
    End Property
    
    Public Property Plus2() As Integer
        Get
            Return Me.plus2Field
        End Get
        Set
            Me.plus2Field = value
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
