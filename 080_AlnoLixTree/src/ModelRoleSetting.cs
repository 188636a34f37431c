using System;
using System.Collections.Specialized;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;

using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Database.Oracle;
using AlnoLix.ServerAPI.Database.SQL;
using AlnoLix.ServerLibrary.Tree;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	///	  Encapsulating class representing the ModelRoleSetting business object.<br />
	///	  Developed by TD_TOOLKIT_DOTNET
	/// </summary>
	public class ModelRoleSetting : DataObjectBase 
	{
		/// <summary>
		/// Names used to identify this type; OBJECT_TYPE is what ObjectType() and ObjectName() both
		/// return, so renaming it changes the type name other code sees.
		/// </summary>
		internal const string CLASSNAME = "ModelRoleSetting";
		internal const string OBJECT_TYPE = "ProjectOrModelRoleSetting";
		internal const bool OBJECTGROUP_SSO = false;

		/// <summary>
		/// Column names of the backing row; RefreshMember reads and UpdateMember writes exactly
		/// these, so a renamed column must change here and in both methods.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDROLE = "IDRole";
		internal const string MEMBER_IDSETTING = "IDSetting";
		internal const string MEMBER_VALUE = "Value";

		#region Private Fields

		private Guid			m_ID;
		private Guid			m_IDRole;
		private Guid			m_IDSetting;
		private string			m_Value;

		#endregion
		
		#region Properties on column Names

		/// <summary>
		/// This static read-only property represents the Member ID and can be used to access the member value.<br />
		/// Access using DataObject.Common.PropertyProvider[ModelRoleSettings.Property_ID].Value
		///</summary>
		public static string Property_ID { get { return MEMBER_ID; } }

		/// <summary>
		/// This static read-only property represents the Member IDRole and can be used to access the member value.<br />
		/// Access using DataObject.Common.PropertyProvider[ModelRoleSettings.Property_IDRole].Value
		///</summary>
		public static string Property_IDRole { get { return MEMBER_IDROLE; } }

		/// <summary>
		/// This static read-only property represents the Member IDSetting and can be used to access the member value.<br />
		/// Access using DataObject.Common.PropertyProvider[ModelRoleSettings.Property_IDSetting].Value
		///</summary>
		public static string Property_IDSetting { get { return MEMBER_IDSETTING; } }

		/// <summary>
		/// This static read-only property represents the Member Value and can be used to access the member value.<br />
		/// Access using DataObject.Common.PropertyProvider[ModelRoleSettings.Property_Value].Value
		///</summary>
		public static string Property_Value { get { return MEMBER_VALUE; } }

		#endregion

		#region Genomes
		/// <summary>
		/// Lists every persisted column; keep it in step with the MEMBER_ constants and with
		/// RefreshMember and UpdateMember.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new StringCollection() {MEMBER_ID, MEMBER_IDROLE, MEMBER_IDSETTING, MEMBER_VALUE};
		}
		/// <summary>
		///	  Constructor, scope is protected internal.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelRoleSetting instance
		/// </returns>
		protected internal ModelRoleSetting(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{
		}

		/// <summary>
		///	  Returns the identifier guid of this object. For private use.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		///	  CAUTION: Do not change the name of this method as it is invoked using reflection.
		/// </summary>
		/// <returns>
		///	Guid
		/// </returns>
		public override Guid Identification()
		{
			return this.m_ID;
		}
		/// <summary>
		/// Sets the identity directly without SetChanged, so the object is not marked as edited by
		/// this call.
		/// </summary>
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
			return false;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}
		
		/// <summary>
		///	  Returns the identifying name of this instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		///	  CAUTION: Do not change the name of this method as it is invoked using reflection.
		/// </summary>
		/// <returns>
		///	String
		/// </returns>
		public override string IdentificationName()
		{
			// This type has no name column, so the identifying name is always empty.
			return string.Empty;
		}

		/// <summary>
		///	  Returns the an identifier name for this object to aid in communication of this objectype's name.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		///	  CAUTION: Do not change the name of this method as it is invoked using reflection.
		/// </summary>
		/// <returns>
		///	String
		/// </returns>
		public override string ObjectType()
		{
			return ModelRoleSetting.OBJECT_TYPE;
		}

		/// <summary>
		///	  This routine returns the class name of this object.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		///	  CAUTION: Do not change the name of this method as it is invoked using reflection.
		/// </summary>
		/// <returns>
		///	 The class name of this object
		/// </returns>
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		///	  Abstract routine overridden in the subclass.
		///	  Check collection references and create new keys for new members that should become
		///	  part of the collection after base.Update() is invoked.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		protected override void RefreshCollections()
		{
			// Nothing is done for either a new or an existing object, because this type owns no
			// child collections.
			if(ID == System.Guid.Empty)
			{
			}
		}

		/// <summary>
		///	  Returns false.
		///	  To support MakeNameUnique(), the inheriting class must implement support to keep generated Name unique.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///	false
		/// </returns>
		protected override bool MakeNameUnique()
		{
			return false;
		}
		
		/// <summary>
		///	  Clears all references on this object.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		protected internal override void Clear()
		{
			// Base state is cleared first, then the three data members; m_ID is left for the base
			// to handle through Identification.
			base.Clear();
			{
				m_IDRole        = System.Guid.Empty;
				m_IDSetting     = System.Guid.Empty;
				m_Value         = null;
			}
		}

		/// <summary>
		///	  The lazy loading mechanism does not apply to this business object.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		/// <summary>
		///	  The Business Object's internal Refresh implementation that retrieves the value from a member column.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		///
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			// Identity columns are read as text and converted, so any type the provider hands back
			// for a GUID column is accepted.
			m_ID =  AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_ID].ToString()); 
			m_IDRole =  AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDROLE].ToString()); 
			m_IDSetting =  AlnoLix.Tools.DWConvertion.ToGuid(dr[MEMBER_IDSETTING].ToString()); 
			// Value is the only nullable column; a database null becomes a null string rather than
			// failing the cast.
			if(!(dr[MEMBER_VALUE] is System.DBNull))
			{
				m_Value =  (string)dr[MEMBER_VALUE];
			}
			else
			{
				m_Value = null;
			}
		}

		/// <summary>
		///	  Subroutine for RefrectToDBParameters and RefrectToDBExpressions.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		///
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr) 
		{
			// Each value is placed by looking up its column's position, so the order of columns in
			// the table does not matter; a missing column makes IndexOf return -1 and the write
			// fails.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDROLE)] = m_IDRole;
			arr[dt.Columns.IndexOf(MEMBER_IDSETTING)] = m_IDSetting;
			arr[dt.Columns.IndexOf(MEMBER_VALUE)] = m_Value;
		}

		/// <summary>
		///	  Part of the Update routine where changes made to this object are updated.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		protected override void UpdateMemberFinished()
		{
			return;
		}

		/// <summary>
		///	  The lazy loading mechanism does not apply to this business object.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// Lazy loading is not used; reading IsValid here is the only effect.
			bool isValid = IsValid;
		}

		/// <summary>
		///	  No Lazy Loading is supported, method overridden for completeness.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}
		/// <summary>
		/// Saves only when the object is valid and is new or checked out; an unchanged object or an
		/// invalid one counts as success.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					// A failed save stops here and returns false; with throwException set the
					// failure may surface as an exception instead.
					if(!this.Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}
				#endregion

		#region Properties
		/// <summary>
		///   Property to get access to the Guid Identifier of this instance.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}
		/// <summary>
		///	  Property to get access to the Parent ModelRoleSettings instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public ModelRoleSettings Parent
		{
			get
			{
				// OnAccess runs before the parent is handed out so the base can bring the object
				// up to date first.
				OnAccess();
				return (ModelRoleSettings)m_Parent;
			}
		}

		/// <summary>
		///	  Property to access the Histories collection for this instance.<br />
		///	  Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public ModelRoleSettingHistories History
		{
			get
			{
				// Builds a new history collection on every read, so each access queries again
				// rather than sharing a cached result.
				return this.Root().Factory.CreateModelRoleSettingHistories(this.Root(),this);
			}
		}

		/// <summary>
		///   Property to get and set value of IDRole data member.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadWrite
		/// </summary>
		public Guid IDRole
		{
			get
			{
				OnAccess();
				return m_IDRole;
			}
			set
			{
				// Setters call OnAccess only when the root allows it, so a pending refresh cannot
				// overwrite the value about to be set.
				if(Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// CanChange gates every edit; when it returns false the assignment is dropped
				// silently and nothing is marked changed.
				if(CanChange(true))
				{
					m_IDRole = value;
					SetChanged();
				}
			}
		}	
		/// <summary>
		///   Property to get access to the ModelRole instance identified by IDRole.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public ModelRole Role
		{
			get
			{
				// An empty IDRole means no role is assigned and returns null, unlike Setting,
				// which throws in that case.
				if(m_IDRole != System.Guid.Empty)
				{
					// The root cache is tried first; only on a miss is a one-row collection loaded
					// by ID.
					ITreeBase itb = this.Root().Cache.GetObject(m_IDRole);
					if(itb is ModelRole)
					{
						return (ModelRole)itb;
						
					}
					else
					{
						ModelRoles c = this.Root().Factory.CreateModelRoles(null,IsReadOnly);
						// The GUID is written in upper case to match how IDs are compared in the
						// where clause.
						c.Init(WC_PREFIX + "ID='" + m_IDRole.ToString().ToUpper() + "'");
						// The indexer may return null or throw for a missing role, depending on
						// Root().IndexerThrowsException.
						return c[m_IDRole];
					}
				}
				return null;
			}
		}
		/// <summary>
		///   Internal interface to set temporary identification of instance.<br />
		///	<font color='#8E3B7C'>Internal interface</font>
		/// </summary>
		public Guid SettingID
		{
			get
			{
				return m_IDSetting;
			}
			// Writes the field without CanChange or SetChanged, so this change is not tracked as
			// an edit.
			internal set
			{
				m_IDSetting = value;
			}
		}	
		/// <summary>
		///   Property to get and set value of IDSetting data member using the Setting instance.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadWrite
		/// </summary>
		public Setting Setting
		{
			get
			{
				OnAccess();
				// A Setting is required; an empty IDSetting throws EmptyMemberPropertyException
				// instead of returning null.
				if(m_IDSetting != System.Guid.Empty)
				{
					ITreeBase itb = this.Root().Cache.GetObject(m_IDSetting);
					if(itb is Setting)
					{
						return (Setting)itb;
						
					}
					else
					{
						Settings c = this.Root().Factory.CreateSettings(null,IsReadOnly);
						c.Init(WC_PREFIX + "ID='" + m_IDSetting.ToString().ToUpper() + "'");
						return c[m_IDSetting];
					}
				}
				throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "Setting");
			}
			set
			{
				if(Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if(CanChange(true))
				{
					if(value != null)
					{
						// The setting must belong to the same root as this object; a setting from
						// another root is rejected so no foreign ID is stored.
						if(object.ReferenceEquals(this.Root(), value.Root()))
						{
							m_IDSetting = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root,
								ObjectType(),
								Root().CosID,
								value.Root().CosID);
						}
					}
					else
					{
						// Null is rejected because IDSetting cannot be empty.
						throw new DWCoreEmptyArgumentException("Setting");
					}
					SetChanged();
				}
			}
		}

		/// <summary>
		///   Property to get and set value of Value data member.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadWrite
		/// </summary>
		public string Value
		{
			get
			{
				OnAccess();
				return m_Value;
			}
			set
			{
				if(Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if(CanChange(true))
				{
					m_Value = value;
					SetChanged();
				}
			}
		}	
		#endregion
	}
}
