/*
 * Maps one database row with the columns ID, IDModelTable, Name and Description onto an object,
 * and links it to a child collection of column entries. RefreshMember copies a DataRow into the
 * fields, and UpdateMember writes the fields back into a value array placed by column name.
 * Property setters assign a value and call SetChanged only after CanChange(true) succeeds. The
 * child collection is built on first read, filtered by this object's ID, and is then refreshed,
 * unloaded and saved together with this object. ModelTable turns the stored table ID into an
 * object, first through the root cache and then by a query.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;

namespace AlnoLix.Tree {
	public class ModelImportExport : DataObjectBase
	{
		#region consts
		internal const string CLASSNAME = "ModelImportExport";
		internal const string OBJECT_TYPE = "ModelImportExport";
		internal const bool OBJECTGROUP_SSO = false;

		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDMODELTABLE = "IDModelTable";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		#endregion

		#region new filter properties

		static public string Property_ID { get { return MEMBER_ID; } }
		static public string Property_IDModelTable { get { return MEMBER_IDMODELTABLE; } }
		static public string Property_Name { get { return MEMBER_NAME; } }
		static public string Property_Description { get { return MEMBER_DESCRIPTION; } }
		#endregion

		#region DataObjectBase bearbeiten
		/// <summary>
		/// The returned names are the same four columns that RefreshMember and UpdateMember read
		/// and write, so a new column has to be added in all three places.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			// the following order must be the same as the order in the create_table script!
			// because the column-index relations should be the same after each database update
			StringCollection colMembers = new StringCollection();
			colMembers.Add(MEMBER_ID);
			colMembers.Add(MEMBER_IDMODELTABLE);
			colMembers.Add(MEMBER_NAME);
			colMembers.Add(MEMBER_DESCRIPTION);
			return colMembers;
		}
		private Guid m_ID= Guid.Empty;
		private Guid m_IDModelTable=Guid.Empty;
		private string m_Name=String.Empty;
		/// <summary>
		/// Description is the only column read as nullable: RefreshMember turns DBNull into null
		/// here, while Name starts as an empty string.
		/// </summary>
		private string m_Description;
		/// <summary>
		/// Stays null until ModelImportExportColumns is first read, and Clear resets it to null, so
		/// the next read builds a fresh collection.
		/// </summary>
		ModelImportExportColumns m_ModelImportExportColumns;
		
		#endregion
	
		#region constructors

		protected internal ModelImportExport(DataCollectionBase Parent, Boolean ReadOnly):base(Parent, ReadOnly){}

		#endregion

		#region overriden and misc stuff

		// DataObjectBase Implementation
		public override Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Assigns the key directly, without the CanChange and SetChanged steps that the property
		/// setters use.
		/// </summary>
		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}
		internal override string IdentificationColumn()
		{
			return ModelImportExport.MEMBER_ID;
		}

		internal override bool IsSsoMember()
		{
			return false;
		}

		internal override Boolean MultipleParentType()
		{
			return true;
		}
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}
		public override string ObjectType()
		{
			return ModelImportExport.OBJECT_TYPE;
		}
		static public string ObjectName()
		{
			return ModelImportExport.CLASSNAME;
		}
		// ENDE DataObjectBase Implementation


		protected override void RefreshCollections()
		{
			// An object without an ID has no stored children. Otherwise only an already built
			// column collection is refreshed, so a collection that was never read stays unloaded.
			if (ID == Guid.Empty)
				return;
			if (m_ModelImportExportColumns != null)
				m_ModelImportExportColumns.ForceRefresh();
		}
		protected override Boolean MakeNameUnique()
		{
			return false;
		}


		// custom cache implementation
		protected internal override void Clear()
		{
			// Resets everything except m_ID, so the object keeps its identity after being cleared.
			base.Clear();

			m_IDModelTable=Guid.Empty;
			m_Name=String.Empty;
			m_Description=null;
			m_ModelImportExportColumns=null;
		}
		internal override bool SupportLazyLoading()
		{
			return false;
		}
		internal override void RefreshMember(DataRow dr)
		{
			// Both GUID columns are converted through their string form. Name is cast directly, so
			// that column must not hold DBNull.
			m_ID = DWConvertion.ToGuid(dr[ModelImportExport.MEMBER_ID].ToString());
			m_IDModelTable=DWConvertion.ToGuid(dr[ModelImportExport.MEMBER_IDMODELTABLE].ToString());
			m_Name = (string)dr[ModelImportExport.MEMBER_NAME];
			if (!(dr[ModelImportExport.MEMBER_DESCRIPTION] is System.DBNull))
				m_Description = (string)dr[ModelImportExport.MEMBER_DESCRIPTION];
			else
				m_Description = null;
		}
		/// <summary>
		/// Each value goes to the array slot of its column name in dt, so the array follows the
		/// table's column order. A column name missing from dt gives index -1, and the assignment
		/// then throws IndexOutOfRangeException.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(ModelImportExport.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(ModelImportExport.MEMBER_IDMODELTABLE)] = m_IDModelTable;
			arr[dt.Columns.IndexOf(ModelImportExport.MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(ModelImportExport.MEMBER_DESCRIPTION)] = m_Description;
		}
		protected override void UpdateMemberFinished()
		{
		}

		// lazy loading Implementation:
		protected override void LoadLazy(DataRow dr, Boolean refresh)
		{
			if (!IsValid) return;	// if object was deleted!
		}
		protected override void FreeUnchangedLazyProperties(Boolean recursive)
		{
			// This object has no lazy fields of its own, so only a recursive call does anything
			// here, and it only reaches a column collection that was already built.
			if (recursive && m_ModelImportExportColumns!=null)
				m_ModelImportExportColumns.UnloadLazyProperties(recursive);
		}

		/// <summary>
		/// Only a checked-out or new object saves itself. Children are saved only when recursive is
		/// set. The first failure returns false, so children are skipped when this object's Update
		/// fails. An invalid object returns true without saving.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)		// if object was deleted!
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
						return false;
				}
				if (recursive && m_ModelImportExportColumns != null)
				{
					if (!m_ModelImportExportColumns.UpdateChilds(recursive, throwException))
						return false;
				}
			}
			return true;
		}
		#endregion

		#region Member properties
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}
		public ModelImportExports Parent
		{
			get
			{
				OnAccess();
				return (ModelImportExports)m_Parent;
			}
		}

		public ModelImportExportHistories History
		{
			get
			{
				// Creates a new history collection through the factory on every read. Nothing is
				// cached.
				return this.Root().Factory.CreateModelImportExportHistories(this.Root(), this);
			} 
		}
		public Guid IDModelTable
		{
			get
			{
				OnAccess();
				return m_IDModelTable;
			}
			set
			{
				// If CanChange(true) returns false, the value is dropped and SetChanged is not
				// called.
				if (this.Root().AllowSetterToRefreshMember)
					OnAccess();
				if (CanChange(true))
				{
					m_IDModelTable = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Returns null for an empty table ID. Otherwise it uses the cached object when it is a
		/// ModelTable. If not, it builds a parentless collection filtered on the ID in upper case
		/// and indexes it by the same ID.
		/// </summary>
		public ModelTable ModelTable
		{
			get
			{
				// Reads the field directly, without the OnAccess call that the IDModelTable getter
				// makes.
				if (m_IDModelTable != Guid.Empty)
				{
					ITreeBase o = Root().Cache.GetObject(m_IDModelTable);
					if (o is ModelTable)
						return (ModelTable) o;

					ModelTables cols = this.Root().Factory.CreateModelTables(null, this.IsReadOnly);
					cols.Init(WC_PREFIX + "ID='" + m_IDModelTable.ToString().ToUpper() + "'");
					return cols[m_IDModelTable];
				}
				return null;
			}
		}
		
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
					OnAccess();
				if (CanChange(true))
				{
					m_Name = value;
					SetChanged();
				}
			}
		}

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
					OnAccess();
				if (CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}
		
		public ModelImportExportColumns ModelImportExportColumns
        {
            get
            {
                // Returns null while this object has no ID. The second argument to Init is false
                // for a new object and true for one that has already been stored.
                if (m_ModelImportExportColumns == null && this.Identification() != System.Guid.Empty)
                {
                    m_ModelImportExportColumns = this.Root().Factory.CreateModelImportExportColumns(this, this.IsReadOnly);
					m_ModelImportExportColumns.Init(WC_PREFIX + "IDModelImportExport='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
				}
                return m_ModelImportExportColumns;
            }
        }
		#endregion
		}
}
