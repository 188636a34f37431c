' Abstract base for all lookup list shapes. The XmlInclude attributes register the six subclasses,
' so the serializer can read and write a member of this type as any of them and mark the concrete
' type with xsi:type. A new subclass needs its own XmlInclude here, or serializing it through the
' base type throws.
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
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupDynamicList)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupFixedList)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupHierarchyList)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupPeriodList)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupPeriodValueList)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupDateList))>  _
Public MustInherit Class csDtoLookupList
    
    ''' <summary>
    ''' This is the only base member. Every subclass inherits it, and it is written before the
    ''' subclass's own elements.
    ''' </summary>
    Private dummyField As Integer
    
    Public Property Dummy() As Integer
        Get
            Return Me.dummyField
        End Get
        Set
            Me.dummyField = value
        End Set
    End Property
End Class
End Namespace
