/*
 * Maps a visual framework subsystem row with seven columns, including a required framework id and
 * an optional parent-subsystem id. An empty parent-subsystem id is stored as DBNull. The object
 * owns three child collections that are created on first access and filtered by this object's ID.
 * Those are subsystems whose IDParentSubSystem matches it, which forms a tree, plus actions and
 * icon links keyed on IDVisualFrameworkSubSystem. Refresh, unload and update cascade only into
 * collections that already exist, and Clear drops all three.
 */
using System;
using System.Collections.Specialized;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.SharedServer;

namespace AlnoLix.Tree
{
	public class VisualFrameworkSubSystem : DataObjectBase
	{
		internal const string CLASSNAME = "VisualFrameworkSubSystem";
		internal const string OBJECT_TYPE = "VisualFrameworkSubSystem";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORK = "IDVisualFramework";
		internal const string MEMBER_IDPARENTSUBSYSTEM = "IDParentSubSystem";
		internal const string MEMBER_ASSEMBLYNAME = "AssemblyName";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDENTIFIER = "Identifier";
		internal const string MEMBER_NAME = "Name";

		public static string Property_ID { get { return VisualFrameworkSubSystem.MEMBER_ID; } }
		public static string Property_IDVisualFramework { get { return VisualFrameworkSubSystem.MEMBER_IDVISUALFRAMEWORK; } }
		public static string Property_IDParentSubSystem { get { return VisualFrameworkSubSystem.MEMBER_IDPARENTSUBSYSTEM; } }
		public static string Property_AssemblyName { get { return VisualFrameworkSubSystem.MEMBER_ASSEMBLYNAME; } }
		public static string Property_Description { get { return VisualFrameworkSubSystem.MEMBER_DESCRIPTION; } }
		public static string Property_Identifier { get { return VisualFrameworkSubSystem.MEMBER_IDENTIFIER; } }
		public static string Property_Name { get { return VisualFrameworkSubSystem.MEMBER_NAME; } }

		internal override StringCollection DataMembers() { return new StringCollection() { MEMBER_ID, MEMBER_IDVISUALFRAMEWORK, MEMBER_IDPARENTSUBSYSTEM, MEMBER_ASSEMBLYNAME, MEMBER_DESCRIPTION, MEMBER_IDENTIFIER, MEMBER_NAME }; }

		private System.Guid m_ID;
		private System.Guid m_IDVisualFramework;
		private System.Guid m_IDParentSubSystem;
		private string m_AssemblyName = String.Empty;
		/// <summary>
		/// Defaults to null, unlike the other strings, and stays null when the Description column
		/// is DBNull.
		/// </summary>
		private string m_Description;
		/// <summary>
		/// Identifier is a plain int column, distinct from the Guid ID.
		/// </summary>
		private int m_Identifier;
		private string m_Name = string.Empty;

		// child collections (1:n)
		private VisualFrameworkSubSystems m_VisualFrameworkSubSystems;
		/// <summary>
		/// Each child collection field stays null until its property is first read while the ID is
		/// non-empty, and Clear resets it to null.
		/// </summary>
		private VisualFrameworkActions m_VisualFrameworkActions;
		private VisualFrameworkIconSubsystemLinks m_VisualFrameworkIconSubsystemLinks;

		protected internal VisualFrameworkSubSystem(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) { }

		public override System.Guid Identification() { return m_ID; }
		internal override void Identification(System.Guid ID) { m_ID = ID; }
		internal override string IdentificationColumn() { return VisualFrameworkSubSystem.MEMBER_ID; }
		internal override bool IsSsoMember() { return OBJECTGROUP_SSO; }
		internal override bool MultipleParentType() { return true; }
		/// <summary>
		/// Returns the Name value after OnAccess.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return m_Name;
		}
		public override string ObjectType() { return OBJECT_TYPE; }
		public static string ObjectName() { return OBJECT_TYPE; }

		/// <summary>
		/// Forces a refresh only on child collections that were created earlier, and does nothing
		/// while the ID is empty.
		/// </summary>
		protected override void RefreshCollections()
		{
			if (this.ID == System.Guid.Empty)
				return;
			if (m_VisualFrameworkSubSystems != null) m_VisualFrameworkSubSystems.ForceRefresh();
			if (m_VisualFrameworkActions != null) m_VisualFrameworkActions.ForceRefresh();
			if (m_VisualFrameworkIconSubsystemLinks != null) m_VisualFrameworkIconSubsystemLinks.ForceRefresh();
			return;
		}
		protected override bool MakeNameUnique() { return false; }
		/// <summary>
		/// Besides resetting the columns, this drops the three child collections, so the next
		/// property read creates them again.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDVisualFramework = System.Guid.Empty;
			m_IDParentSubSystem = System.Guid.Empty;
			m_AssemblyName = String.Empty;
			m_Description = null;
			m_Identifier = 0;
			m_Name = String.Empty;
			m_VisualFrameworkSubSystems = null;
			m_VisualFrameworkActions = null;
			m_VisualFrameworkIconSubsystemLinks = null;
		}
		internal override bool SupportLazyLoading() { return false; }
		/// <summary>
		/// Only IDParentSubSystem and Description are checked for DBNull. AssemblyName and Name are
		/// cast directly, so a DBNull in those columns throws InvalidCastException.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[VisualFrameworkSubSystem.MEMBER_ID].ToString());
			m_IDVisualFramework = DWConvertion.ToGuid(dr[VisualFrameworkSubSystem.MEMBER_IDVISUALFRAMEWORK].ToString());
			// A null parent column becomes Guid.Empty, and UpdateMember turns Guid.Empty back into
			// DBNull.
			if (!(dr[VisualFrameworkSubSystem.MEMBER_IDPARENTSUBSYSTEM] is System.DBNull))
			{
				m_IDParentSubSystem = DWConvertion.ToGuid(dr[VisualFrameworkSubSystem.MEMBER_IDPARENTSUBSYSTEM].ToString());
			}
			else
			{
				m_IDParentSubSystem = System.Guid.Empty;
			}
			m_AssemblyName = (string)dr[VisualFrameworkSubSystem.MEMBER_ASSEMBLYNAME];
			if (!(dr[VisualFrameworkSubSystem.MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[VisualFrameworkSubSystem.MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			// Convert.ToInt32 accepts any numeric column type, but it throws on DBNull.
			m_Identifier = Convert.ToInt32(dr[VisualFrameworkSubSystem.MEMBER_IDENTIFIER]);
			m_Name = (string)dr[VisualFrameworkSubSystem.MEMBER_NAME];
		}

		/// <summary>
		/// Writes each field at its column's position in arr, so the array layout must match
		/// dt.Columns.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(VisualFrameworkSubSystem.MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(VisualFrameworkSubSystem.MEMBER_IDVISUALFRAMEWORK)] = m_IDVisualFramework;
			// Guid.Empty marks a root subsystem and is written as DBNull instead of an all-zero
			// Guid.
			if (m_IDParentSubSystem == System.Guid.Empty)
				arr[dt.Columns.IndexOf(VisualFrameworkSubSystem.MEMBER_IDPARENTSUBSYSTEM)] = DBNull.Value;
			else
				arr[dt.Columns.IndexOf(VisualFrameworkSubSystem.MEMBER_IDPARENTSUBSYSTEM)] = m_IDParentSubSystem;
			arr[dt.Columns.IndexOf(VisualFrameworkSubSystem.MEMBER_ASSEMBLYNAME)] = m_AssemblyName;
			arr[dt.Columns.IndexOf(VisualFrameworkSubSystem.MEMBER_DESCRIPTION)] = m_Description;
			arr[dt.Columns.IndexOf(VisualFrameworkSubSystem.MEMBER_IDENTIFIER)] = m_Identifier;
			arr[dt.Columns.IndexOf(VisualFrameworkSubSystem.MEMBER_NAME)] = m_Name;
		}

		protected override void UpdateMemberFinished()
		{
			{}
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!this.IsValid)
				return;
		}
		/// <summary>
		/// Acts only when recursive is true, and only on child collections that already exist.
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			if (recursive)
			{
				if (m_VisualFrameworkSubSystems != null) m_VisualFrameworkSubSystems.UnloadLazyProperties(true);
				if (m_VisualFrameworkActions != null) m_VisualFrameworkActions.UnloadLazyProperties(true);
				if (m_VisualFrameworkIconSubsystemLinks != null) m_VisualFrameworkIconSubsystemLinks.UnloadLazyProperties(true);
			}
		}
		/// <summary>
		/// Writes this object's own row first when it is checked out or new, then actions, icon
		/// links and child subsystems in that order. It returns false at the first failure, leaving
		/// later collections unwritten. An invalid object returns true without writing anything.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (this.IsValid)
			{
				if (this.IsCheckedout || this.IsNew)
				{
					if (!this.Update(throwException))
						return false;
				}
				if (recursive && m_VisualFrameworkActions != null && !m_VisualFrameworkActions.UpdateChilds(recursive, throwException))
					return false;
				if (recursive && m_VisualFrameworkIconSubsystemLinks != null && !m_VisualFrameworkIconSubsystemLinks.UpdateChilds(recursive, throwException))
					return false;
				if (recursive && m_VisualFrameworkSubSystems != null && !m_VisualFrameworkSubSystems.UpdateChilds(recursive, throwException))
					return false;
			}
			return true;
		}

		public System.Guid ID { get { return m_ID; } }

		public VisualFrameworkSubSystems Parent { get { this.OnAccess(); return (VisualFrameworkSubSystems)m_Parent; } }
		public VisualFrameworkSubSystemHistories History { get { return this.Root().Factory.CreateVisualFrameworkSubSystemHistories(this.Root(), this); } }
		/// <summary>
		/// The setter accepts any Guid, including Guid.Empty, without checking that a framework
		/// with that id exists.
		/// </summary>
		public System.Guid IDVisualFramework
		{
			get { this.OnAccess(); return m_IDVisualFramework; }
			set { if (this.Root().AllowSetterToRefreshMember) this.OnAccess(); if (this.CanChange(true)) { m_IDVisualFramework = value; this.SetChanged(); } }
		}
		/// <summary>
		/// Returns null for an empty framework id, where VisualFrameworkMenuItemAction throws
		/// instead. Otherwise it checks the cache before loading by ID.
		/// </summary>
		public AlnoLix.Tree.VisualFramework VisualFramework
		{
			get
			{
				if (m_IDVisualFramework != System.Guid.Empty)
				{
					ITreeBase cached = Root().Cache.GetObject(m_IDVisualFramework);
					if (cached is AlnoLix.Tree.VisualFramework) return (AlnoLix.Tree.VisualFramework)cached;
					AlnoLix.Tree.VisualFrameworks __VisualFramework = Root().Factory.CreateVisualFrameworks(null, this.IsReadOnly);
					__VisualFramework.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDVisualFramework.ToString().ToUpper() + "'");
					return __VisualFramework[m_IDVisualFramework];
				}
				return null;
			}
		}
		/// <summary>
		/// Setting this to Guid.Empty makes the subsystem a root; the value is stored as DBNull.
		/// </summary>
		public System.Guid IDParentSubSystem
		{
			get { this.OnAccess(); return m_IDParentSubSystem; }
			set { if (this.Root().AllowSetterToRefreshMember) this.OnAccess(); if (this.CanChange(true)) { m_IDParentSubSystem = value; this.SetChanged(); } }
		}
		public string AssemblyName
		{
			get { this.OnAccess(); return m_AssemblyName; }
			set { if (this.Root().AllowSetterToRefreshMember) this.OnAccess(); if (this.CanChange(true)) { m_AssemblyName = value; this.SetChanged(); } }
		}
		public string Description
		{
			get { this.OnAccess(); return m_Description; }
			set { if (this.Root().AllowSetterToRefreshMember) this.OnAccess(); if (this.CanChange(true)) { m_Description = value; this.SetChanged(); } }
		}
		public int Identifier
		{
			get { this.OnAccess(); return m_Identifier; }
			set { if (this.Root().AllowSetterToRefreshMember) this.OnAccess(); if (this.CanChange(true)) { m_Identifier = value; this.SetChanged(); } }
		}
		public string Name
		{
			get { this.OnAccess(); return m_Name; }
			set { if (this.Root().AllowSetterToRefreshMember) this.OnAccess(); if (this.CanChange(true)) { m_Name = value; this.SetChanged(); } }
		}

		/// <summary>
		/// Returns null while this object's ID is empty. Otherwise it creates the collection once
		/// and reuses it until Clear.
		/// </summary>
		public AlnoLix.Tree.VisualFrameworkSubSystems VisualFrameworkSubSystems
		{
			get
			{
				if (m_VisualFrameworkSubSystems == null && this.Identification() != Guid.Empty)
				{
					m_VisualFrameworkSubSystems = this.Root().Factory.CreateVisualFrameworkSubSystems(this, this.IsReadOnly);
					// Child subsystems are those whose IDParentSubSystem equals this ID. A new,
					// unsaved subsystem passes false as the second Init argument.
					m_VisualFrameworkSubSystems.Init(DataObjectBase.WC_PREFIX + "IDParentSubSystem='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
				}
				return m_VisualFrameworkSubSystems;
			}
		}

		public AlnoLix.Tree.VisualFrameworkActions VisualFrameworkActions
		{
			get
			{
				if (m_VisualFrameworkActions == null && this.Identification() != Guid.Empty)
				{
					m_VisualFrameworkActions = this.Root().Factory.CreateVisualFrameworkActions(this, this.IsReadOnly);
					// Actions are matched through their IDVisualFrameworkSubSystem column.
					m_VisualFrameworkActions.Init(DataObjectBase.WC_PREFIX + "IDVisualFrameworkSubSystem='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
				}
				return m_VisualFrameworkActions;
			}
		}

		public AlnoLix.Tree.VisualFrameworkIconSubsystemLinks VisualFrameworkIconSubsystemLinks
		{
			get
			{
				if (m_VisualFrameworkIconSubsystemLinks == null && this.Identification() != Guid.Empty)
				{
					m_VisualFrameworkIconSubsystemLinks = this.Root().Factory.CreateVisualFrameworkIconSubsystemLinks(this, this.IsReadOnly);
					// Icon links use the same IDVisualFrameworkSubSystem filter as the actions.
					m_VisualFrameworkIconSubsystemLinks.Init(DataObjectBase.WC_PREFIX + "IDVisualFrameworkSubSystem='" + this.Identification().ToString().ToUpper() + "'", !this.IsNew);
				}
				return m_VisualFrameworkIconSubsystemLinks;
			}
		}

	} // end class
} // end namespace AlnoLix.Tree
