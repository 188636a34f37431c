/*
 * Represents one authorization entry as a COM-visible data object whose seven private fields
 * mirror the columns named by the MEMBER_ constants. RefreshMember copies a DataRow into the
 * fields. The public getters call OnAccess before reading, and the setters change a field only
 * when CanChange(true) allows, then call SetChanged. UpdateMember later copies the fields back
 * into a row buffer by column position. The type reference is kept only as a Guid;
 * AuthorizationObjectType resolves it by loading a filtered collection, and
 * AuthorizationObjectTypeEnum maps it to and from enum members through
 * EnumMetaIdentificationAttribute.
 */
using System;
using System.Data;
using System.ComponentModel;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.ComLibrary;
using AlnoLix.ServerLibrary;
using AlnoLix.Runtime.Exceptions;
using AlnoLix.Resource;

namespace FendeZo
{
    /// <summary>
    /// Authorization objects e.g. NTUser/NTGroup/ManualUser or Manual Group
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Guid("209a92c8-f312-4a54-8817-3787e22bba28")]
    [Description("Authorization objects e.g. NTUser/NTGroup/ManualUser or Manual Group")]
    public class AuthorizationObject : DataObjectBase
    {
        /// <summary>
        /// Returned by ObjectType and ObjectName, and passed as the object type into the exceptions
        /// the reference property raises.
        /// </summary>
        internal const String OBJECT_TYPE = "AuthorizationObject"; // Name der Fachklasse
        /// <summary>
        /// Returned unchanged by IsSsoMember.
        /// </summary>
        internal const bool OBJECTGROUP_SSO = false;

        /// <summary>
        /// Column names shared by RefreshMember and UpdateMember, so each must match the table's
        /// column exactly; renaming one changes both the read and the write side.
        /// </summary>
        internal const String MEMBER_ID = "ID";
        internal const String MEMBER_IDAUTHORIZATIONOBJECTTYPE = "IDAuthorizationObjectType";
        internal const String MEMBER_NAME = "Name";
        internal const String MEMBER_DESCRIPTION = "Description";
        internal const String MEMBER_IDENTITY = "Identity";
        internal const String MEMBER_ACTIVE = "Active";
        internal const String MEMBER_ADDEDBYLOGON = "AddedByLogon";

        /// <summary>
        /// Primary key, exposed as text through ID and returned by Identification.
        /// </summary>
        private Guid m_ID;
        /// <summary>
        /// Foreign key to the authorization object type; Guid.Empty means unset and makes the
        /// AuthorizationObjectType getter throw.
        /// </summary>
        private Guid m_IDAuthorizationObjectType;
        private String m_Name = String.Empty;
        /// <summary>
        /// Name and Identity start as empty strings, while Description uses null, which is how
        /// RefreshMember represents a DBNull column.
        /// </summary>
        private String m_Description;
        private String m_Identity = String.Empty;
        private bool m_Active;
        private bool m_AddedByLogon;

        /// <summary>
        /// Only this assembly or derived types can create instances; the parent collection and
        /// read-only flag go straight to the base class.
        /// </summary>
        protected internal AuthorizationObject(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}

        [ComVisible(false)]
        public override Guid Identification()
        {
            return m_ID;
        }
        
        internal override void Identification(Guid ID)
        {
            m_ID = ID;
        }
        
        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }

        internal override bool IsSsoMember()
        {
            return OBJECTGROUP_SSO;
        }
        
        internal override bool MultipleParentType()
        {
            return true;
        }
                
        /// <summary>
        /// Calls OnAccess before reading the name, as the public getters do, whereas the ID
        /// property reads m_ID without it.
        /// </summary>
        [ComVisible(false)]
        public override string IdentificationName()
        {
            OnAccess();
            return m_Name;
        }

        [ComVisible(false)]
        public override string ObjectType() 
        {
            return OBJECT_TYPE;		
        }

        /// <summary>
        /// <i>[.Net only] Returns the type name of the corresponding object.</i>
        /// </summary>
        [ComVisible(false)]
        public static string ObjectName() 
        { 
            return OBJECT_TYPE;		
        }

        protected override void RefreshCollections()
        {
            if (ID == Guid.Empty.ToString())
            {
                // Nothing to do
            }
			
        }
        
        protected override bool MakeNameUnique()
        {
            return false;
        }

        /// <summary>
        /// After the base reset, every member except m_ID returns to the defaults the field
        /// initializers give; the key itself is left as it was.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_IDAuthorizationObjectType = Guid.Empty;
            m_Name = String.Empty;
            m_Description = null;
            m_Identity = String.Empty;
            m_Active=false;
            m_AddedByLogon=false;
        }

        /// <summary>
        /// Name and Identity are cast straight from the row, so those columns must hold strings and
        /// a DBNull there raises InvalidCastException. Description accepts DBNull and becomes null.
        /// The Guid columns go through their string form into DWConvertion.ToGuid, and the two
        /// flags through DWConvertion.ToBoolean.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDAuthorizationObjectType = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECTTYPE].ToString());
            m_Name = (String) dr[MEMBER_NAME];  
            if (!(dr[MEMBER_DESCRIPTION] is DBNull))
                m_Description = (String) dr[MEMBER_DESCRIPTION];
            else
                m_Description = null;
            m_Identity = (String) dr[MEMBER_IDENTITY];
            m_Active = DWConvertion.ToBoolean(dr[MEMBER_ACTIVE]);
            m_AddedByLogon = DWConvertion.ToBoolean(dr[MEMBER_ADDEDBYLOGON]);
        }

        /// <summary>
        /// Fills the caller's row buffer in place, putting each value at the index IndexOf reports
        /// for its column. dt must contain all seven columns, since a missing one yields -1 and the
        /// write then fails.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Lazy members are loaded before the copy so the buffer receives complete values.
            if (!LazyLoaded())
                LoadLazyProperties(true);            

            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECTTYPE)] = m_IDAuthorizationObjectType;
            arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
            arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
            arr[dt.Columns.IndexOf(MEMBER_IDENTITY)] = m_Identity;
            arr[dt.Columns.IndexOf(MEMBER_ACTIVE)] = m_Active;
            arr[dt.Columns.IndexOf(MEMBER_ADDEDBYLOGON)] = m_AddedByLogon;
        }

        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (this.IsValid) {}
        }

        /// <summary>
        /// Writes this object only when it is valid and either checked out or new; an invalid or
        /// unchanged object counts as success. The recursive flag is not used, and the result is
        /// false only when Update reports failure.
        /// </summary>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (this.IsValid)
            {
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!Update(throwException))
                    {
                        return false;
                    }
                }
            }
            return true;
        }
        #region IAuthorizationObject Members

        /// <summary>
        /// Returns the ID
        /// </summary>
        [Description("read-only ID of the data object")]
        [DispId(50000)]
        public string ID
        {
            // Default Guid text, lowercase with hyphens, read without calling OnAccess.
            get { return m_ID.ToString(); }
        }

        /// <summary>
        /// <i>Returns the parent object.</i>
        /// </summary>
        [Description("Returns the parent object.")]
        [DispId(50001)]
        public AuthorizationObjects Parent 
        {
            get
            {
                OnAccess();
                // The cast assumes the parent collection is an AuthorizationObjects; any other
                // parent makes it throw InvalidCastException.
                return (AuthorizationObjects) m_Parent;
            }
        }
     
        /// <summary>
        /// return the AuthorizationObjectHistories collection
        /// </summary>
        [DispId(50002), Description("return the AuthorizationObjectHistories collection")]
        public AuthorizationObjectHistories History
        {
            get
            {
                try
                {
                    // A new history collection is built and initialised with this object on every
                    // read, and any failure is rethrown wrapped in COMTreeException.
                    AuthorizationObjectHistories nc = new AuthorizationObjectHistories(Root);
                    nc.Init(this);
                    return nc;
                }
                catch( Exception exc )
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        [Description("Set to 1 if the logon process adds the record")]
        [DispId(160)]
        public bool AddedByLogon
        {
            get
            {
                OnAccess();
                return m_AddedByLogon;
            }
            set
            {
                // The assignment and SetChanged run only when CanChange(true) returns true;
                // otherwise the new value is dropped without an error, and the other setters
                // behave the same way.
                if (CanChange(true))
                {
                    m_AddedByLogon = value;
                    SetChanged();
                }
            }
        }

        [Description("Defines wether the entry is to be used or not.")]
        [DispId(150)]
        public bool Active
        {
            get
            {
                OnAccess();
                return m_Active;
            }
            set
            {
                if (CanChange(true))
                {
                    m_Active = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Unique identifier of the authorization object
        /// </summary>
        [Description("Unique identifier of the authorization object")]
        [DispId(140)]
        public string Identity 
        {
            get 
            {		
                OnAccess();
  	            return m_Identity;
            }
            set 
            {	
                if (CanChange(true))
                {
                    m_Identity = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Description of authentication object
        /// </summary>
        [Description("Description of authentication object")]
        [DispId(130)]
        public string Description 
        {
            get 
            {		
                OnAccess();
                return m_Description;
            }
            set 
            {	
                if (CanChange(true))
                {
                    m_Description = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Unique name of the authentication object
        /// </summary>
        [Description("Unique name of the authentication object")]
        [DispId(120)]
        public string Name 
        {
            get 
            {		
                OnAccess();
                return m_Name;
            }
            set 
            {	
                if (CanChange(true))
                {
                    m_Name = value;
                    SetChanged();
                }
            }
        }

        /// <summary>
        /// Referenced type of the authorization object type
        /// </summary>
        [Description("Referenced type of the authorization object type")]
        [DispId(110)]
        public AuthorizationObjectType AuthorizationObjectType
        {
            get
            {
                try
                {
                    // An unset type raises EmptyMemberPropertyException, which the catch below
                    // wraps in COMTreeException like every other failure.
                    if (m_IDAuthorizationObjectType != Guid.Empty)
                    {
                        // Each read creates a fresh collection with no parent and carries over
                        // this object's read-only flag. The collection is narrowed with a filter
                        // on the upper-cased Guid text in single quotes, and then the item is
                        // picked by Guid.
                        AuthorizationObjectTypes col = Root.Factory.CreateAuthorizationObjectTypes(null, IsReadOnly);
                        col.Init(WC_PREFIX + "ID='"+ m_IDAuthorizationObjectType.ToString().ToUpper() +"'");
                        return col.ItemByGuid(m_IDAuthorizationObjectType);
                    }
                    else
                        throw new EmptyMemberPropertyException(ObjectType(), Identification(), "AuthorizationObjectType");
                }
                catch(Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
            set
            {
                try
                {
                    // A null value is rejected with DWCoreEmptyArgumentException, and an object
                    // from a different Root with InconsistentMemberPropertyException carrying both
                    // CosIDs. Only the accepted object's Guid is stored, and SetChanged runs after
                    // it.
                    if (CanChange(true)) 
                    {
                        if (value != null)
                        {
                            if (Root == value.Root)
                                m_IDAuthorizationObjectType = value.Identification();
                            else
                                throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root.CosID, value.Root.CosID);
                        }
                        else
                            throw new DWCoreEmptyArgumentException("AuthorizationObjectType");

                        SetChanged();
                    }
                }
                catch(Exception exc)
                {
                    throw new COMTreeException(exc);
                }
            }
        }

        /// <summary>
        /// Get set the type by using a predefined enumeration. If new type object is not defined as an enum, .Unknown will be return.
        /// </summary>
        [Description("Get set the type by using a predefined enumeration. If new type object is not defined as an enum, .Unknown will be return.")]
        [DispId(111)]
        public EAuthorizationObjectType AuthorizationObjectTypeEnum
        {
            get
            {
                // Scans the enum's public static fields for an EnumMetaIdentificationAttribute
                // whose ID text equals the upper-cased Guid. The string comparison is
                // case-sensitive, so an attribute ID matches only when it is stored in upper case.
                // With no match the result is Unknown.
                System.Type type = typeof(EAuthorizationObjectType);
                foreach(System.Reflection.FieldInfo fi in type.GetFields(System.Reflection.BindingFlags.Public|System.Reflection.BindingFlags.Static))
                {
                    foreach(System.Attribute attr in fi.GetCustomAttributes(false))
                    {
                        if (attr.GetType() == typeof(EnumMetaIdentificationAttribute))
                            if (m_IDAuthorizationObjectType.ToString().ToUpper() == ((EnumMetaIdentificationAttribute)attr).ID)
                            {
                                // GetValue ignores its instance argument for a static field, so
                                // passing fi still yields the enum constant.
                                return (EAuthorizationObjectType)fi.GetValue(fi);
                            }
                    }
                }
                return EAuthorizationObjectType.Unknown;
            }
            set
            {
                // The field is looked up by the value's name. A value cast from an integer with no
                // enum member, such as 99, has ToString "99", so GetField returns null and the
                // setter changes nothing.
                Type type = value.GetType();
                System.Reflection.FieldInfo fi = type.GetField(value.ToString(),System.Reflection.BindingFlags.Public|System.Reflection.BindingFlags.Static);
                if (fi != null && CanChange(true))
                {
                    object[] attrs = fi.GetCustomAttributes(false);
                    for(int i = 0 ; i < attrs.Length; i++)
                    {
                        if (attrs[i].GetType() == typeof(EnumMetaIdentificationAttribute))
                        {
                            // The attribute ID is parsed with the Guid constructor, which throws
                            // FormatException on malformed text; with no try block here, that
                            // exception reaches the caller without COMTreeException wrapping.
                            m_IDAuthorizationObjectType = new Guid(((EnumMetaIdentificationAttribute)attrs[i]).ID);
                            SetChanged();
                        }
                    }
                }
            }
        }
        
        #endregion
    }
}
