/*
 * Lets a derived object present its public properties to designers such as a property grid through
 * ICustomTypeDescriptor, with each property wrapped in a GlobalisedPropertyDescriptor. Nearly
 * every member forwards to TypeDescriptor with noCustomTypeDesc set to true, which reads the
 * object's own metadata without calling back into these methods. The wrapped property list is
 * built on the first GetProperties call of either overload and cached for the life of the
 * instance, and attribute filters are ignored. GetPropertyOwner returns the wrapper itself, so the
 * wrapped descriptors read and write the properties declared on the derived class.
 */
namespace Agora.Setup.UserRemoteWrapper
{
    using System.ComponentModel;
    using System;
    using System.Reflection;

    using Agora.Setup;
    using Agora.Engine;

    public class GlobalisedWrapper : ICustomTypeDescriptor
    {
        /// <summary>
        /// Cached wrapped descriptors; null until the first GetProperties call and then shared by
        /// both overloads.
        /// </summary>
        private PropertyDescriptorCollection _globalisedProperties;

		public AttributeCollection GetAttributes()
		{
			return TypeDescriptor.GetAttributes(this, true);
		}
        
		public string GetClassName()
		{
			return TypeDescriptor.GetClassName(this, true);
		}

		public string GetComponentName()
		{
			return TypeDescriptor.GetComponentName(this, true);
		}

		public TypeConverter GetConverter()
		{
			return TypeDescriptor.GetConverter(this, true);
		}

		public EventDescriptor GetDefaultEvent()
		{
			return TypeDescriptor.GetDefaultEvent(this, true);
		}

		public PropertyDescriptor GetDefaultProperty()
		{
			return TypeDescriptor.GetDefaultProperty(this, true);
		}

		public object GetEditor(Type editorBaseType)
		{
			return TypeDescriptor.GetEditor(this, editorBaseType,true);
		}

		public EventDescriptorCollection GetEvents(Attribute[] attributes)
		{
			// The attribute filter is ignored; this returns the same events as the overload
			// without arguments.
			return TypeDescriptor.GetEvents(this,true);
		}

		public EventDescriptorCollection GetEvents()
		{
			return TypeDescriptor.GetEvents(this,true);
		}
        
		public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
		{
            if (_globalisedProperties == null)
            {
			    // Passing true reads the class's declared properties, such as Password and
			    // RemoteGroup on UserRemoteItemWrapper, instead of recursing into this method.
			    PropertyDescriptorCollection p = TypeDescriptor.GetProperties(this, true);
                // A null array yields an empty collection that still accepts Add.
                _globalisedProperties = new PropertyDescriptorCollection(null);
                foreach (PropertyDescriptor pd in p)
                {
                    _globalisedProperties.Add(new GlobalisedPropertyDescriptor(pd));
                }
            }
            return _globalisedProperties;
		}

		public PropertyDescriptorCollection GetProperties()
		{
            if (_globalisedProperties == null)
            {
                PropertyDescriptorCollection p = TypeDescriptor.GetProperties(this, true);
                _globalisedProperties = new PropertyDescriptorCollection(null);
                foreach (PropertyDescriptor pd in p)
                {
                    _globalisedProperties.Add(new GlobalisedPropertyDescriptor(pd));
                }
            }
            return _globalisedProperties;
		}
		
		public object GetPropertyOwner(PropertyDescriptor pd)
		{
			return this;
		}
    }

    internal class GlobalisedPropertyDescriptor : PropertyDescriptor
    {

        /// <summary>
        /// Descriptor that every override below forwards to.
        /// </summary>
        private PropertyDescriptor _baseDesc;

        /// <summary>
        /// The base constructor copies the name and attributes from baseDescriptor, which
        /// DisplayName and Category below read.
        /// </summary>
        public GlobalisedPropertyDescriptor(PropertyDescriptor baseDescriptor) : base(baseDescriptor)
        {
            _baseDesc = baseDescriptor;
        }

        public override bool CanResetValue(Object component)
        {
            return _baseDesc.CanResetValue(component);
        }

        public override Type ComponentType
        {
            get { return _baseDesc.ComponentType; }
        }

        public override Object GetValue(Object component)
        {
            return _baseDesc.GetValue(component);
        }

        public override bool IsReadOnly
        {
            get { return _baseDesc.IsReadOnly; }
        }

        public override Type PropertyType
        {
            get { return _baseDesc.PropertyType; }
        }

        public override void ResetValue(Object component)
        {
            _baseDesc.ResetValue(component);
        }

        public override void SetValue(Object component, Object value)
        {
            _baseDesc.SetValue(component, value);
        }

        public override bool ShouldSerializeValue(object component)
        {
            return _baseDesc.ShouldSerializeValue(component);
        }

        public override string DisplayName
        {
			get { return base.DisplayName; }
        }
        
        public override string Category
        {
            get { return base.Category; }
        }
    }
}
