/*
 * Represents one node of a string hierarchy tree. It maps six columns (ID, owning hierarchy, name,
 * parent member, shared string and child order) between a DataRow and private fields:
 * RefreshMember reads them and UpdateMember writes them back. Child nodes live in a
 * ProjectStringHierarchyMembers collection that is created on first access and filtered on
 * IDParentStringHierarchyMember equal to this node's ID, and refresh, unload and update pass down
 * through it. Property setters go through CanChange and then SetChanged. Related objects are
 * looked up in Root().Cache first and otherwise fetched through a one-row collection query.
 */
using System;
using System.Collections.Specialized;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools ;
using AlnoLix.Tools.Log;
using System.Data;
namespace AlnoLix.Tree
{
	public class ProjectStringHierarchyMember : DataObjectBase
	{	
		#region Generated constants
		/// <summary>
		/// The MEMBER_ constants are the column names. DataMembers, RefreshMember's counterpart
		/// UpdateMember and the where clauses below all use them, so renaming one changes every one
		/// of those places.
		/// </summary>
		internal const string CLASSNAME = "ProjectStringHierarchyMember" ;
		internal const string OBJECT_TYPE = "ProjectStringHierarchyMember" ;
		internal const bool OBJECTGROUP_SSO = false ;
		internal const string MEMBER_ID = "ID" ;
		internal const string MEMBER_IDPROJECTSTRINGHIERARCHY = "IDProjectStringHierarchy" ;
		internal const string MEMBER_NAME = "Name" ;
		internal const string MEMBER_IDPARENTSTRINGHIERARCHYMEMBER = "IDParentStringHierarchyMember" ;
		internal const string MEMBER_IDPROJECTSHAREDSTRING = "IDProjectSharedString" ;
		internal const string MEMBER_CHILDORDER = "ChildOrder" ;
		#endregion 
		private System.Guid m_ID ;
		private System.Guid m_IDProjectStringHierarchy ;
		private System.Guid m_IDParentStringHierarchyMember ;
		private System.Guid m_IDProjectSharedString;
		private double m_ChildOrder;
		private string m_Name = string.Empty ;
		/// <summary>
		/// Child collection. It stays null until the ProjectStringHierarchyMembers getter runs on a
		/// member with a non-empty ID, and Clear sets it back to null so that the next access
		/// rebuilds it.
		/// </summary>
		private ProjectStringHierarchyMembers m_ProjectStringHierarchyMembers;
		
		#region Property name mappings
		public static string Property_ID
		{
			get
			{
				return ProjectStringHierarchyMember.MEMBER_ID;	
			}
		}
		public static string Property_IDProjectStringHierarchy
		{
			get
			{
				return ProjectStringHierarchyMember.MEMBER_IDPROJECTSTRINGHIERARCHY;	
			}
		}
		
		public static string Property_Name
		{
			get
			{
				return ProjectStringHierarchyMember.MEMBER_NAME;	
			}
		}
		public static string Property_IDParentStringHierarchyMember
		{
			get
			{
				return ProjectStringHierarchyMember.MEMBER_IDPARENTSTRINGHIERARCHYMEMBER;	
			}
		}
		
		public static string Property_IDProjectSharedString
		{
			get
			{
				return ProjectStringHierarchyMember.MEMBER_IDPROJECTSHAREDSTRING;
			}
		}
		
		public static string Property_ChildOrder
		{
			get
			{
				return ProjectStringHierarchyMember.MEMBER_CHILDORDER;	
			}
		}
		
		#endregion
		
		#region Implementation
		/// <summary>
		/// Returns the same six column names that UpdateMember writes, as a new collection on each
		/// call.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			StringCollection strColl = new StringCollection() ;
			strColl.Add(ProjectStringHierarchyMember.MEMBER_ID);
			strColl.Add(ProjectStringHierarchyMember.MEMBER_IDPROJECTSTRINGHIERARCHY);
			strColl.Add(ProjectStringHierarchyMember.MEMBER_NAME);
			strColl.Add(ProjectStringHierarchyMember.MEMBER_IDPARENTSTRINGHIERARCHYMEMBER);
			strColl.Add(ProjectStringHierarchyMember.MEMBER_IDPROJECTSHAREDSTRING);
			strColl.Add(ProjectStringHierarchyMember.MEMBER_CHILDORDER);
			
			return strColl;
		}
		
		protected internal ProjectStringHierarchyMember(DataCollectionBase Parent,bool ReadOnly):
				base(Parent,ReadOnly)
		{}
		/// <summary>
		/// Retrieve the <c>ID</c> property.
		/// </summary>
		public override Guid Identification()
		{
			return this.m_ID ;
		}
		
		internal override void Identification(System.Guid ID)
		{
			this.m_ID = ID;
		}

		internal override string IdentificationColumn()
		{
			return ProjectStringHierarchyMember.MEMBER_ID;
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
		/// Retrieve the name property.
		/// </summary>
		public override string IdentificationName()
		{
			OnAccess();
			return this.m_Name ;
		}
		
		/// <summary>
		/// Retrieve the type name of this member.
		/// </summary>
		public override string ObjectType()
		{
			return ProjectStringHierarchyMember.OBJECT_TYPE;
		}
		
		static public string ObjectName()
		{
			return ProjectStringHierarchyMember.OBJECT_TYPE;
		}
		
		protected override void RefreshCollections()
		{
			
			// A member with an empty ID has no identity yet, so there is no child query to rerun.
			// A child collection that was never loaded is also left alone.
			if(Identification() == Guid.Empty)
				return;

			if(m_ProjectStringHierarchyMembers != null)
			{
				m_ProjectStringHierarchyMembers.ForceRefresh();
			}
		}

		/// <summary>
		/// Always returns true, whatever the member's name.
		/// </summary>
		protected override bool MakeNameUnique()
		{
						return true;				
		}

		/// <summary>
		/// Resets the hierarchy, name, parent and shared-string references and drops the child
		/// collection. m_ID and m_ChildOrder keep their current values.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			
			m_IDProjectStringHierarchy = Guid.Empty ;
			m_Name = string.Empty ;
			m_IDParentStringHierarchyMember = Guid.Empty;
			m_IDProjectSharedString = Guid.Empty;

			m_ProjectStringHierarchyMembers = null ;
			
		}
		
		/// <summary>
		/// Lazy loading is off for this type, which matches the empty LoadLazy below.
		/// </summary>
		internal override bool SupportLazyLoading() 
		{
			return false;
		}
		
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// ID columns are parsed from their string form. Only IDParentStringHierarchyMember may
			// be DBNull: a top-level node with no parent gets Guid.Empty. ID,
			// IDProjectStringHierarchy, Name, IDProjectSharedString and ChildOrder must hold
			// values.
			m_ID = DWConvertion.ToGuid((dr["ID"]).ToString()) ;
			m_IDProjectStringHierarchy = DWConvertion.ToGuid((dr["IDProjectStringHierarchy"]).ToString()) ;
			m_Name = (string)dr["Name"] ;
			if( !(dr["IDParentStringHierarchyMember"] is DBNull) )
				m_IDParentStringHierarchyMember = DWConvertion.ToGuid((dr["IDParentStringHierarchyMember"]).ToString()) ;
			else
				m_IDParentStringHierarchyMember = Guid.Empty;
			m_IDProjectSharedString = DWConvertion.ToGuid((dr["IDProjectSharedString"]).ToString());
			m_ChildOrder = Convert.ToDouble(dr["ChildOrder"]);
		}
		
		/// <summary>
		/// Each value is placed at the index of its column name in dt, so the table's column order
		/// does not matter, but every listed column must exist, because IndexOf returns -1 for a
		/// missing one. A Guid.Empty parent is written as DBNull, which mirrors RefreshMember: a
		/// top-level node goes out as NULL and comes back as Guid.Empty.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			arr[dt.Columns.IndexOf(ProjectStringHierarchyMember.MEMBER_ID)] = m_ID ;
			arr[dt.Columns.IndexOf(ProjectStringHierarchyMember.MEMBER_IDPROJECTSTRINGHIERARCHY)] = m_IDProjectStringHierarchy ;
			arr[dt.Columns.IndexOf(ProjectStringHierarchyMember.MEMBER_NAME)] = m_Name ;
			if(m_IDParentStringHierarchyMember.Equals(Guid.Empty))
				arr[dt.Columns.IndexOf(ProjectStringHierarchyMember.MEMBER_IDPARENTSTRINGHIERARCHYMEMBER)] = DBNull.Value ;
			else
				arr[dt.Columns.IndexOf(ProjectStringHierarchyMember.MEMBER_IDPARENTSTRINGHIERARCHYMEMBER)] = m_IDParentStringHierarchyMember ;
			arr[dt.Columns.IndexOf(ProjectStringHierarchyMember.MEMBER_IDPROJECTSHAREDSTRING)] = m_IDProjectSharedString;
			arr[dt.Columns.IndexOf(ProjectStringHierarchyMember.MEMBER_CHILDORDER)] = m_ChildOrder;
		}
		
		protected override void UpdateMemberFinished()
		{
		}
		#region Lazy Loading & Garbage Collection
		/// <summary>
		/// Does nothing in either branch, because SupportLazyLoading returns false.
		/// </summary>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if (IsValid == false)
			{
			}
		}
		
		/// <summary>
		/// Only a recursive call reaches the children, and only when the child collection has
		/// already been created.
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			if ((recursive)&&(m_ProjectStringHierarchyMembers!=null))
			{
				m_ProjectStringHierarchyMembers.UnloadLazyProperties(recursive);
			}
		}
		#endregion
		
		#region update
		/// <summary>
		/// An invalid member is skipped and still reports success. Only a checked-out or new member
		/// is written, and the child collection is then updated when recursive is set and it is
		/// loaded. The first step that returns false stops the walk and is returned.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if ( IsValid )
			{
				if ((IsCheckedout) ||(IsNew))
				{
					if (!Update(throwException))
						return false;
				}
				if (recursive)
				{
					if ((m_ProjectStringHierarchyMembers != null)&&(!m_ProjectStringHierarchyMembers.UpdateChilds(recursive,throwException)))
						return false;
				}
				
			}
			return true;
		}
		#endregion
		#endregion
		
		#region Public API
		/// <summary>
		/// Retrieve the <c>ID</c> property.
		/// </summary>
		public Guid ID
		{
			get
			{
				return this.m_ID;
			}
		}
		
		/// <summary>
		/// Retrieve the Parent.
		/// </summary>
		public ProjectStringHierarchyMembers Parent
		{
			get
			{
				
				OnAccess();
				
				return (ProjectStringHierarchyMembers)m_Parent;
			}
		}
		
		/// <summary>
		/// Retrieve the History True if we have history data.
		/// </summary>
		public ProjectStringHierarchyMemberHistories History
		{
			get
			{
				// Each read calls the factory again with this member, rather than caching a
				// histories object here.
				return Root().Factory.CreateProjectStringHierarchyMemberHistories(Root(), this);
			}
		}
		
		/// <summary>
		/// Retrieve/Update the <c>IDProjectStringHierarchy</c> property.
		/// </summary>
		public System.Guid IDProjectStringHierarchy
		{
			get
			{
				OnAccess();
				return this.m_IDProjectStringHierarchy;
			}
			set
			{
				// All setters follow this pattern: they refresh first only if Root allows it, and
				// the assignment plus SetChanged happen only when CanChange(true) agrees.
				// Otherwise the new value is dropped without an error.
				if( Root().AllowSetterToRefreshMember ) OnAccess();
				if ( CanChange(true) )
				{
					m_IDProjectStringHierarchy = value ;
					SetChanged();
				}
			}
		}
		
		public ProjectStringHierarchy ProjectStringHierarchy
		{
			get
			{
				// An empty ID returns null here, while ProjectSharedString throws in the same
				// case. On a cache miss a fresh collection is filtered on the upper-case GUID
				// text. The key indexer then returns null or throws according to
				// Root().IndexerThrowsException when no row is found.
				if (m_IDProjectStringHierarchy != Guid.Empty)
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDProjectStringHierarchy);
					if(obj is ProjectStringHierarchy)
						return (ProjectStringHierarchy)obj;
					
					ProjectStringHierarchys colObjs = Root().Factory.CreateProjectStringHierarchys(null,IsReadOnly);
					colObjs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProjectStringHierarchy.ToString().ToUpper() + "'");
					return colObjs[m_IDProjectStringHierarchy];
				}
				return null;
			}
		}

		/// <summary>
		/// Retrieve/Update the <c>Name</c> property.
		/// </summary>
		public string Name
		{
			get
			{
				OnAccess();
				return this.m_Name;
			}
			set
			{
				if( Root().AllowSetterToRefreshMember ) OnAccess();
				if ( CanChange(true) )
				{
					m_Name = value ;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Retrieve/Update the <c>IDParentStringHierarchyMember</c> property.
		/// </summary>
		public Guid IDParentStringHierarchyMember
		{
			get
			{
				OnAccess();
				return this.m_IDParentStringHierarchyMember;
			}
			set
			{
				if( Root().AllowSetterToRefreshMember ) OnAccess();
				if ( CanChange(true) )
				{
					m_IDParentStringHierarchyMember = value ;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Reads the field without calling OnAccess. The internal setter skips CanChange and
		/// SetChanged, so a change made through it is not marked as a change.
		/// </summary>
		public Guid ProjectSharedStringID
		{
			get { return m_IDProjectSharedString; }
			internal set { m_IDProjectSharedString = value; }
		}
		
		/// <summary>
		/// Retrieve/Update ProjectSharedString object.
		/// </summary>
		public ProjectSharedString ProjectSharedString
		{
			get
			{
				OnAccess();
				
				if (m_IDProjectSharedString != Guid.Empty )
				{
					ITreeBase obj = Root().Cache.GetObject(m_IDProjectSharedString);
					if(obj is ProjectSharedString)
						return (ProjectSharedString)obj;
					
					ProjectSharedStrings colObjs = Root().Factory.CreateProjectSharedStrings(null,IsReadOnly);
					colObjs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDProjectSharedString.ToString().ToUpper() + "'");
					return colObjs[m_IDProjectSharedString];
				}
				// The shared string reference is required: an empty ID throws instead of returning
				// null.
				throw new EmptyMemberPropertyException(ObjectType(),Identification(),"ProjectSharedString");
			}
			set
			{
				if( Root().AllowSetterToRefreshMember ) OnAccess();
				
				if ( CanChange(true) )
				{
					// Null is rejected, and so is an object from a different Root; that exception
					// carries both roots' CosID values. Only the ID of the given object is stored,
					// and the object itself is resolved again on each read.
					if(value!=null)
					{
						if (Root() == value.Root())
						{
							m_IDProjectSharedString = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root
								,ObjectType()
								,Root().CosID
								,value.Root().CosID);
						}
					}
					else throw new DWCoreEmptyArgumentException("ProjectSharedString");

					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Retrieve/Update the <c>ChildOrder</c> property.
		/// </summary>
		public double ChildOrder
		{
			get
			{
				OnAccess();
				return this.m_ChildOrder;
			}
			set
			{
				if( Root().AllowSetterToRefreshMember ) OnAccess();
				if ( CanChange(true) )
				{
					m_ChildOrder = value ;
					SetChanged();
				}
			}
		}
		public ProjectStringHierarchyMembers ProjectStringHierarchyMembers
		{
			get
			{
				// The collection is built once, and only for a member with an ID; an empty ID
				// returns null. Its filter selects rows whose IDParentStringHierarchyMember equals
				// this ID in upper case, and !IsNew is passed as the second Init argument.
				if (m_ProjectStringHierarchyMembers==null && Identification()!=Guid.Empty)
				{
					m_ProjectStringHierarchyMembers = Root().Factory.CreateProjectStringHierarchyMembers(this,IsReadOnly);
					m_ProjectStringHierarchyMembers.Init(WC_PREFIX + ProjectStringHierarchyMember.Property_IDParentStringHierarchyMember + "='" 
						+ Identification().ToString().ToUpper() + "'",!IsNew);
				}
				return m_ProjectStringHierarchyMembers;
			}
		}
		
		#endregion
	}
}
