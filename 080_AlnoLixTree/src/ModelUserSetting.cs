/*
 * Represents one user setting row linking a project or model, an optional authorization object and
 * a setting to a string value. RefreshMember fills the fields from a row, and UpdateMember writes
 * them back into a value array placed by column index; an empty authorization ID is stored as
 * DBNull both ways. Reference properties turn stored IDs into objects, first from the Root cache
 * and otherwise through a factory collection filtered on that ID. Public setters follow one order:
 * an optional OnAccess refresh, then CanChange(true), then the assignment and SetChanged.
 */
using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;

// This file will be rewrited by generator. All changes made by hand will be lost.


namespace AlnoLix.Tree
{
    /// <summary>
    /// Class ModelUserSetting
    /// </summary>
    public class ModelUserSetting : DataObjectBase
    {
        #region Constants
        internal const string CLASSNAME = "ModelUserSetting";
        /// <summary>
        /// ObjectType and ObjectName both return this value, not CLASSNAME, so lookups by type use
        /// this name.
        /// </summary>
        internal const string OBJECT_TYPE = "ProjectOrModelUserSetting";
        internal const bool OBJECTGROUP_SSO = false;
        /// <summary>
        /// The MEMBER_ constants are the column names used by DataMembers, RefreshMember and
        /// UpdateMember, so renaming one changes all three.
        /// </summary>
        internal const string MEMBER_ID = "ID";
        internal const string MEMBER_IDPROJECTORMODEL = "IDProjectOrModel";
        internal const string MEMBER_IDAUTHORIZATIONOBJECT = "IDAuthorizationObject";
        internal const string MEMBER_IDSETTING = "IDSetting";
        internal const string MEMBER_VALUE = "Value";
        #endregion //Constants
        #region Members
        private Guid m_ID;
        private Guid m_IDProjectOrModel;
        private Guid m_IDAuthorizationObject;
        private Guid m_IDSetting;
        private string m_Value;
        #endregion //Members
        #region Properties
        public static string Property_ID { get { return MEMBER_ID; } }
        public static string Property_IDProjectOrModel { get { return MEMBER_IDPROJECTORMODEL; } }
        public static string Property_IDAuthorizationObject { get { return MEMBER_IDAUTHORIZATIONOBJECT; } }
        public static string Property_IDSetting { get { return MEMBER_IDSETTING; } }
        public static string Property_Value { get { return MEMBER_VALUE; } }
        /// <summary>
        /// Builds a new collection on each call, listing the five columns in a fixed order: ID,
        /// IDProjectOrModel, IDAuthorizationObject, IDSetting, Value.
        /// </summary>
        internal override StringCollection DataMembers()
        {
            StringCollection members = new StringCollection();
            members.Add(MEMBER_ID);
            members.Add(MEMBER_IDPROJECTORMODEL);
            members.Add(MEMBER_IDAUTHORIZATIONOBJECT);
            members.Add(MEMBER_IDSETTING);
            members.Add(MEMBER_VALUE);
            return members;
        }
        #endregion //Properties
        #region Functions
        #region Constructor
		/// <summary>
		/// <br>MemberType: AlnoLix.Tree.ModelUserSetting</br>
		/// <br>Attribute type: Composition</br>
		/// <br>Multiplicity: 0 or 1 - * </br>
		/// </summary>
        protected internal ModelUserSetting (DataCollectionBase Parent, bool ReadOnly) : base( Parent, ReadOnly )
        {
        }
        #endregion //Constructor
        #region Common Functions
        public override Guid Identification()
        {
            return m_ID;
        }
        internal override void Identification ( Guid ID )
        {
            m_ID = ID;
        }
        internal override string IdentificationColumn()
        {
            return MEMBER_ID;
        }
        internal override bool IsSsoMember ()
        {
            return OBJECTGROUP_SSO;
        }
		internal override bool MultipleParentType ()
		{
			return true;
		}
        public override string IdentificationName()
        {
            return string.Empty;
        }
        public override string ObjectType()
        {
            return OBJECT_TYPE;
        }
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }
        protected override void RefreshCollections()
        {
            if ( ID == Guid.Empty )
            {
                return;
            }
        }
        protected override bool MakeNameUnique()
        {
            return false;
        }
        /// <summary>
        /// After base.Clear every field except m_ID is reset, so the object keeps its
        /// identification.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_IDProjectOrModel = Guid.Empty;
            m_IDAuthorizationObject = Guid.Empty;
            m_IDSetting = Guid.Empty;
            m_Value = null;
        }
        #endregion //Common Functions
        #region Data Functions
		/// <summary>
		/// Lazy loading is off, which matches LoadLazy and FreeUnchangedLazyProperties doing no
		/// work.
		/// </summary>
		internal override bool SupportLazyLoading ()
		{
			return false;
		}
        /// <summary>
        /// IDAuthorizationObject is the only nullable ID; DBNull maps to Guid.Empty, and a DBNull
        /// Value maps to null. The other IDs are read through ToString and DWConvertion.ToGuid.
        /// </summary>
        internal override void RefreshMember ( System.Data.DataRow dr )
        {
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProjectOrModel = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTORMODEL].ToString());
			if ( !(dr[MEMBER_IDAUTHORIZATIONOBJECT] is System.DBNull) )
			{
				m_IDAuthorizationObject = DWConvertion.ToGuid(dr[MEMBER_IDAUTHORIZATIONOBJECT].ToString());
			}
			else
			{
				m_IDAuthorizationObject = Guid.Empty;
			}
			m_IDSetting = DWConvertion.ToGuid(dr[MEMBER_IDSETTING].ToString());
			if ( !(dr[MEMBER_VALUE] is System.DBNull) )
			{
				m_Value = (string) dr[MEMBER_VALUE];
			}
			else
			{
				m_Value = null;
			}
        }
        /// <summary>
        /// Positions come from dt.Columns.IndexOf, so the array follows the table's column order
        /// whatever order the fields have here. A Guid.Empty authorization ID is written as DBNull,
        /// the reverse of RefreshMember; m_Value is written as it is, even when null.
        /// </summary>
        protected override void UpdateMember ( System.Data.DataTable dt, ref Object[] arr )
        {
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTORMODEL)] = m_IDProjectOrModel;
			if ( m_IDAuthorizationObject == Guid.Empty )
			{
				arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = System.DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDAUTHORIZATIONOBJECT)] = m_IDAuthorizationObject;
			}
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
        }
        protected override void UpdateMemberFinished ()
        {
        }
        protected override void LoadLazy ( DataRow dr, bool refresh )
        {
			// skipping, no lazy members
			bool res = IsValid;
        }
        protected override void FreeUnchangedLazyProperties ( bool recursive )
        {
			// skipping, no lazy members
        }
		/// <summary>
		/// Calls Update only for a valid object that is checked out or new. The result is false
		/// only when that Update returns false, and true in every other case, invalid objects
		/// included.
		/// </summary>
		internal override bool UpdateWithChildCollections ( bool recursive, bool throwException )
		{
			if ( IsValid )
			{
				if ( IsCheckedout || IsNew )
				{
					if ( !Update(throwException) )
					{
						return false;
					}
				}
			}
			return true;
		}
        #endregion //Data Functions
        #region Member Properties
        public Guid ID
        {
            // Unlike the other getters, ID returns the field without calling OnAccess.
            get { return m_ID; }
        }
		public ModelUserSettings Parent
		{
			get 
			{
				OnAccess();
				return (ModelUserSettings) m_Parent;
			}
		}
		public ModelUserSettingHistories History
		{
			get
			{
				// The factory is called on every read, so each access yields a collection built
				// for this object at that moment.
				return Root().Factory.CreateModelUserSettingHistories(Root(), this);
			}
		}		public Guid IDProjectOrModel
		{
			get
			{
				OnAccess();
				return m_IDProjectOrModel;
			}
			// When CanChange(true) is false, the value is not stored and SetChanged is not called;
			// this method raises nothing itself.
			set
			{
				if ( Root().AllowSetterToRefreshMember )
				{
					// Refresh possible lock failures with concurrent access.
					OnAccess();
				}
				if ( CanChange(true) )
				{
					m_IDProjectOrModel = value;
					SetChanged();
				}
			}
		}
		public Model ProjectOrModel
		{
			// This getter does not call OnAccess, unlike AuthorizationObject and Setting, and an
			// empty ID returns null.
			get
			{
				if ( m_IDProjectOrModel != Guid.Empty )
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDProjectOrModel);
					if ( obj is Model )
					{
						return (Model) obj;
					}
					else
					{
						Models objs = Root().Factory.CreateModels(null, IsReadOnly);
						// The filter uses the upper-case string form of the ID; the object is then
						// taken from the loaded collection through its Guid indexer.
						objs.Init(WC_PREFIX + "ID='" + m_IDProjectOrModel.ToString().ToUpper() + "'");				
						return objs[m_IDProjectOrModel];
					}
				}
				else
				{
					return null;
				}
			}
		}
		/// <summary>
		/// The internal setter writes the field directly, skipping CanChange and SetChanged, unlike
		/// the AuthorizationObject setter.
		/// </summary>
		public Guid AuthorizationObjectID
		{
			get { return m_IDAuthorizationObject; }
			internal set { m_IDAuthorizationObject = value; }
		}
		public AuthorizationObject AuthorizationObject
		{
			get 
			{
				OnAccess();
				if ( m_IDAuthorizationObject != Guid.Empty )
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDAuthorizationObject);
					if ( obj is AuthorizationObject )
					{
						return (AuthorizationObject) obj;
					}
					else
					{
						AuthorizationObjects objs = Root().Factory.CreateAuthorizationObjects(null, IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + m_IDAuthorizationObject.ToString().ToUpper() + "'");				
						return objs[m_IDAuthorizationObject];
					}
				}
				else
				{
					return null;
				}
			}
			// The link is optional: null, or an object whose Root differs from this one, clears
			// the ID to Guid.Empty, and SetChanged still runs.
			set
			{
				if ( Root().AllowSetterToRefreshMember )
				{
					// Refresh possible lock failures with concurrent access.
					OnAccess();
				}
				if ( CanChange(true) )
				{
					if ( value != null )
					{
						if ( Root() == value.Root() )
						{
							m_IDAuthorizationObject = value.Identification();
						}
						else
						{
							m_IDAuthorizationObject = Guid.Empty;
						}
					}
					else
					{
						m_IDAuthorizationObject = Guid.Empty;
					}
					SetChanged();
				}
			}
		}
		public Guid SettingID
		{
			get { return m_IDSetting; }
			internal set { m_IDSetting = value; }
		}
		public Setting Setting
		{
			// Setting is required: an empty ID throws EmptyMemberPropertyException instead of
			// returning null.
			get 
			{
				OnAccess();
				if ( m_IDSetting != Guid.Empty )
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDSetting);
					if ( obj is Setting )
					{
						return (Setting) obj;
					}
					else
					{
						Settings objs = Root().Factory.CreateSettings(null, IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + m_IDSetting.ToString().ToUpper() + "'");				
						return objs[m_IDSetting];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Setting");
				}
			}
			// Unlike AuthorizationObject, a null value or one from another Root throws here; both
			// checks run only when CanChange(true) allows the change.
			set
			{
				if ( Root().AllowSetterToRefreshMember )
				{
					// Refresh possible lock failures with concurrent access.
					OnAccess();
				}
				if ( CanChange(true) )
				{
					if ( value != null )
					{
						if ( Root() == value.Root() )
						{
							m_IDSetting = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("Setting");
					}
					SetChanged();
				}
			}
		}
		public string Value
		{
			get
			{
				OnAccess();
				return m_Value;
			}
			// Any string, null included, is accepted; no check beyond CanChange(true) applies.
			set
			{
				if ( Root().AllowSetterToRefreshMember )
				{
					// Refresh possible lock failures with concurrent access.
					OnAccess();
				}
				if ( CanChange(true) )
				{
					m_Value = value;
					SetChanged();
				}
			}
		}

		#endregion //Member Properties
        #endregion //Functions
    }
}
