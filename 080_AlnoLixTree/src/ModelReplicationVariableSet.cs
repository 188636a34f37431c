/*
 * Holds one replication variable set row and keeps it in step with the database. RefreshMember
 * copies the row's six columns into private fields, and UpdateMember writes those fields back into
 * an object array, placing each by its column's index. Most getters call OnAccess before returning
 * a field; setters store a value only when CanChange(true) allows it and then call SetChanged. The
 * child ModelReplicationVariables collection is built on first access once the ID is non-empty.
 * After that it is refreshed, unloaded and updated along with this object. The Model property
 * resolves IDModel through the root cache, or else through a Models collection filtered by that
 * ID.
 */
using System.Collections.Specialized;
using System.Data;
using System;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ModelReplicationVariableSet : DataObjectBase
	{
		// *****************************************************************************
		// BAPI Constants
		// *****************************************************************************
		internal const string CLASSNAME = "ModelReplicationVariableSet";
		internal const string OBJECT_TYPE = "ModelReplicationVariableSet";
		/// <summary>
		/// Reported by IsSsoMember, so this object type is not treated as an SSO member.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;
		
		// *****************************************************************************
		// Members for each meta attribute
		// *****************************************************************************
		
		internal const string MEMBER_ID = "ID";
		/// <summary>
		/// These names double as the DataRow column names read in RefreshMember and the DataTable
		/// columns looked up in UpdateMember, so a rename affects both reading and writing.
		/// </summary>
		internal const string MEMBER_IDMODEL = "IDModel";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_USEEXTERNALFILE = "UseExternalFile";
		internal const string MEMBER_EXTERNALFILENAME = "ExternalFilename";
		
		// *****************************************************************************
		// Value Holder
		// *****************************************************************************
		
		private Guid m_ID;
		private Guid m_IDModel;
		/// <summary>
		/// Name starts as an empty string, and Clear resets it to empty rather than null, while
		/// Description and ExternalFilename use null when absent.
		/// </summary>
		private string m_Name = string.Empty;
		private string m_Description;
		private bool m_UseExternalFile;
		private string m_ExternalFilename;
		/// <summary>
		/// Stays null until the ModelReplicationVariables getter creates it, and Clear sets it back
		/// to null.
		/// </summary>
		private ModelReplicationVariables m_ModelReplicationVariables;
		
		// *****************************************************************************
		// Constructor
		// *****************************************************************************
		
		protected internal ModelReplicationVariableSet(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{}
		
		// *****************************************************************************
		// Extended Properties - to retrieve property informations on development
		// *****************************************************************************
		
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		
		public static string Property_IDModel
		{
			get
			{
				return MEMBER_IDMODEL;
			}
		}
		
		public static string Property_Name
		{
			get
			{
				return MEMBER_NAME;
			}
		}
		
		public static string Property_Description
		{
			get
			{
				return MEMBER_DESCRIPTION;
			}
		}
		
		public static string Property_UseExternalFile
		{
			get
			{
				return MEMBER_USEEXTERNALFILE;
			}
		}
		
		public static string Property_ExternalFilename
		{
			get
			{
				return MEMBER_EXTERNALFILENAME;
			}
		}
		
		// *****************************************************************************
		// Implement some virtual methods to enable the base class for
		// handling data properties.
		// *****************************************************************************
		
		internal override StringCollection DataMembers()
		{
			// Lists the six member names in a fixed order for the base class's property handling.
			StringCollection members = new StringCollection();
			members.Add(MEMBER_ID);
			members.Add(MEMBER_IDMODEL);
			members.Add(MEMBER_NAME);
			members.Add(MEMBER_DESCRIPTION);
			members.Add(MEMBER_USEEXTERNALFILE);
			members.Add(MEMBER_EXTERNALFILENAME);
			return members;
		}
		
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
		
		public override string IdentificationName()
		{
			// OnAccess runs first so the returned name reflects loaded data rather than the empty
			// default.
			OnAccess();
			return m_Name;
		}
		
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}
		
		// *****************************************************************************
		// Implement some internal overrideable methods used by the base class
		// to manage lazy properties and routines
		// *****************************************************************************
		
		// Inform collections hold by this instance to reload their data.
		protected override void RefreshCollections()
		{
			// With an empty ID no child collection can exist, because the getter only creates one
			// for a non-empty identification, so there is nothing to refresh.
			if (ID == Guid.Empty)
			{
				return;
			}
			
			// Only a collection that was already created is refreshed; an unloaded one will read
			// current data when its getter first runs.
			if (m_ModelReplicationVariables != null)
			{
				m_ModelReplicationVariables.ForceRefresh();
			}
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}
		
		// Inform object instance about being cleard and removed from instance cache
		protected internal override void Clear()
		{
			// The base class clears its own state first; m_ID is not reset here, only the value
			// fields and the child collection reference.
			base.Clear();
			m_IDModel = Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_UseExternalFile = false;
			m_ExternalFilename = null;
			m_ModelReplicationVariables = null;
		}
		
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		
		// Method used to refresh object values
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// The column values go through ToString before conversion to a Guid.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDModel = DWConvertion.ToGuid(dr[MEMBER_IDMODEL].ToString());
			// Name is cast without a DBNull check, so the row must carry a non-null Name; the two
			// optional text columns map DBNull to null.
			m_Name = (string)(dr[MEMBER_NAME]);
			if (!(dr[MEMBER_DESCRIPTION] is DBNull))
			{
				m_Description = (string)(dr[MEMBER_DESCRIPTION]);
			}
			else
			{
				m_Description = null;
			}
			// The flag column is converted through DWConvertion rather than cast.
			m_UseExternalFile = DWConvertion.ToBoolean(dr[MEMBER_USEEXTERNALFILE]);
			if (!(dr[MEMBER_EXTERNALFILENAME] is DBNull))
			{
				m_ExternalFilename = (string)(dr[MEMBER_EXTERNALFILENAME]);
			}
			else
			{
				m_ExternalFilename = null;
			}
		}
		
		// Method used to update membervalues on the database
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// Each value is placed at its column's index, so the table's column order may differ
			// from field order, but every one of the six columns must exist for IndexOf to give a
			// valid position.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDMODEL)] = m_IDModel;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_USEEXTERNALFILE)] = m_UseExternalFile;
			arr[dt.Columns.IndexOf(MEMBER_EXTERNALFILENAME)] = m_ExternalFilename;
		}
		
		protected override void UpdateMemberFinished()
		{
		}
		
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid){}
		}
		
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Child properties are unloaded only for a recursive request and only if the child
			// collection was ever created.
			if (recursive && m_ModelReplicationVariables != null)
			{
				m_ModelReplicationVariables.UnloadLazyProperties(recursive);
			}
		}
		
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid object does nothing and still reports success.
			if (IsValid == true)
			{
				// Only checked-out or new objects write their own row; if that write fails, the
				// children are not updated at all.
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
					{
						return false;
					}
				}
				// Children are updated after this object's row, and a failure there also makes the
				// whole call return false.
				if (recursive && m_ModelReplicationVariables != null && !m_ModelReplicationVariables.UpdateChilds(recursive, throwException))
				{
					return false;
				}
			}
			return true;
		}
		
		/// <summary>
		/// reference to unique identificator
		/// </summary>
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}
		
		/// <summary>
		/// reference to the parent collection
		/// </summary>
		public ModelReplicationVariableSets Parent
		{
			get
			{
				OnAccess();
				return (ModelReplicationVariableSets)m_Parent;
			}
		}
		
		/// <summary>
		/// creates a collection of histories  on demand
		/// </summary>
		public ModelReplicationVariableSetHistories History
		{
			get
			{
				// Every read builds a fresh histories collection through the factory; nothing is
				// cached on this object.
				return this.Root().Factory.CreateModelReplicationVariableSetHistories(this.Root(), this);
			}
		}
		
		/// <summary>
		/// reference to the property IDModel of ModelReplicationVariableSet.ID
		/// </summary>
		public Guid IDModel
		{
			get
			{
				OnAccess();
				return m_IDModel;
			}
			
			set
			{
				// When the root allows it, the setter loads current values before changing one
				// field, so a later load cannot overwrite the new value.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				// If CanChange returns false, the value is not stored and the object is not marked
				// changed.
				if (CanChange(true))
				{
					m_IDModel = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// reference of ModelReplicationVariableSet.ID to an Model.ID
		/// </summary>
		public AlnoLix.Tree.Model Model
		{
			get
			{
				// An empty IDModel yields null without touching the cache or the database.
				if (m_IDModel != Guid.Empty)
				{
					// The instance cache is tried first, to avoid a database query.
					ITreeBase member = this.Root().Cache.GetObject(m_IDModel);
					if (member is AlnoLix.Tree.Model)
					{
						return (AlnoLix.Tree.Model)member;
					}
					else
					{
						// The fallback builds a Models collection with no parent and the same
						// read-only flag, filters it by the upper-cased ID, and returns the
						// matching member by Guid.
						AlnoLix.Tree.Models c = this.Root().Factory.CreateModels(null, this.IsReadOnly);
						c.Init(WC_PREFIX + "ID='" + m_IDModel.ToString().ToUpper() + "'");
						return c[m_IDModel];
					}
				}
				else
				{
					return null;
				}
			}
		}
		
		/// <summary>
		/// reference to the property Name of ModelReplicationVariableSet.ID
		/// </summary>
		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// reference to the property Description of ModelReplicationVariableSet.ID
		/// </summary>
		public string Description
		{
			get
			{
				OnAccess();
				return m_Description;
			}
			
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// reference to the property UseExternalFile of ModelReplicationVariableSet.ID
		/// </summary>
		public bool UseExternalFile
		{
			get
			{
				OnAccess();
				return m_UseExternalFile;
			}
			
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_UseExternalFile = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// reference to the property ExternalFilename of ModelReplicationVariableSet.ID
		/// </summary>
		public string ExternalFilename
		{
			get
			{
				OnAccess();
				return m_ExternalFilename;
			}
			
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_ExternalFilename = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// reference to ModelReplicationVariables containing all child ModelReplicationVariable objects
		/// </summary>
		public ModelReplicationVariables ModelReplicationVariables
		{
			get
			{
				// The collection is created once, and only after this object has a non-empty
				// identification.
				if (m_ModelReplicationVariables == null && Identification() != Guid.Empty)
				{
					m_ModelReplicationVariables = this.Root().Factory.CreateModelReplicationVariables(this, this.IsReadOnly);
					// The filter ties children to this set by IDReplicationVariableSet; the second
					// argument is true only when this object is not new.
					m_ModelReplicationVariables.Init(WC_PREFIX + "IDReplicationVariableSet='" + Identification().ToString().ToUpper() + "'", IsNew == false);
				}
				return m_ModelReplicationVariables;
			}
		}
	}
}
