/*
 * ProjectRoleSetting keeps one record of four fields: ID, role ID, setting ID and a string value,
 * each tied to a column name by a constant. RefreshMember copies a DataRow into the fields, and
 * UpdateMember writes them back into a row array by column position. Most getters call OnAccess
 * before reading. The public setters call OnAccess only when the root allows it, and they change a
 * field only when CanChange(true) passes, then call SetChanged. Role and Setting turn their stored
 * IDs into objects through the root cache, or by loading a collection filtered on that ID.
 */
using System;
using System.Collections.Specialized;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Object ProjectRoleSetting
	/// </summary>
	public class ProjectRoleSetting : DataObjectBase
	{
        internal const string CLASSNAME = "ProjectRoleSetting";

		#region OBJECT CONSTANTS
		/// <summary>
		/// ObjectType and ObjectName both return this value, not CLASSNAME.
		/// </summary>
		internal const string OBJECT_TYPE = "ProjectOrModelRoleSetting";
		internal const bool OBJECTGROUP_SSO = false;

		//Property External Names
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDSETTING = "IDSetting";
		internal const string MEMBER_VALUE = "Value";

		/// <summary>
		/// Builds a new collection on every call, listing the four column names that RefreshMember
		/// reads and UpdateMember writes.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			StringCollection SC = new StringCollection();
			SC.Add(MEMBER_ID);
			SC.Add(MEMBER_IDROLE);
			SC.Add(MEMBER_IDSETTING);
			SC.Add(MEMBER_VALUE);
			return SC;
		}

		public static string Property_ID
		{
			get { return MEMBER_ID; }
		}	

		public static string Property_IDRole
		{
			get { return MEMBER_IDROLE; }
		}	

		public static string Property_IDSetting
		{
			get { return MEMBER_IDSETTING; }
		}	

		public static string Property_Value
		{
			get { return MEMBER_VALUE; }
		}	
		#endregion

		#region OBJECT MEMBERS
		
		Guid m_ID;
		Guid m_IDRole;
		Guid m_IDSetting;
		string m_Value;

	

		#endregion OBJECT MEMBERS

		#region ALL OBJECT LEVELS CONSTRUCTOR

		// This is the constructor used when creating a complete new object (meaning it is not
		// in the database yet). An unique ID is assigned to the object.
		protected internal ProjectRoleSetting(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{

		}

		#endregion

		#region PROPERTIES FROM DataObjectBase
		/// <summary>
		/// Returns this object's ID 
		/// (if the object is not valid, this will return Guid.Empty)
		/// </summary>
		public override Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Assigns the key directly, with no OnAccess, CanChange or SetChanged.
		/// </summary>
		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		/// <summary>
		/// True if this object is a single sign on object.
		/// </summary>
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		/// <summary>
		/// Returns true if the object can be a child of another object of different type.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}


		/// <summary>
		/// Returns the name of the object.
		/// </summary>
		public override string IdentificationName()
		{
			return String.Empty;
		}
		#endregion

		/// <summary>
		/// Returns the object type.
		/// </summary>
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}


		#region DATA INSERTION, UPDATING, REFRESHING, DELETING

		protected override void RefreshCollections()
		{
		}

		protected override bool MakeNameUnique() 
		{
			return false;
		}

		/// <summary>
		/// base.Clear runs first. The role, setting and value are then reset, but m_ID is kept, so
		/// the object still knows its key.
		/// </summary>
		protected internal override void Clear() 
		{
			base.Clear();
			m_IDRole = Guid.Empty;
			m_IDSetting = Guid.Empty;
			m_Value = null;
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		internal override void RefreshMember(DataRow dr)
		{
			// Each ID column is turned into a string and then converted to a Guid.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString());
			m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDSETTING].ToString());
			// A DBNull value becomes null. Any other value is cast straight to string, so a
			// non-string column type throws InvalidCastException.
			if (!(dr[MEMBER_VALUE] is DBNull))
			{
				m_Value = (string)dr[MEMBER_VALUE];
			}
			else
			{
				m_Value = null;
			}
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each slot is found with Columns.IndexOf, so arr must follow dt's column order. A
			// column missing from dt gives index -1, and the assignment then throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
		}

		protected override void UpdateMemberFinished()
		{

		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
		}



		protected override void FreeUnchangedLazyProperties(bool recursive)
		{

		}

		/// <summary>
		/// A write happens only when the object is valid and is either checked out or new. The
		/// method returns false only when Update returns false; every other case returns true
		/// without writing.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (Update(throwException) == false)
					{
						return false;
					}
				}

			}

			return true;
		}
		#endregion
		#region MEMBER FUNCTIONS - PUBLIC ACCESS

		/// <summary>
		/// ID
		/// </summary>
		public Guid ID
		{
			get { return m_ID; }
		}	

		/// <summary>
		/// Parent
		/// </summary>
		public ProjectRoleSettings Parent
		{
			get 
			{ 
				OnAccess();
				return (ProjectRoleSettings)this.m_Parent;
			}
		}	

		/// <summary>
		/// History
		/// </summary>
		public  ProjectRoleSettingHistories History
		{
			get
			{
                // Every read asks the factory for a history collection; nothing is cached here.
                return this.Root().Factory.CreateProjectRoleSettingHistories(this.Root(), this);
			}
		}

		/// <summary>
		/// IDRole
		/// </summary>
		public Guid IDRole
		{
			get 
			{ 
				this.OnAccess();
				return m_IDRole;
			}
			set 
			{ 

				// Refreshing before the CanChange check is optional and is decided by the root.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_IDRole = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Role
		/// </summary>
		public ProjectRole Role
		{
			get
			{ 
				this.OnAccess();
				// An empty role ID gives null, whereas the Setting getter throws in the same case.
				if (m_IDRole != Guid.Empty)
				{
                    ITreeBase tb = this.Root().Cache.GetObject(m_IDRole);
                    if (tb is ProjectRole)
						return (ProjectRole)tb;
					else
					{
						ProjectRoles obj = Root().Factory.CreateProjectRoles(null, IsReadOnly);
						// The clause is WC_PREFIX followed by ID='<upper-case GUID>', so only the
						// matching role is requested. The result is then looked up by that same
						// ID.
						obj.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
						return obj[m_IDRole];
					}
				}
				else
				{
					return null;
				}
			}
		}	

		/// <summary>
		/// SettingID
		/// </summary>
		public Guid SettingID
		{
			get 
			{ 
				return m_IDSetting;
			}
			// This internal setter skips the CanChange and SetChanged steps that the public
			// Setting setter performs.
			internal set 
			{
				m_IDSetting = value;
			}
		}	

		/// <summary>
		/// Setting
		/// </summary>
		public Setting Setting
		{
			get
			{ 
				this.OnAccess();
				if (m_IDSetting != Guid.Empty)
				{
                    ITreeBase tb = this.Root().Cache.GetObject(m_IDSetting);
                    if (tb is Setting)
						return (Setting)tb;
					else
					{
						Settings obj = Root().Factory.CreateSettings(null, IsReadOnly);
						obj.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDSetting.ToString().ToUpper() + "'");
						return obj[m_IDSetting];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(ObjectType(), Identification(), "Setting");
				}
			}
			set 
			{
                if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null)
					{
                        // The new setting must share this object's Root. A null value throws, and
                        // a different root throws with both CosIDs. In either case SetChanged is
                        // not reached.
                        if (this.Root() == value.Root())
                            m_IDSetting = value.Identification();
						else
						    throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root().CosID, value.Root().CosID);
                    }
                    else
					{
						throw new AlnoLix.Tools.DWCoreEmptyArgumentException("Setting");
                    }
					SetChanged();
				}
			}
		}	

		/// <summary>
		/// Value
		/// </summary>
		public string Value
		{
			get 
			{ 
				this.OnAccess();
				return m_Value;
			}
			set 
			{ 
                // Unlike Setting, this setter accepts null and stores it as is.
                if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_Value = value;
					SetChanged();
				}
			}
		}	

		#endregion MEMBER FUNCTIONS - PUBLIC ACCESS
	}
}
