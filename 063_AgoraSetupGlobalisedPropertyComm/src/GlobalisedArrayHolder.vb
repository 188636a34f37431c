Imports System.ComponentModel

''' <summary>
''' Holds a list of ICustomTypeDescriptors. <seealso cref="ICustomTypeDescriptor"/>
''' <example>
''' Two complex prperties, A and B, contain int[] (int arrays)
''' A.Array =[1,2,3]
''' B.Array=[1,1000,3]
''' With a GlobalisedArrayHolder  (array[0]) equals (array[1])
''' so a newly item  is added to the GlobalisedArrayHolder with a modified value, so that array[2]=5; Now A.Array[2]=5;
'''    A and B arrays both;   equals to array[0]
''' </example>
''' </summary>
''' <remarks></remarks>
Public Class GlobalisedArrayHolder
	Implements ICustomTypeDescriptor

	Private mObjects As New List(Of ICustomTypeDescriptor)()

	Public ReadOnly Property Objects() As List(Of ICustomTypeDescriptor)
		Get
			Return mObjects
		End Get
	End Property

	Private globalizedProps As PropertyDescriptorCollection

	Public Sub New()

	End Sub

	Public Sub New(ByVal objects() As Object)
		For Each o In objects
			Dim c = TryCast(o, ICustomTypeDescriptor)
			If c Is Nothing Then
				Throw New Exception("Cannot add object " & o.GetType().FullName & " because it does not implement interface ComponentModel.ICustomTypeDescriptor")
			End If

			mObjects.Add(c)
		Next
	End Sub

	Public Sub Add(ByVal value As ICustomTypeDescriptor)
		mObjects.Add(value)
	End Sub

	Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
		' Passing True skips this class's own ICustomTypeDescriptor members, so the
		' TypeDescriptor call cannot loop back into this method.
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

	Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
		Return TypeDescriptor.GetDefaultEvent(Me, True)
	End Function

	Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
		Return TypeDescriptor.GetDefaultProperty(Me, True)
	End Function

	Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
		Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
	End Function

	Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
		Return TypeDescriptor.GetEvents(Me, True)
	End Function

	Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
		Return TypeDescriptor.GetEvents(Me, attributes, True)
	End Function

	Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
		' The result is cached on the first call and never rebuilt, so objects added later
		' through Add or Objects do not change the shared property set. At least one object
		' must be present before the first call.
		If globalizedProps Is Nothing Then
			'First collect all the properties
			Dim properties As Dictionary(Of PropertyDescriptor, GlobalizedArrayTypeDescriptor) = Nothing

			Dim props As PropertyDescriptorCollection
			For Each item In mObjects
				' False lets each item's own ICustomTypeDescriptor supply its properties.
				props = TypeDescriptor.GetProperties(item, False)
				' The first object seeds the set. Each later object narrows it to the
				' descriptors it also has, so only properties shared by every object remain.
				If properties Is Nothing Then

					properties = New Dictionary(Of PropertyDescriptor, GlobalizedArrayTypeDescriptor)
					For Each p As PropertyDescriptor In props
						properties.Add(p, New GlobalizedArrayTypeDescriptor(p))
					Next
				Else
					' Removals are collected and applied after the loop because removing keys
					' while enumerating the dictionary throws InvalidOperationException.
					Dim toBeRemoved As New List(Of PropertyDescriptor)
					For Each p In properties.Keys
						If props.Contains(p) Then
							' The object's own descriptor is recorded so that values for that
							' object's type are read and written through it.
							properties(p).Add(props(props.IndexOf(p)))
						Else
							toBeRemoved.Add(p)
						End If
					Next

					For Each p In toBeRemoved
						properties.Remove(p)
					Next
				End If
			Next


			Dim pdlist As New List(Of GlobalizedArrayTypeDescriptor)(properties.Values)
			globalizedProps = New PropertyDescriptorCollection(pdlist.ToArray())
		End If

		Return globalizedProps
	End Function

	Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
		' This overload shares the same cache as GetProperties(), so whichever runs first
		' decides the set. The attributes filter is ignored once the cache exists.
		If globalizedProps Is Nothing Then
			'First collect all the properties
			Dim properties As Dictionary(Of PropertyDescriptor, GlobalizedArrayTypeDescriptor) = Nothing

			Dim props As PropertyDescriptorCollection
			For Each item In mObjects
				props = TypeDescriptor.GetProperties(item, attributes, False)
				If properties Is Nothing Then

					properties = New Dictionary(Of PropertyDescriptor, GlobalizedArrayTypeDescriptor)
					For Each p As PropertyDescriptor In props
						properties.Add(p, New GlobalizedArrayTypeDescriptor(p))
					Next
				Else
					Dim toBeRemoved As New List(Of PropertyDescriptor)
					For Each p In properties.Keys
						If props.Contains(p) Then
							properties(p).Add(props(props.IndexOf(p)))
						Else
							toBeRemoved.Add(p)
						End If
					Next

					For Each p In toBeRemoved
						properties.Remove(p)
					Next
				End If
			Next


			Dim pdlist As New List(Of GlobalizedArrayTypeDescriptor)(properties.Values)
			globalizedProps = New PropertyDescriptorCollection(pdlist.ToArray())
		End If

		Return globalizedProps
	End Function

	Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
		' The grid then passes this holder back to the descriptors' GetValue and SetValue,
		' which spread the call over every object.
		Return Me
	End Function
End Class

''' <summary>
''' Holds a list of PropertyDescritor  from mulptile instances of the same type.
''' Set/get the value of the PropertyDescripor to all the instances 
''' </summary>
''' <remarks></remarks>
Public Class GlobalizedArrayTypeDescriptor
	Inherits PropertyDescriptor
	Private rm As Resources.ResourceManager
	Private basedesc As PropertyDescriptor
	Private baseDescs As New Dictionary(Of Type, PropertyDescriptor)
	''' <summary>
	''' Creates a new instance from the basedescriptor.
	''' </summary>
	''' <param name="basedescriptor"></param>
	''' <remarks></remarks>
	Public Sub New(ByVal basedescriptor As PropertyDescriptor)
		MyBase.New(basedescriptor)
		basedesc = basedescriptor
		' The seed descriptor is the first entry. It is also the fallback used by the
		' non-holder paths.
		baseDescs.Add(basedescriptor.ComponentType, basedescriptor)
	End Sub
	''' <summary>
	''' Adds a PropertyDescriptor
	''' </summary>
	''' <param name="basedescriptor"></param>
	''' <remarks></remarks>
	Public Sub Add(ByVal basedescriptor As PropertyDescriptor)
		' Only the first descriptor seen for each component type is kept. Later ones for the
		' same type are ignored.
		If Not (baseDescs.ContainsKey(basedescriptor.ComponentType)) Then
			baseDescs.Add(basedescriptor.ComponentType, basedescriptor)
		End If
	End Sub
	''' <summary>
	''' Gets the basedesc.Type
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property ComponentType() As System.Type
		Get
			' This reports the seed descriptor's type even when the objects are of different
			' types.
			Return basedesc.ComponentType
		End Get
	End Property
	''' <summary>
	''' Gets the value for an component
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetValue2(ByVal subobject As Object) As Object
		' Lookup order is the exact runtime type, then the seed descriptor's component type,
		' then any registered type the object derives from. If nothing matches, the result is
		' Nothing.
		If baseDescs.ContainsKey(subobject.GetType()) Then
			Return baseDescs(subobject.GetType()).GetValue(subobject)
		End If
		If basedesc.ComponentType.IsAssignableFrom(subobject.GetType()) Then
			Return basedesc.GetValue(subobject)
		End If

		For Each te In baseDescs.Keys
			If te.IsAssignableFrom(subobject.GetType()) Then
				Return baseDescs(te).GetValue(subobject)
			End If
		Next

		Return Nothing
	End Function
	''' <summary>
	''' Gets the value shared by all the elements of the list
	''' </summary>
	''' <param name="component"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function GetValue(ByVal component As Object) As Object
		Dim holder As GlobalisedArrayHolder = TryCast(component, GlobalisedArrayHolder)
		If holder Is Nothing Then
			Return basedesc.GetValue(component)
		End If
		' The holder must hold at least one object. The first object's value is the reference
		' every other value is compared with.
		Dim v As Object = GetValue2(holder.Objects(0))
		For Each item In holder.Objects
			Dim v2 As Object = GetValue2(item)
			' One-dimensional arrays are compared element by element, so two separate arrays
			' holding 1,2,3 count as equal. Other values use Object.Equals.
			If Not ValuesEqual(v2, v) Then
				' Any disagreement yields Nothing, which the grid shows as an empty value.
				Return Nothing
			End If

		Next
		Return v
	End Function

	Private Shared Function ValuesEqual(ByVal a As Object, ByVal b As Object) As Boolean
		Dim a1 As Array = TryCast(a, Array)
		Dim b1 As Array = TryCast(b, Array)
		If a1 Is Nothing OrElse b1 Is Nothing OrElse a1.Rank <> 1 OrElse b1.Rank <> 1 Then
			Return Equals(a, b)
		End If
		If a1.Length <> b1.Length Then
			Return False
		End If
		For i As Integer = 0 To a1.Length - 1
			If Not Equals(a1.GetValue(i), b1.GetValue(i)) Then
				Return False
			End If
		Next
		Return True
	End Function
	''' <summary>
	''' Returns basedesc.IsReadOnly.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property IsReadOnly() As Boolean
		Get
			Return basedesc.IsReadOnly
		End Get
	End Property
	''' <summary>
	''' Return the type of the property
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property PropertyType() As System.Type
		Get
			Return basedesc.PropertyType
		End Get
	End Property
	''' <summary>
	''' Reset the value for the property for a component
	''' </summary>
	''' <param name="subobject"></param>
	''' <remarks></remarks>
	Private Sub ResetValue2(ByVal subobject As Object)

		' Each check returns after its call, so an object is reset once, by the first match.
		If baseDescs.ContainsKey(subobject.GetType()) Then
			baseDescs(subobject.GetType()).ResetValue(subobject)
			Return
		End If
		If basedesc.ComponentType.IsAssignableFrom(subobject.GetType()) Then
			basedesc.ResetValue(subobject)
			Return
		End If

		For Each te In baseDescs.Keys

			If te.IsAssignableFrom(subobject.GetType()) Then
				baseDescs(te).ResetValue(subobject)
				Return
			End If
		Next


	End Sub
	''' <summary>
	''' Resets the value for the property in all the component
	''' </summary>
	''' <param name="component"></param>
	''' <remarks></remarks>
	Public Overrides Sub ResetValue(ByVal component As Object)
		Dim holder As GlobalisedArrayHolder = TryCast(component, GlobalisedArrayHolder)
		If holder Is Nothing Then
			basedesc.ResetValue(component)
		Else
			For Each item In holder.Objects
				ResetValue2(item)
			Next
		End If
	End Sub

	''' <summary>
	''' Set the value for the property for a component
	''' </summary>
	''' <param name="subobject"></param>
	''' <param name="value"></param>
	''' <remarks></remarks>
	Private Sub SetValue2(ByVal subobject As Object, ByVal value As Object)
		' As in ResetValue2, each check returns after its call, so an object receives the
		' value once, through the first match.
		If baseDescs.ContainsKey(subobject.GetType()) Then
			baseDescs(subobject.GetType()).SetValue(subobject, value)
			Return
		End If
		If basedesc.ComponentType.IsAssignableFrom(subobject.GetType()) Then
			basedesc.SetValue(subobject, value)
			Return
		End If

		For Each te In baseDescs.Keys

			If te.IsAssignableFrom(subobject.GetType()) Then
				baseDescs(te).SetValue(subobject, value)
				Return
			End If
		Next

	End Sub
	''' <summary>
	''' Sets the value for the property for all the component
	''' </summary>
	''' <param name="component"></param>
	''' <param name="value"></param>
	''' <remarks></remarks>
	Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
		Dim holder As GlobalisedArrayHolder = TryCast(component, GlobalisedArrayHolder)
		If holder Is Nothing Then
			basedesc.SetValue(component, value)
		Else
			For Each item In holder.Objects
				' Every object is written in list order. An exception from one object's setter
				' stops the loop and leaves later objects unchanged.
				SetValue2(item, value)
			Next
		End If
	End Sub
	''' <summary>
	''' A component should be serialized if basedesc.ShouldSerialize(component) is true
	''' </summary>
	''' <param name="subobject"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function ShouldSerializeValue2(ByVal subobject As Object) As Boolean
		If baseDescs.ContainsKey(subobject.GetType()) Then
			Return baseDescs(subobject.GetType()).ShouldSerializeValue(subobject)
		End If
		If basedesc.ComponentType.IsAssignableFrom(subobject.GetType()) Then
			basedesc.ShouldSerializeValue(subobject)
		End If

		For Each te In baseDescs.Keys

			If te.IsAssignableFrom(subobject.GetType()) Then
				Return baseDescs(te).ShouldSerializeValue(subobject)
			End If
		Next
		Return False


	End Function
	''' <summary>
	''' Return true if all of the element in the list should be serialized
	''' </summary>
	''' <param name="component"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
		Dim holder As GlobalisedArrayHolder = TryCast(component, GlobalisedArrayHolder)
		If holder Is Nothing Then
			Return basedesc.ShouldSerializeValue(component)
		End If
		' Every object is consulted, and any object that should not be serialized makes the
		' result False. With an empty holder the function returns False.
		For Each item In holder.Objects
			If Not ShouldSerializeValue2(item) Then
				Return False
			End If
		Next
		Return holder.Objects.Count > 0
	End Function

	Private Function CanResetValue2(ByVal subobject As Object) As Boolean
		If baseDescs.ContainsKey(subobject.GetType()) Then
			Return baseDescs(subobject.GetType()).CanResetValue(subobject)
		End If
		If basedesc.ComponentType.IsAssignableFrom(subobject.GetType()) Then
			basedesc.CanResetValue(subobject)
		End If

		For Each te In baseDescs.Keys

			If te.IsAssignableFrom(subobject.GetType()) Then
				Return baseDescs(te).CanResetValue(subobject)
			End If
		Next
		Return False
	End Function
	''' <summary>
	''' Return true if all of the element in the list can be reseted
	''' </summary>
	''' <param name="component"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
		Dim holder As GlobalisedArrayHolder = TryCast(component, GlobalisedArrayHolder)
		If holder Is Nothing Then
			Return basedesc.CanResetValue(component)
		End If

		' As in ShouldSerializeValue, every object is consulted, and an empty holder
		' gives False.
		For Each item In holder.Objects
			If Not CanResetValue2(item) Then
				Return False
			End If

		Next
		Return holder.Objects.Count > 0
	End Function

	''' <summary>
	''' Gets the decription of the property
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property Description() As String

		Get
			Dim t As String = ""
			If t = "" Then
				t = basedesc.Description
			End If

			Return t
		End Get
	End Property
	''' <summary>
	''' Gets the display name of the proeprty.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property DisplayName() As String

		Get
			Dim t As String = ""
			If t = "" Then
				t = basedesc.DisplayName
			End If
			Return t

		End Get
	End Property
	''' <summary>
	''' Gets the category  of the ptoperty.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Overrides ReadOnly Property Category() As String

		Get
			Dim cat As String
			cat = basedesc.Category

			Return cat

		End Get
	End Property

End Class
