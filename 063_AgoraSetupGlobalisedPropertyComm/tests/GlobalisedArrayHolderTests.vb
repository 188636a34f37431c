Imports System.ComponentModel
Imports NUnit.Framework
Imports Agora.Setup.GlobalisedProperty.Common

''' <summary>
''' Each test reads and writes through the holder's property descriptors, as a property grid would,
''' and then checks the wrapped objects directly.
''' </summary>
<TestFixture>
Public Class GlobalisedArrayHolderTests

    ''' <summary>An object shown in the property grid, describing itself as the setup objects do.</summary>
    Public Class Item
        Implements ICustomTypeDescriptor
        Public Property Language As String
        Public Property MaxRows As Integer
        Public Property Codes As Integer()
        ''' <summary>
        ''' Each TypeDescriptor call passes True so that it ignores this ICustomTypeDescriptor
        ''' implementation, which keeps these members from calling back into themselves without end.
        ''' </summary>
        Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
            Return TypeDescriptor.GetAttributes(Me, True)
        End Function
        Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
            Return TypeDescriptor.GetClassName(Me, True)
        End Function
        Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
            Return TypeDescriptor.GetComponentName(Me, True)
        End Function
        Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
            Return TypeDescriptor.GetConverter(Me, True)
        End Function
        ''' <summary>
        ''' The tests need no events, default property or editor, so these return Nothing or an
        ''' empty collection.
        ''' </summary>
        Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
            Return Nothing
        End Function
        Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
            Return Nothing
        End Function
        Public Function GetEditor(editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
            Return Nothing
        End Function
        Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return EventDescriptorCollection.Empty
        End Function
        Public Function GetEvents(attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
            Return EventDescriptorCollection.Empty
        End Function
        Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return TypeDescriptor.GetProperties(Me, True)
        End Function
        Public Function GetProperties(attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
            Return TypeDescriptor.GetProperties(Me, attributes, True)
        End Function
        ''' <summary>
        ''' Returning Me makes any descriptor from GetProperties read and write this same instance.
        ''' </summary>
        Public Function GetPropertyOwner(pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
            Return Me
        End Function
    End Class

    ''' <summary>
    ''' Checks how the holder merges several objects: a value they all share is shown, a differing
    ''' one is not, and a write reaches every object.
    ''' </summary>
    <Test>
    Public Sub SharedValuesShowAndAnEditWritesEveryObject()
        ' Both items have Language "EN" but MaxRows 10 and 20, so only Language agrees.
        Dim a As New Item With {.Language = "EN", .MaxRows = 10}
        Dim b As New Item With {.Language = "EN", .MaxRows = 20}
        Dim holder As New GlobalisedArrayHolder(New Object() {a, b})
        Dim props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(holder)
        Assert.AreEqual("EN", props("Language").GetValue(holder))
        ' MaxRows differs between the two items (10 versus 20), so the holder is expected to
        ' report Nothing.
        Assert.IsNull(props("MaxRows").GetValue(holder))
        ' A single SetValue on the holder should write 50 into both a and b.
        props("MaxRows").SetValue(holder, 50)
        Assert.AreEqual(50, a.MaxRows)
        Assert.AreEqual(50, b.MaxRows)
        ' After the write both items hold 50, so the values now agree and the holder reports 50.
        Assert.AreEqual(50, props("MaxRows").GetValue(holder))
    End Sub

    <Test>
    Public Sub EqualArraysShowAsTheSharedValue()
        ' The two Codes arrays are separate instances with the same elements, so the holder must
        ' compare contents for the value to count as shared.
        Dim holder As New GlobalisedArrayHolder(New Object() {New Item With {.Codes = {1, 2, 3}}, New Item With {.Codes = {1, 2, 3}}})
        ' NUnit's AreEqual compares the arrays element by element.
        Assert.AreEqual({1, 2, 3}, TypeDescriptor.GetProperties(holder)("Codes").GetValue(holder))
    End Sub

End Class
