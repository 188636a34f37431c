/*
 * Adapts profile data objects for display and editing in a Windows Forms property grid. Plain
 * wrappers expose fields of a DTO as properties whose setters write straight back into that DTO,
 * and they nest through ExpandableObjectConverter. For arrays of options and limits, a wrapper
 * hands its array to a custom type descriptor. That descriptor builds one PropertyDescriptor per
 * shown element the first time the grid asks. Each of those descriptors borrows its type and
 * read-only flag from a placeholder property on the wrapper, and reads and writes its element by
 * index through the wrapper's public array field.
 */
using System;
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel;
using Agora.Engine;
using Agora.CommonUI;
using Agora.Gateway;


namespace Agora.Setup.ProfileWrapper
{
    #region Profile application option type descriptor / wrapper / property descriptor goodness...

    /// <summary>
    /// Exposes one element of a bool array as a grid row. The component it receives must be a
    /// ProfileApplicationOptionsWrapper, because GetValue and SetValue cast to that type and index
    /// its _options array with _index.
    /// </summary>
    internal class ProfileApplicationOptionsDescriptor : PropertyDescriptor
    {
        /// <summary>
        /// Template descriptor whose type, read-only flag, reset and serialization answers this
        /// descriptor reuses. Passing it to the base constructor also copies its name and
        /// attributes.
        /// </summary>
        PropertyDescriptor _baseDesc;
        int _index;

        string _category;
        string _desc;

        public ProfileApplicationOptionsDescriptor(PropertyDescriptor baseDescriptor ,int index, string description, string category) :
            base(baseDescriptor)
        {
            _baseDesc = baseDescriptor;
            _index = index;
            _desc = description;
            _category = category;
        }

        public override string Name
        {
            // Built from description plus category with spaces removed, so the same description in
            // two categories yields two names; e.g. "Allow Edit" in "Main" gives "AllowEditMain".
            get { return (_desc + _category).Replace(" ", "");}
        }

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
            // The value is read live from the wrapper's array, so the grid always shows the
            // current element rather than a copy taken when the row was built.
            return ((ProfileApplicationOptionsWrapper)component)._options[_index];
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

        /// <summary>
        /// Convert.ToBoolean accepts a bool or strings such as "True" or "false". A value it cannot
        /// convert throws back to the caller, and the array is left unchanged.
        /// </summary>
        public override void SetValue(object component, object value)
        {
            ((ProfileApplicationOptionsWrapper)component)._options[_index] = Convert.ToBoolean(value);
        }

        public override bool ShouldSerializeValue(object component)
        {
            return _baseDesc.ShouldSerializeValue(component);
        }

        public override string DisplayName
        {
            get
            {
                return _desc;
            }
        }

        public override string Category
        {
            get
            {
                return _category;
            }
        }

    }

    /// <summary>
    /// Holds the bool array by reference, so changes made through its descriptors land in the
    /// caller's array.
    /// </summary>
    internal class ProfileApplicationOptionsWrapper : ProfileApplicationOptionsTypeDescriptor
    {
        /// <summary>
        /// Returns true and ignores assignment. The value shown for each option comes from
        /// _options, not from this property.
        /// </summary>
        public bool Option
        { 
            get { return true; }
            set { }
        }
        //The object itself, not just a wrapper
        public bool[] _options;
        /// <summary>
        /// Kept alongside the array and passed with it to setOptions.
        /// </summary>
        private UserProfile _prof;
        
        public ProfileApplicationOptionsWrapper(bool[] options, UserProfile prof)
        {
            _options = options;
            _prof = prof;

            // setOptions comes from the base type descriptor and receives the same array instance,
            // so the wrapper and its base share one array.
            setOptions(options, prof);
        }
    }

    #endregion


    #region User Profile Wrapper

    /// <summary>
    /// This Object wraps the csDtoUserProfileItem object so we can display it in the property grid
    /// </summary>
    internal class ProfileItemWrapper : GlobalisedWrapper 
    {
        /// <summary>
        /// Wrapped DTO. Description reads and writes it directly, so grid edits change this object.
        /// </summary>
        private csDtoUserProfileItem _profile;
        private ProfileSettingsWrapper _profileSettings;

        public string Description 
        {
            get {return _profile.Description;}
            set { _profile.Description = value; }
        }

        /// <summary>
        /// ExpandableObjectConverter makes the grid show Settings as a node that opens into its own
        /// properties, instead of a single text cell.
        /// </summary>
        [TypeConverter(typeof(ExpandableObjectConverter))]
        public ProfileSettingsWrapper Settings
        {
            get {return _profileSettings;}
            set { _profileSettings = value; }
        }

        public ProfileItemWrapper(csDtoUserProfileItem profile) : base()

        {
            _profile = profile;
            // The settings wrapper is built once here from the DTO's Settings. Replacing it later
            // through the Settings setter does not change _profile.Settings.
            _profileSettings = new ProfileSettingsWrapper(_profile.Settings);
        }
    }
    /// <summary>
    /// This object wraps the array of "User Profile Settings" so that we can display correct
    /// values for the Product settings. 
    /// </summary>
    internal class ProfileAlriVikettingsWrapper : GlobalisedWrapper 
    {
        /// <summary>
        /// Product item. The Code and Description setters write into it directly.
        /// </summary>
        private csDtoUserProfileProductItem _alriVikettings;


        public string Code 
        {
            get {return _alriVikettings.Code;}
            set { _alriVikettings.Code = value; }
        }

        public string Description
        {
            get {return _alriVikettings.Description;}
            set { _alriVikettings.Description = value; }
        }

        public ProfileAlriVikettingsWrapper(csDtoUserProfileProductItem settings) : base()
        {

            _alriVikettings = settings;
        }
    }

    /// <summary>
    /// This Object wraps the csDtoUserProfileSettingsItem object so we can display it in the property grid
    /// </summary>
    internal class ProfileSettingsWrapper : GlobalisedWrapper
    {
        private csDtoUserProfileSettingsItem _settings;
        ProfileAlriVikettingsWrapper[] _alrivik;

        public ProfileAlriVikettingsWrapper[] Alrivik 
        {
            get {return _alrivik;}
            // Replacing the array only changes what the grid shows; the product items held in
            // _settings are untouched.
            set { _alrivik = value; }
        }

        /// <summary>
        /// settings, its Products and Products.Item must be non-null, because the array length is
        /// read before the loop runs.
        /// </summary>
        public ProfileSettingsWrapper(csDtoUserProfileSettingsItem settings) : base()
        {
            _settings = settings;

            // Builds one wrapper per product item, in the same order. An empty product array gives
            // an empty Alrivik array.
            _alrivik = new ProfileAlriVikettingsWrapper[settings.Products.Item.Length];
            for(int i=0; i < settings.Products.Item.Length; i++)
            {
                _alrivik[i] = new ProfileAlriVikettingsWrapper(settings.Products.Item[i]);
            }
        }
    }
    #endregion



    #region Wrapper and Type Descriptor Code for Product Options...

    /// <summary>
    /// Supplies the grid with one bool row per product option instead of this class's reflected
    /// properties. setOptionsList must run before the first GetProperties call, because building
    /// the rows reads _options and _groups.
    /// </summary>
    internal class ProfileFentenoOptionsTypeDescriptor : ICustomTypeDescriptor
    {
        /// <summary>
        /// Built once and then cached. After that the set of rows stays fixed even if the arrays
        /// change, although values are still read live by index.
        /// </summary>
        PropertyDescriptorCollection _properties;
        csDtoUserProfileProductOptionsItem[] _options;
        csDtoUserProfileProductOptionGroupsItem[] _groups;

        public void setOptionsList(csDtoUserProfileProductOptionsItem[] options, csDtoUserProfileProductOptionGroupsItem[] groups)
        {
            _options = options;
            _groups = groups;
        }

        //Implement interface functions.
        public AttributeCollection GetAttributes()
        {
            // Passing true as noCustomTypeDesc makes TypeDescriptor use plain reflection on this
            // class. Without it, TypeDescriptor would call back into these same methods and
            // recurse.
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
        public PropertyDescriptor
           GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }
        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }
        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            // The attribute filter is not applied here, so both overloads return the same event
            // set.
            return TypeDescriptor.GetEvents(this, true);
        }
        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }

        //This function is what populates the Property Grid with options.
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            // The attributes argument plays no part; the same cached collection is returned for
            // any filter.
            if (_properties == null)
            {
                // Get the collection of properties
                PropertyDescriptorCollection baseProps = TypeDescriptor.GetProperties(this, true);

                // baseProps comes from reflection over the runtime type. On
                // ProfileFentenoOptionsWrapper the only public property is Option, so baseProps[0]
                // is that bool property and every row takes its bool type from it. If there were
                // no public property, baseProps[0] would throw.
                _properties = new PropertyDescriptorCollection(null);

                // One descriptor is created per option and keyed by its position i, so descriptor
                // i always refers to _options[i].
                for (int i = 0; i < _options.Length; i++)
                {
                    string groupName = "";
                    // Linear search for the first group whose ID equals the option's GroupID. An
                    // option whose GroupID matches the second group's ID is shown under that
                    // group's Description; with no match the category stays empty.
                    foreach (csDtoUserProfileProductOptionGroupsItem group in _groups)
                    {
                        if (group.ID == _options[i].GroupID)
                        {
                            groupName = group.Description;
                            break;
                        }
                    }

                    _properties.Add(new ProfileFentenoOptionsPropertyDescriptor(baseProps[0], i, _options[i].Description, groupName));
                }
            }

            return _properties;
        }

        //This function is overloaded
        public PropertyDescriptorCollection GetProperties()
        {
            // Same build as the filtered overload, sharing the _properties cache, so whichever
            // overload runs first builds the rows.
            if (_properties == null)
            {
                // Get the collection of properties
                PropertyDescriptorCollection baseProps = TypeDescriptor.GetProperties(this, true);

                _properties = new PropertyDescriptorCollection(null);

                for (int i = 0; i < _options.Length; i++)
                {
                    string groupName = "";
                    foreach (csDtoUserProfileProductOptionGroupsItem group in _groups)
                    {
                        if (group.ID == _options[i].GroupID)
                        {
                            groupName = group.Description;
                            break;
                        }
                    }

                    _properties.Add(new ProfileFentenoOptionsPropertyDescriptor(baseProps[0], i, _options[i].Description, groupName));
                }
            }

            return _properties;
        }

        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            // Returning this makes the grid pass the wrapper itself to each descriptor's GetValue
            // and SetValue, which cast it to the concrete wrapper type.
            return this;
        }


    }

    /// <summary>
    /// Maps one grid row to the State of one product option item in the wrapper's array.
    /// </summary>
    internal class ProfileFentenoOptionsPropertyDescriptor : PropertyDescriptor
    {
        PropertyDescriptor _baseDesc;
        int _index;

        string _desc;
        string _group;

        public ProfileFentenoOptionsPropertyDescriptor(PropertyDescriptor baseDescriptor, int index, string desc, string groupName) :
            base(baseDescriptor)
        {
            _baseDesc = baseDescriptor;
            _index = index;
            _desc = desc;
            _group = groupName;
        }

        public override string Name
        {
            // Uses the description with spaces removed; e.g. "Show Totals" gives "ShowTotals".
            get { return _desc.Replace(" ", ""); }
        }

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
            // Read live from the wrapper's array, so the grid shows the State currently held in
            // the DTO item.
            return ((ProfileFentenoOptionsWrapper)component)._options[_index].State;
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

        /// <summary>
        /// Besides storing the converted State, this sets StateUpdate so an edited option can be
        /// told apart from untouched ones. Both writes go into the caller's option item.
        /// </summary>
        public override void SetValue(object component, object value)
        {
            ((ProfileFentenoOptionsWrapper)component)._options[_index].State = Convert.ToBoolean(value);
            ((ProfileFentenoOptionsWrapper)component)._options[_index].StateUpdate = true;
        }

        public override bool ShouldSerializeValue(object component)
        {
            return _baseDesc.ShouldSerializeValue(component);
        }

        public override string DisplayName
        {
            get
            {

                return _desc;
            }
        }

        public override string Category
        {
            get
            {
                return _group;
            }
        }

    }

    //Wrapper for the array.  
    internal class ProfileFentenoOptionsWrapper : ProfileFentenoOptionsTypeDescriptor
    {
        /// <summary>
        /// Returns false and discards assignments. As the only public property of this type, it is
        /// what the base descriptor picks as baseProps[0], giving every option row the bool type.
        /// </summary>
        public bool Option 
        { 
            get { return false; }
            set { }
        }

        /// <summary>
        /// Public so the descriptors can index it. It holds the caller's array itself, so edits
        /// change the caller's option items.
        /// </summary>
        public csDtoUserProfileProductOptionsItem[] _options;

        public ProfileFentenoOptionsWrapper(csDtoUserProfileProductOptionsItem[] settings, csDtoUserProfileProductOptionGroupsItem[] groups)
        {
            _options = settings;
            // Gives the base type descriptor the same array plus the groups. This must happen
            // before the grid first asks for properties.
            setOptionsList(settings, groups);            
        }

    }

    #endregion

    #region Wrapper and Type Descriptor for Transaction Limits.

    /// <summary>
    /// Presents selected entries of an int array as grid rows. setTransactionList must be called
    /// before the first GetProperties call.
    /// </summary>
    internal class ProfileFentenoTransactionLimitTypeDescriptor : ICustomTypeDescriptor
    {
        PropertyDescriptorCollection _properties;
        int[] _limits;

        public void setTransactionList(int[] options)
        {
            _limits = options;
        }

        //Implement interface functions.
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
        public PropertyDescriptor
           GetDefaultProperty()
        {
            return TypeDescriptor.GetDefaultProperty(this, true);
        }
        public object GetEditor(Type editorBaseType)
        {
            return TypeDescriptor.GetEditor(this, editorBaseType, true);
        }
        public EventDescriptorCollection GetEvents(Attribute[] attributes)
        {
            return TypeDescriptor.GetEvents(this, true);
        }
        public EventDescriptorCollection GetEvents()
        {
            return TypeDescriptor.GetEvents(this, true);
        }

        //This function is what populates the Property Grid with options.
        public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
        {
            if (_properties == null)
            {
                // Get the collection of properties
                PropertyDescriptorCollection baseProps = TypeDescriptor.GetProperties(this, true);

                // On ProfileFentenoTransactionLimitWrapper the only public property is Limit, so
                // baseProps[0] gives every limit row the int type.
                _properties = new PropertyDescriptorCollection(null);

                for (int i = 0; i < _limits.Length; i++)
                {
                    // Only positions 1 and 3 become rows. For example, a four-element array
                    // {a,b,c,d} shows b as "General" and d as "Cube", and a two-element array
                    // shows only position 1.
                    if (i == 1 || i == 3)
                    {
                        _properties.Add(new ProfileFentenoTransactionLimitDescriptor(baseProps[0], i));
                    }
                }
            }
                
            return _properties;
        }

        //This function is overloaded
        public PropertyDescriptorCollection GetProperties()
        {
            // Shares the _properties cache with the filtered overload, so the rows are built once
            // whichever overload is called first.
            if (_properties == null)
            {
                // Get the collection of properties
                PropertyDescriptorCollection baseProps = TypeDescriptor.GetProperties(this, true);

                _properties = new PropertyDescriptorCollection(null);

                for (int i = 0; i < _limits.Length; i++)
                {
                    if (i == 1 || i == 3)
                    {
                        _properties.Add(new ProfileFentenoTransactionLimitDescriptor(baseProps[0], i));
                    }
                }
            }



            return _properties;
        }

        public object GetPropertyOwner(PropertyDescriptor pd)
        {
            return this;
        }

    }

    /// <summary>
    /// Each instance stands for _limits[_index] of the wrapper it is given, and casts the component
    /// to that wrapper type.
    /// </summary>
    internal class ProfileFentenoTransactionLimitDescriptor : PropertyDescriptor
    {
        PropertyDescriptor _baseDesc;
        int _index;

        public ProfileFentenoTransactionLimitDescriptor(PropertyDescriptor baseDescriptor, int index)
            :
            base(baseDescriptor)
        {
            _baseDesc = baseDescriptor;
            _index = index;
        }

        public override string Name
        {
            // Derived from DisplayName, so index 1 gives "General" and index 3 gives "Cube".
            get { return DisplayName.Replace(" ", ""); }
        }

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
            return ((ProfileFentenoTransactionLimitWrapper)component)._limits[_index];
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

        /// <summary>
        /// Convert.ToInt32 turns numeric strings or other numbers into an int. Text that is not a
        /// number, or a value outside the int range, throws, and the stored limit is left
        /// unchanged.
        /// </summary>
        public override void SetValue(object component, object value)
        {
            ((ProfileFentenoTransactionLimitWrapper)component)._limits[_index] = Convert.ToInt32(value);
        }

        public override bool ShouldSerializeValue(object component)
        {
            return _baseDesc.ShouldSerializeValue(component);
        }

        //Currently we disregard everything apart from 1 and 3
        public override string DisplayName
        {
            get
            {
                switch (_index)
                {
                    case 1:
                        return "General";
                    case 2:
                        return "";
                    case 3:
                        return "Cube";
                    default:
                        return "";
                }
            }
        }

        public override string Category
        {
            get
            {
                // Empty, so the limit rows carry no named category.
                return "";
            }
        }

    }



    internal class ProfileFentenoTransactionLimitWrapper : ProfileFentenoTransactionLimitTypeDescriptor
    {
        /// <summary>
        /// The caller's array itself; SetValue writes new limits straight into it.
        /// </summary>
        public int[] _limits;

        /// <summary>
        /// Fixed at 0 with a setter that discards input. As the only public property of this type,
        /// it supplies the int type that each limit row reuses.
        /// </summary>
        public int Limit 
        {
            get { return 0; }
            set { }
        }

        public ProfileFentenoTransactionLimitWrapper(int[] limits)
        {
            _limits = limits;
            setTransactionList(limits);
        }

    }

    #endregion

    #region Wrapper Code for Fenteno User Mapping...
    /// <summary>
    /// Exposes a product user mapping's fields as grid properties. Each setter writes straight into
    /// the mapping DTO: UserId is backed by UserCode, and Other and Password are backed by the
    /// Additional fields.
    /// </summary>
    internal class ProfileFentenoUserMappingWrapper : GlobalisedWrapper
    {
        private csDtoUserProfileProductMappingItem _mappingSettings;

        public string UserId
        {
            get { return _mappingSettings.UserCode;}
            set { _mappingSettings.UserCode = value; }
        }

        public string Username
        {
            get { return _mappingSettings.UserName; }
            set { _mappingSettings.UserName = value; }
        }

        public string Other
        {
            get { return _mappingSettings.AdditionalOther; }
            set { _mappingSettings.AdditionalOther = value; }
        }

        public bool SecurityEnabled
        {
            get { return _mappingSettings.SecurityEnabled; }
            set { _mappingSettings.SecurityEnabled = value; }
        }

        public string Password
        {
            get { return _mappingSettings.AdditionalPassword; }
            set { _mappingSettings.AdditionalPassword = value;}
        }


        public ProfileFentenoUserMappingWrapper(csDtoUserProfileProductMappingItem settings)
            : base()
        {
            _mappingSettings = settings;
        }

    }
    #endregion
}
