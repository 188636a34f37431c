/*
 * Represents one stored project command row as a DataObjectBase. It holds a name, description,
 * result flag, owning project Guid, optional source and target data source Guids, and a command
 * statement text that is loaded lazily. RefreshMember fills the eager fields from a row, LoadLazy
 * fills the statement on demand, and UpdateMember writes all fields back into a row array. The
 * statement keeps its own loaded and changed flags, so an unsaved edit is neither freed nor
 * reloaded by the getter or by UpdateMember. Related objects are resolved from the root's cache or
 * by loading a filtered collection.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ProjectCommand : DataObjectBase
	{
		internal const string CLASSNAME = "ProjectCommand";
		internal const string OBJECT_TYPE = "ProjectCommand";
		internal const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// These are the row's column names. DataMembers lists them in this order, and
		/// RefreshMember, LoadLazy and UpdateMember index rows by them.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDPROJECT = "IDProject";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_COMMANDSTATEMENT = "CommandStatement";
		internal const string MEMBER_HASRESULT = "HasResult";
		internal const string MEMBER_IDSOURCEDATABASEPROVIDER = "IDSourceDatabaseProvider";
		internal const string MEMBER_IDTARGETDATABASEPROVIDER = "IDTargetDatabaseProvider";

		private System.Guid m_ID;
		private System.Guid m_IDProject;
		private string m_Description;
		private string m_CommandStatement;
		/// <summary>
		/// True once the statement is held in memory, whether read from a row or set by the setter.
		/// Clear and FreeUnchangedLazyProperties set it back to false.
		/// </summary>
		private bool m_Lazy_CommandStatement;
		/// <summary>
		/// True while the statement has a local edit not yet written. UpdateMemberFinished and
		/// LoadLazy reset it, and while it is set the statement is not freed.
		/// </summary>
		private bool m_Changed_CommandStatement;
		private bool m_HasResult;
		private System.Guid m_IDSourceDatabaseProvider;
		private System.Guid m_IDTargetDatabaseProvider;

		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		public static string Property_IDProject
		{
			get
			{
				return MEMBER_IDPROJECT;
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
		public static string Property_CommandStatement
		{
			get
			{
				return MEMBER_COMMANDSTATEMENT;
			}
		}
		public static string Property_HasResult
		{
			get
			{
				return MEMBER_HASRESULT;
			}
		}
		public static string Property_IDSourceDatabaseProvider
		{
			get
			{
				return MEMBER_IDSOURCEDATABASEPROVIDER;
			}
		}
		public static string Property_IDTargetDatabaseProvider
		{
			get
			{
				return MEMBER_IDTARGETDATABASEPROVIDER;
			}
		}

		/// <summary>
		/// Builds a new collection on each call holding the eight column names, including
		/// CommandStatement even though that column is loaded lazily.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			StringCollection members = new StringCollection();
			members.Add(MEMBER_ID);
			members.Add(MEMBER_IDPROJECT);
			members.Add(MEMBER_NAME);
			members.Add(MEMBER_DESCRIPTION);
			members.Add(MEMBER_COMMANDSTATEMENT);
			members.Add(MEMBER_HASRESULT);
			members.Add(MEMBER_IDSOURCEDATABASEPROVIDER);
			members.Add(MEMBER_IDTARGETDATABASEPROVIDER);
			return members;
		}

		private string m_Name = string.Empty;

		protected internal ProjectCommand(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		public override System.Guid Identification()
		{
			return m_ID;
		}
		internal override void Identification(System.Guid ID)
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
			OnAccess();
			return m_Name;
		}
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}
		public static string ObjectName()
		{
			return CLASSNAME;
		}
		protected override void RefreshCollections()
		{
		}
		protected override bool MakeNameUnique()
		{
			return false;
		}
		/// <summary>
		/// Resets every field except m_ID, so the object keeps its identity after clearing. The
		/// name goes back to empty rather than null.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDProject = System.Guid.Empty;
			m_Name = string.Empty;
			m_Description = null;
			m_CommandStatement = null;
			m_Lazy_CommandStatement = false;
			m_Changed_CommandStatement = false;
			m_HasResult = false;
			m_IDSourceDatabaseProvider = System.Guid.Empty;
			m_IDTargetDatabaseProvider = System.Guid.Empty;
		}
		internal override bool SupportLazyLoading()
		{
			return true;
		}
		/// <summary>
		/// Reads every column except CommandStatement, which LoadLazy handles. Name is cast
		/// directly, so DBNull there throws InvalidCastException. DBNull turns Description into
		/// null and the provider Guids into Guid.Empty.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDProject = DWConvertion.ToGuid(dr[MEMBER_IDPROJECT].ToString());
			m_Name = (string)dr[MEMBER_NAME];
			if (!(dr[MEMBER_DESCRIPTION] is DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			m_HasResult = DWConvertion.ToBoolean(dr[MEMBER_HASRESULT]);
			if (!(dr[MEMBER_IDSOURCEDATABASEPROVIDER] is DBNull))
			{
				m_IDSourceDatabaseProvider = DWConvertion.ToGuid(dr[MEMBER_IDSOURCEDATABASEPROVIDER].ToString());
			}
			else
			{
				m_IDSourceDatabaseProvider = System.Guid.Empty;
			}
			if (!(dr[MEMBER_IDTARGETDATABASEPROVIDER] is DBNull))
			{
				m_IDTargetDatabaseProvider = DWConvertion.ToGuid(dr[MEMBER_IDTARGETDATABASEPROVIDER].ToString());
			}
			else
			{
				m_IDTargetDatabaseProvider = System.Guid.Empty;
			}
		}
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			// An unloaded, unchanged statement is loaded first. Otherwise m_CommandStatement would
			// still be null, and that null would be written into the row over the stored text.
			if (!LazyLoaded() && !m_Changed_CommandStatement)
			{
				LoadLazyProperties(true);
			}
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(MEMBER_COMMANDSTATEMENT)] = m_CommandStatement;
			arr[dt.Columns.IndexOf(MEMBER_HASRESULT)] = m_HasResult;
			// Guid.Empty goes out as DBNull for both provider columns, matching how RefreshMember
			// turns DBNull back into Guid.Empty.
			if (m_IDSourceDatabaseProvider == System.Guid.Empty)
			{
				arr[dt.Columns.IndexOf(MEMBER_IDSOURCEDATABASEPROVIDER)] = DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDSOURCEDATABASEPROVIDER)] = m_IDSourceDatabaseProvider;
			}
			if (m_IDTargetDatabaseProvider == System.Guid.Empty)
			{
				arr[dt.Columns.IndexOf(MEMBER_IDTARGETDATABASEPROVIDER)] = DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDTARGETDATABASEPROVIDER)] = m_IDTargetDatabaseProvider;
			}
		}
		protected override void UpdateMemberFinished()
		{
			m_Changed_CommandStatement = false;
		}
		/// <summary>
		/// Does nothing unless the object is valid. Without refresh, an already loaded statement is
		/// kept. With refresh, it is reread even if it was edited. Either way, a reread clears the
		/// changed flag.
		/// </summary>
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
			{
				if (!m_Lazy_CommandStatement || refresh)
				{
					if (!(dr[MEMBER_COMMANDSTATEMENT] is DBNull))
					{
						m_CommandStatement = (string)dr[MEMBER_COMMANDSTATEMENT];
					}
					else
					{
						m_CommandStatement = null;
					}
					m_Lazy_CommandStatement = true;
					m_Changed_CommandStatement = false;
				}
			}
		}
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Only an unchanged statement is dropped; an edited one stays in memory until it is
			// saved.
			if (m_Lazy_CommandStatement && !m_Changed_CommandStatement)
			{
				m_Lazy_CommandStatement = false;
				m_CommandStatement = null;
			}
		}
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Saves only when the object is valid and either checked out or new. It returns false
			// only when that Update fails, and true when nothing needed saving.
			if (IsValid && (IsCheckedout || IsNew))
			{
				if (!Update(throwException))
				{
					return false;
				}
			}
			return true;
		}

		public System.Guid ID
		{
			get
			{
				return m_ID;
			}
		}
		public ProjectCommands Parent
		{
			get
			{
				OnAccess();
				return (ProjectCommands)this.m_Parent;
			}
		}
		/// <summary>
		/// Each read asks the factory for a history collection owned by this command. The result is
		/// not kept in this object.
		/// </summary>
		public ProjectCommandHistories History
		{
			get
			{
				return this.Root().Factory.CreateProjectCommandHistories(this.Root(), this);
			}
		}
		public System.Guid IDProject
		{
			get
			{
				OnAccess();
				return m_IDProject;
			}
			set
			{
				// OnAccess runs first only if the root allows setters to refresh the member. The
				// value is stored and marked changed only when CanChange(true) permits it.
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_IDProject = value;
					SetChanged();
				}
			}
		}
		public Project Project
		{
			get
			{
				OnAccess();
				// Guid.Empty gives null. Otherwise the root's cache is tried, then a Projects
				// collection is initialised with WC_PREFIX plus ID='...' holding the Guid as
				// upper-case text. The final Guid indexer returns null or throws according to
				// IndexerThrowsException.
				if (m_IDProject != System.Guid.Empty)
				{
					ITreeBase cached = this.Root().Cache.GetObject(m_IDProject);
					if (cached is Project)
					{
						return (Project)cached;
					}
					Projects projects = this.Root().Factory.CreateProjects(null, IsReadOnly);
					projects.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProject.ToString().ToUpper() + "'");
					return projects[m_IDProject];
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
		public string CommandStatement
		{
			get
			{
				OnAccess();
				// Loads the statement only when neither its own flag nor the base's LazyLoaded()
				// reports it as loaded.
				if (!m_Lazy_CommandStatement && !LazyLoaded())
				{
					LoadLazyProperties(true);
				}
				return m_CommandStatement;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// Setting both flags stops a later getter or UpdateMember from loading over
					// the new value.
					m_CommandStatement = value;
					m_Lazy_CommandStatement = true;
					m_Changed_CommandStatement = true;
					SetChanged();
				}
			}
		}
		public bool HasResult
		{
			get
			{
				OnAccess();
				return m_HasResult;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					m_HasResult = value;
					SetChanged();
				}
			}
		}
		/// <summary>
		/// Returns the stored Guid without calling OnAccess. The internal setter skips CanChange
		/// and SetChanged, so it does not mark the object changed.
		/// </summary>
		public System.Guid SourceDatabaseProviderID
		{
			get
			{
				return m_IDSourceDatabaseProvider;
			}
			internal set
			{
				m_IDSourceDatabaseProvider = value;
			}
		}
		public ProjectDataSource SourceDatabaseProvider
		{
			get
			{
				OnAccess();
				if (m_IDSourceDatabaseProvider != System.Guid.Empty)
				{
					ITreeBase cached = this.Root().Cache.GetObject(m_IDSourceDatabaseProvider);
					if (cached is ProjectDataSource)
					{
						return (ProjectDataSource)cached;
					}
					ProjectDataSources dataSources = this.Root().Factory.CreateProjectDataSources(null, IsReadOnly);
					dataSources.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDSourceDatabaseProvider.ToString().ToUpper() + "'");
					return dataSources[m_IDSourceDatabaseProvider];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					// A null value, or one from a different root, sets the link to Guid.Empty
					// instead of storing a foreign Guid. In both cases the object is marked
					// changed.
					if (value != null && ReferenceEquals(this.Root(), value.Root()))
					{
						m_IDSourceDatabaseProvider = value.Identification();
					}
					else
					{
						m_IDSourceDatabaseProvider = System.Guid.Empty;
					}
					SetChanged();
				}
			}
		}
		public System.Guid TargetDatabaseProviderID
		{
			get
			{
				return m_IDTargetDatabaseProvider;
			}
			internal set
			{
				m_IDTargetDatabaseProvider = value;
			}
		}
		public ProjectDataSource TargetDatabaseProvider
		{
			get
			{
				OnAccess();
				// Resolves the target Guid the same way as SourceDatabaseProvider: cache first,
				// then a ProjectDataSources collection filtered by ID.
				if (m_IDTargetDatabaseProvider != System.Guid.Empty)
				{
					ITreeBase cached = this.Root().Cache.GetObject(m_IDTargetDatabaseProvider);
					if (cached is ProjectDataSource)
					{
						return (ProjectDataSource)cached;
					}
					ProjectDataSources dataSources = this.Root().Factory.CreateProjectDataSources(null, IsReadOnly);
					dataSources.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDTargetDatabaseProvider.ToString().ToUpper() + "'");
					return dataSources[m_IDTargetDatabaseProvider];
				}
				return null;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				if (CanChange(true))
				{
					if (value != null && ReferenceEquals(this.Root(), value.Root()))
					{
						m_IDTargetDatabaseProvider = value.Identification();
					}
					else
					{
						m_IDTargetDatabaseProvider = System.Guid.Empty;
					}
					SetChanged();
				}
			}
		}
	}
}
