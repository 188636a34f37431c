/*
 * Exposes an object's properties to property grids through a custom type descriptor that wraps
 * each reflected property in a GlobalisedPropertyDescriptor. Every ICustomTypeDescriptor member
 * except the property lookups passes straight to TypeDescriptor with the flag set to true, which
 * reads the class's own metadata without calling back into this descriptor. The property
 * collection is built on first request and cached in a field, so both GetProperties overloads
 * return the same instance for the wrapper's lifetime. The wrapped descriptors pass all value
 * access through to the reflected ones.
 */
using System;
using System.ComponentModel;
using System.Reflection;
using Agora.Gateway;
using Agora.Engine;


namespace Agora.Setup.UserWrapper
{
    public class GlobalisedWrapper : ICustomTypeDescriptor
    {
        /// <summary>
        /// Built by whichever GetProperties overload runs first and reused afterwards; null means
        /// it has not been built yet.
        /// </summary>
        private PropertyDescriptorCollection _globalisedProperties = null ;
        
        #region ICustomTypeDescriptor Members

        public AttributeCollection GetAttributes()
        {
            return TypeDescriptor.GetAttributes(this , true);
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
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }

        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            // The attribute filter is not applied, so this returns the same events as the
            // parameterless overload.
            return TypeDescriptor.GetEvents(this, true);
        }

        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this,true);
        }

        /// <summary>
        /// The attribute filter is not applied here either; both overloads fill and return the same
        /// cached collection unchanged.
        /// </summary>
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
         {

             if (_globalisedProperties == null)
             {
                 //获得原始的数据绑定字段
                 PropertyDescriptorCollection  orgProps = TypeDescriptor.GetProperties(this, true);
                 // Passing null gives an empty, writable collection, which the loop fills in the
                 // order the reflected properties come back.
                 _globalisedProperties = new PropertyDescriptorCollection(null);
                 foreach (PropertyDescriptor prop in orgProps)
                 {
                     _globalisedProperties.Add(new GlobalisedPropertyDescriptor(prop));
                 }
             }

             return _globalisedProperties;
         }

        public PropertyDescriptorCollection GetProperties()
        {
            if (_globalisedProperties == null)
            {
                //获得原始的数据绑定字段
                PropertyDescriptorCollection orgProps = TypeDescriptor.GetProperties(this, true);
                _globalisedProperties = new PropertyDescriptorCollection(null);
                foreach (PropertyDescriptor prop in orgProps)
                {
                    _globalisedProperties.Add(new GlobalisedPropertyDescriptor(prop));
                }
            }

            return _globalisedProperties;
        }

        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            // Property values live on this wrapper itself, so the grid reads and writes them here.
            return this;
        }

        #endregion
    }

    /// <summary>
    /// The base constructor copies the name and attributes of the wrapped descriptor, and every
    /// value and type query below is forwarded to that descriptor.
    /// </summary>
    internal class GlobalisedPropertyDescriptor : PropertyDescriptor
    {
        private PropertyDescriptor _baseDesc = null;

        #region 构造函数

        public GlobalisedPropertyDescriptor(PropertyDescriptor baseDescriptor) : 
            base(baseDescriptor)
        {
            // Kept so the overrides can reach the original reflection-based get and set logic.
            _baseDesc = baseDescriptor;
        }
     
        #endregion

        #region 重载基类属性
        public override bool CanResetValue(object component)
        {
            return _baseDesc.CanResetValue(component);
        }

        public override Type ComponentType
        {
            get { return _baseDesc.ComponentType; }
        }

        public override object GetValue(object component)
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

        public override void ResetValue(object component)
        {
            _baseDesc.ResetValue(component);
        }

        public override void SetValue(object component, object value)
        {
            _baseDesc.SetValue(component, value); 
        }

        public override bool ShouldSerializeValue(object component)
        {
            return _baseDesc.ShouldSerializeValue(component);
        }
        #endregion

        #region 重新实现DisplayName属性和Category属性

        //重载DisplayName
        public override string DisplayName
        {
            // Returns the base value, which comes from the name and attributes copied from the
            // wrapped descriptor.
            get 
            {
                return base.DisplayName;
            }
        }

        //重载Category
        public override string Category
        {
            // Returns the base value, taken from the copied attributes in the same way.
            get
            {
                return base.Category;
            }
        }
        #endregion
    }
}
