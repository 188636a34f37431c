/*
 * Holds one reporting point of view: a named, ordered entry linked to a project shared string and
 * to a reporting folder, with a settings collection that is built lazily. Values flow from a
 * DataRow through RefreshMember into the fields, change through setters that mark the object
 * changed, and go back out through UpdateMember. The settings collection is created on first read.
 * RefreshCollections, FreeUnchangedLazyProperties and the recursive save in
 * UpdateWithChildCollections each act on it only once it exists. Linked objects are looked up in
 * the root's cache first and otherwise loaded by their ID.
 */
using System;
using System.Data;
using System.Collections.Specialized;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ReportingPOV : DataObjectBase
	{
		// constants
		internal const string CLASSNAME = "ReportingPOV";
		internal const string OBJECT_TYPE = "ReportingPOV";
		internal const bool OBJECTGROUP_SSO = false;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_NAME = "Name";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDPROJECTSHAREDSTRING = "IDProjectSharedString";
		internal const string MEMBER_IDREPORTINGFOLDER = "IDReportingFolder";
		internal const string MEMBER_CHILDORDER = "ChildOrder";

		// members
		private System.Guid m_ID;
		private string m_Name;
		private string m_Description;
		private System.Guid m_IDProjectSharedString;
		private System.Guid m_IDReportingFolder;
		private double m_ChildOrder;

		// childs
		private ReportingPOVSettings m_ReportingPOVSettings;

		#region " GET Functions "
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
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
		
		public static string Property_IDProjectSharedString
		{
			get
			{
				return MEMBER_IDPROJECTSHAREDSTRING;
			}
		}
		
		public static string Property_IDReportingFolder
		{
			get
			{
				return MEMBER_IDREPORTINGFOLDER;
			}
		}
		
		public static string Property_ChildOrder
		{
			get
			{
				return MEMBER_CHILDORDER;
			}
		}
		
		#endregion

		internal override StringCollection DataMembers()
		{
			
			return new StringCollection() {MEMBER_ID, MEMBER_NAME, MEMBER_DESCRIPTION, MEMBER_IDPROJECTSHAREDSTRING, MEMBER_IDREPORTINGFOLDER, MEMBER_CHILDORDER};
		}

		protected internal ReportingPOV(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			return false;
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
			return "ReportingPOV";
		}

		public static string ObjectName()
		{
			return "ReportingPOV";
		}

		/// <summary>
		/// Nothing is refreshed for an object without an ID. The settings collection is refreshed
		/// only if it was already loaded, so a refresh never creates it.
		/// </summary>
		protected override void RefreshCollections()
		{
			if ((this.ID == System.Guid.Empty))
			{
				return;
			}
			
			if (m_ReportingPOVSettings != null)
			{
				m_ReportingPOVSettings.ForceRefresh();
			}
		}

		protected override bool MakeNameUnique()
		{
			return true;
		}

		protected internal override void Clear()
		{
			base.Clear();
			 m_Name = null;
			 m_Description = null;
			 m_IDProjectSharedString = Guid.Empty;
			 m_IDReportingFolder = Guid.Empty;
			 m_ReportingPOVSettings = null;
		}

		internal override bool SupportLazyLoading()
		{
			return false;
		}

		internal override void RefreshMember(DataRow dr)
		{
			 m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			if (!(dr[MEMBER_NAME] is System.DBNull))
			{
				m_Name = (string)dr[MEMBER_NAME];
			}
			else
			{
				m_Name = null;
			}
			if (!(dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			 m_IDProjectSharedString = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTSHAREDSTRING].ToString());
			 m_IDReportingFolder = DWConvertion.ToGuid(dr[MEMBER_IDREPORTINGFOLDER].ToString());
			 m_ChildOrder = Convert.ToDouble(dr[MEMBER_CHILDORDER]);
		}

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(MEMBER_ID)] = this.m_ID;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = this.m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = this.m_Description;
			arr[dt.Columns.IndexOf(MEMBER_IDPROJECTSHAREDSTRING)] = this.m_IDProjectSharedString;
			arr[dt.Columns.IndexOf(MEMBER_IDREPORTINGFOLDER)] = this.m_IDReportingFolder;
			arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = this.m_ChildOrder;
		}

		protected override void UpdateMemberFinished()
		{
		}

		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (!IsValid)
			{
				return;
			}
			
		}

		/// <summary>
		/// Only a recursive call reaches into the settings collection, and only once it has been
		/// loaded. This object's own fields are not lazy, so nothing else is freed.
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			if (recursive)
			{
				if (m_ReportingPOVSettings != null)
				{
					m_ReportingPOVSettings.UnloadLazyProperties(true);
				}
			}
		}

		/// <summary>
		/// The POV itself is saved first when it is valid and checked out or new. Then, if the call
		/// is recursive, the loaded settings collection saves its children. The first failure
		/// returns false and stops the rest, so settings are never saved after their POV fails to
		/// save.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					if(!Update(throwException))
					{
						return false;
					}
				}
				if (recursive)
				{
					if (m_ReportingPOVSettings != null)
					{
						if (!m_ReportingPOVSettings.UpdateChilds(recursive, throwException))
						{
							return false;
						}
					}
				}
			}
			return true;
		}

		#region " GET Routines "

		public Guid ID
		{
			get
			{
				
				return m_ID;
			}
		}

		public ReportingPOVs Parent
		{
			get
			{
				OnAccess();
				return (ReportingPOVs)m_Parent;
			}
		}

		/// <summary>
		/// The result is not kept in a field; each read calls the root's factory again for this
		/// object.
		/// </summary>
		public ReportingPOVHistories History
		{
			get
			{
				return this.Root().Factory.CreateReportingPOVHistories(this.Root(), this);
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
				
				if (this.CanChange(true))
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
				
				if (this.CanChange(true))
				{
					m_Description = value;
					SetChanged();
				}
			}
		}
		
		
		/// <summary>
		/// The internal setter writes the field directly, skipping both the CanChange check and
		/// SetChanged.
		/// </summary>
		public Guid ProjectSharedStringID
		{
			get
			{
				
				return m_IDProjectSharedString;
			}
			internal set
			{
				m_IDProjectSharedString = value;
			}
		}
		
		/// <summary>
		/// The root's cache is tried first. On a miss, a fresh collection with no parent is
		/// initialised with a where clause on the upper-case ID text and then indexed by the ID. An
		/// empty ID throws EmptyMemberPropertyException rather than returning null, unlike
		/// ReportingFolder below.
		/// </summary>
		public ProjectSharedString ProjectSharedString
		{
			get
			{
				OnAccess();
				
				if (m_IDProjectSharedString != System.Guid.Empty)
				{
					ITreeBase obj;
					obj = this.Root().Cache.GetObject(m_IDProjectSharedString);
					if (obj is ProjectSharedString)
					{
						return (ProjectSharedString)obj;
					}
					else
					{
						ProjectSharedStrings objs;
						objs = this.Root().Factory.CreateProjectSharedStrings(null, this.IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + m_IDProjectSharedString.ToString().ToUpper() + "'");
						return objs[m_IDProjectSharedString];
					}
				}
				else
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "ProjectSharedString");
				}
			}
			
			#region " ProjectSharedString = ProjectSharedString "

			// Only the given object's ID is kept. A null value or an object from a different root
			// throws, and SetChanged runs only after the ID has been stored.
			set
			{
				
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}
				
				if (this.CanChange(true))
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDProjectSharedString = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, this.ObjectType(), this.Root().CosID, value.Root().CosID);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("ProjectSharedString");
					}
					
					SetChanged();
				}
			}
			#endregion
		}
		
		
		public Guid IDReportingFolder
		{
			get
			{
				OnAccess();
				
				return m_IDReportingFolder;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				
				if (this.CanChange(true))
				{
					m_IDReportingFolder = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Resolved the same way as ProjectSharedString, but an empty folder ID gives null instead
		/// of an exception, and this getter does not call OnAccess first.
		/// </summary>
		public ReportingFolder ReportingFolder
		{
			get
			{
				
				if (m_IDReportingFolder != System.Guid.Empty)
				{
					ITreeBase obj;
					obj = this.Root().Cache.GetObject(m_IDReportingFolder);
					if (obj is ReportingFolder)
					{
						return (ReportingFolder)obj;
					}
					else
					{
						ReportingFolders objs;
						objs = this.Root().Factory.CreateReportingFolders(null, this.IsReadOnly);
						objs.Init(WC_PREFIX + "ID='" + m_IDReportingFolder.ToString().ToUpper() + "'");
						return objs[m_IDReportingFolder];
					}
				}
				else
				{
					return null;
				}
			}
		}
		
		
		public double ChildOrder
		{
			get
			{
				OnAccess();
				return m_ChildOrder;
			}
			set
			{
				if (this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();
				}
				
				if (this.CanChange(true))
				{
					m_ChildOrder = value;
					SetChanged();
				}
			}
		}


		#endregion

		#region " Child methods "

		#region " GET ReportingPOVSettings "

		/// <summary>
		/// The collection is created once, on the first read, and only when this POV has a
		/// non-empty ID; until then the getter returns null. It is filtered on IDReportingPOV equal
		/// to the upper-case ID text, and Init receives !IsNew as its second argument, so a POV
		/// that is still new passes false.
		/// </summary>
		public ReportingPOVSettings ReportingPOVSettings
		{
			get
			{
				if (m_ReportingPOVSettings == null)
				{
					if (this.Identification() != System.Guid.Empty)
					{
						m_ReportingPOVSettings = this.Root().Factory.CreateReportingPOVSettings(this, this.IsReadOnly);
						m_ReportingPOVSettings.Init(WC_PREFIX + "IDReportingPOV='" + this.Identification().ToString().ToUpper() + "'", ! this.IsNew);
					}
				}
				return m_ReportingPOVSettings;
			}
		}
		#endregion

		#endregion
	}
}
