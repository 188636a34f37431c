using System;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Data;
using AlnoLix.ServerAPI.Database;
using System.Collections.Specialized;
using AlnoLix.Tools.Security;
using System.Security.Principal;
using System.Security;
using AlnoLix.Tools.Exceptions;

namespace AlnoLix.Tree
{
	/// <summary>
	///	VisualFrameworkMenuAction object is a {Business Tier} instance.
	/// Inherits from DataObjectBase abstract class, which implements the framework
	/// for self-deserialization and DIWA infrastructure.
	/// 
	/// VisualFrameworkMenuAction objects can also be validated and authorized with the 
	/// integrated rules engine found in the abstract base classes.
	/// Also, business logic are encapsulated in this class.
	/// 
	/// Object type specific information (constants, object data, methods and properties, etc.).
	/// </summary>
	public class VisualFrameworkMenuAction : DataObjectBase
	{

		#region Object type specific constants and attributes
		// Required constants
		internal const string CLASSNAME = "VisualFrameworkMenuAction";
		/// <summary>
		/// The object type string is used to select history rows, so renaming it breaks the history
		/// lookups.
		/// </summary>
		internal const string OBJECT_TYPE = "VisualFrameworkMenuAction";
		/// <summary>
		/// False marks menu-action links as outside the SSO object group, which IsSsoMember
		/// reports.
		/// </summary>
		internal const bool OBJECTGROUP_SSO = false;
		
		// Attribute names
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORKACTION = "IDVisualFrameworkAction";
		internal const string MEMBER_IDVISUALFRAMEWORKMENU = "IDVisualFrameworkMenu";
		#endregion

		#region Object type specific attributes

		// Object type specific attribute definitions
		private System.Guid m_ID;
		private System.Guid m_IDVisualFrameworkAction;
		private System.Guid m_IDVisualFrameworkMenu;
		#endregion

		#region Properties used to inspect the object type

		/// <summary>
		/// These static names must match the database column names that RefreshMember and
		/// UpdateMember use.
		/// </summary>
		public static string Property_ID {get {return VisualFrameworkMenuAction.MEMBER_ID;}}
		public static string Property_IDVisualFrameworkAction {get {return VisualFrameworkMenuAction.MEMBER_IDVISUALFRAMEWORKACTION;}}
		public static string Property_IDVisualFrameworkMenu {get {return VisualFrameworkMenuAction.MEMBER_IDVISUALFRAMEWORKMENU;}}

		#endregion

		#region Constructors

		#region Self deserialization + Members

		/// <summary>
		/// Events and members that are handeled by the self deserialization constructor. 
		/// </summary>
		internal override StringCollection DataMembers()
		{
			// Create collection instance
			StringCollection collection = new StringCollection();
			// Every member listed here is expected as a column in RefreshMember and UpdateMember,
			// so keep the three lists in sync.
			collection.Add(VisualFrameworkMenuAction.MEMBER_ID);
			collection.Add(VisualFrameworkMenuAction.MEMBER_IDVISUALFRAMEWORKACTION);
			collection.Add(VisualFrameworkMenuAction.MEMBER_IDVISUALFRAMEWORKMENU);
			return collection;
		}

		#endregion


		#region Default constructors

		/// <summary>
		/// Use the Init method to initialize this object.
		/// </summary>
		protected internal VisualFrameworkMenuAction(DataCollectionBase Parent, bool ReadOnly)
			:
			base(Parent, ReadOnly)
		{
		}



		#endregion

		#endregion

		#region Object specific methods and properties

		public override System.Guid Identification() {return m_ID;}
		internal override void Identification(System.Guid ID) {m_ID = ID;}
		internal override String IdentificationColumn() {return MEMBER_ID;}
		internal override bool IsSsoMember() {return OBJECTGROUP_SSO;}
		/// <summary>
		/// True allows this link to be added under parents of more than one type.
		/// </summary>
		internal override bool MultipleParentType() {return true;}
		/// <summary>
		/// A link has no name of its own, so an empty name is reported.
		/// </summary>
		public override string IdentificationName() {return string.Empty;}
		public override string ObjectType() {return OBJECT_TYPE;}
		public static string ObjectName() {return OBJECT_TYPE;}

		/// <summary>
		/// Refreshes the member collections of this object.
		/// </summary>
		protected override void RefreshCollections() 
		{
			// A link with no ID yet has nothing to refresh. It has no child collections in any
			// case.
			if (this.ID == Guid.Empty)
				return;
		}


		#endregion

		#region Object type specific HIDDEN methods and properies

		/// <summary>
		/// Overridden makeNameUnique
		/// </summary>
		/// <returns></returns>
		protected override bool MakeNameUnique()
		{
			// Links carry no name, so nothing is made unique.
			return false;
		}


		/// <summary>
		/// Clear DIWA9 member.
		/// </summary>
		protected internal override void Clear()
		{
			// The base clear runs first, then the two foreign keys are emptied. m_ID is left as it
			// is.
			base.Clear();
			m_IDVisualFrameworkAction = Guid.Empty;
			m_IDVisualFrameworkMenu = Guid.Empty;
		}

		/// <summary>
		/// Supports this object lazy loading
		/// </summary>
		/// <returns>true, if lazy loading is supported</returns>
		internal override bool SupportLazyLoading()
		{
			return false;
		}


		/// <summary>
		/// Returns the VisualFrameworkMenuAction history collection object.
		/// </summary>
		public VisualFrameworkMenuActionHistories History
		{
			get 
			{ 				
				// Each access builds a new history collection through the factory, so keep the
				// result in a local instead of reading the property repeatedly.
				return this.Root().Factory.CreateVisualFrameworkMenuActionHistories(this.Root(), this);
			}
		}	
	
		#endregion
	
		#region IObjecteventhandlers

		/// <summary>
		/// Handle members during refresh.
		/// </summary>
		/// <param name="dr">datarow</param>
		internal override void RefreshMember(DataRow dr)
		{
			// The column values are turned into text and then into a Guid. How DBNull is handled
			// depends on DWConvertion.ToGuid.
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr[VisualFrameworkMenuAction.MEMBER_ID].ToString());
			m_IDVisualFrameworkAction = AlnoLix.Tools.DWConvertion.ToGuid(dr[VisualFrameworkMenuAction.MEMBER_IDVISUALFRAMEWORKACTION].ToString());
			m_IDVisualFrameworkMenu = AlnoLix.Tools.DWConvertion.ToGuid(dr[VisualFrameworkMenuAction.MEMBER_IDVISUALFRAMEWORKMENU].ToString());
		}

		/// <summary>
		/// Handle members to be updated.
		/// </summary>
		/// <param name="dt">datatable</param>
		/// <param name="arr">row in array of o</param>
		protected override void UpdateMember(DataTable dt, ref object [] arr)
		{
			// Values are placed by column name, so the column order of dt does not matter. A
			// missing column gives index -1 and throws.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORKACTION)] = m_IDVisualFrameworkAction;
			arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORKMENU)] = m_IDVisualFrameworkMenu;
		}

		/// <summary>
		/// Perform additional tasks after update
		/// </summary>
		protected override void UpdateMemberFinished() 
		{
		}


		/// <summary>
		/// If object is marked for lazy loading, init member collections and refresh attributes at first access.
		/// </summary>
		/// <param name="dr">This is the member datarow for the object. It is not null if refresh==true.</param>
		/// <param name="refresh">This parameter is set if refresh is true. Default is false.</param>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if ( IsValid ) { }
		}


		/// <summary>
		/// Frees all unchanged values on request and this object is NOT checked out.
		/// (doesn't release subordinated collections when not part of thisobjects load)
		/// </summary>
		/// <param name="recursive">if true init all subordinated collections recursive</param>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
		}


		/// <summary>
		/// Updates this object and the instances in all member collections.
		/// </summary>
		/// <param name="recursive">'true' to update the hierarchy.</param>
		/// <param name="throwException">'true' to propagate the exception upwards in the exception handling hierarchy.</param>
		/// <returns>Whether or not the object was successfully persisted.</returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException) 
		{
			if (IsValid)
			{
				// Only new or checked-out links are written. An unchanged link counts as success.
				if (IsCheckedout || IsNew)
				{
					// A failed update is reported as false unless throwException makes Update
					// throw.
					if (!Update(throwException))
					{
						return false;
					}
				}
			}

			return true;
		}
		#endregion

		#region External properties

		/// <summary>
		/// Returns the ID.
		/// </summary>
		public System.Guid ID { get { return m_ID; } }
		
		/// <summary>
		/// Returns the parent collection.
		/// </summary>
		public VisualFrameworkMenuActions Parent 
		{
			get 
			{
				OnAccess();
				// The cast fails if the parent collection is not a VisualFrameworkMenuActions.
				return (VisualFrameworkMenuActions) m_Parent;
			}
		}

		
		/// <summary>
		/// (Related Key) Gets of sets the member <c>IDVisualFrameworkAction</c> of type <c>System.Guid</c> in the database (Data Access Layer).
		/// </summary>
		/// <remarks>VisualFrameworkAction.</remarks>
		public System.Guid VisualFrameworkActionID
		{
			get { return m_IDVisualFrameworkAction; } 
			internal set { m_IDVisualFrameworkAction = value; } 
		}
		
		
		/// <summary>
		/// (Object Reference) Gets of sets the object <c>VisualFrameworkAction</c> of type <c>AlnoLix.Tree.VisualFrameworkAction</c> in the database (Data Access Layer).
		/// This attribute reference one single object.
		/// </summary>
		/// <remarks>VisualFrameworkAction.</remarks>
		public AlnoLix.Tree.VisualFrameworkAction VisualFrameworkAction
		{
			get 
			{ 
				// An empty foreign key throws EmptyMemberPropertyException instead of returning
				// null.
				if (m_IDVisualFrameworkAction != Guid.Empty)
				{
					// The cache is tried first. On a miss, a one-row collection is loaded by ID.
					ITreeBase obj = this.Root().Cache.GetObject(m_IDVisualFrameworkAction);
					if (obj is VisualFrameworkAction)
					{
						return (VisualFrameworkAction)obj;
					}
					else
					{
						VisualFrameworkActions visualframeworkactions = this.Root().Factory.CreateVisualFrameworkActions(null, IsReadOnly);
						// The ID in the where clause is upper case, to match how IDs are compared
						// in the database text.
						visualframeworkactions.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + m_IDVisualFrameworkAction.ToString().ToUpper() + "'");
						// If the row does not exist, the result depends on the collection indexer
						// and can be null or an exception.
						return visualframeworkactions[m_IDVisualFrameworkAction];
					}
				}
				else 
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "VisualFrameworkAction");
				}
			}
			set 
			{ 
				// When enabled, the object is refreshed before the change, so the check in
				// CanChange sees current data.
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}

				// When CanChange refuses, the assignment is silently ignored.
				if (CanChange(true)) 
				{
					if (value != null)
					{
						// Linked objects must share the same Root, because the link stores only
						// the ID and resolves it through this Root's cache.
						if (this.Root() == value.Root())
						{
							m_IDVisualFrameworkAction = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(
								InconsistentMemberPropertyException.Property.Root,
								this.ObjectType(),
								this.Root().CosID,
								value.Root().CosID
							);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("VisualFrameworkAction");
					}
					// Only reached after a successful assignment, because both failing branches
					// throw.
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// (Related Key) Gets of sets the member <c>IDVisualFrameworkMenu</c> of type <c>System.Guid</c> in the database (Data Access Layer).
		/// </summary>
		/// <remarks>VisualFrameworkMenu.</remarks>
		public System.Guid VisualFrameworkMenuID
		{
			get { return m_IDVisualFrameworkMenu; } 
			internal set { m_IDVisualFrameworkMenu = value; } 
		}
		
		
		/// <summary>
		/// (Object Reference) Gets of sets the object <c>VisualFrameworkMenu</c> of type <c>AlnoLix.Tree.VisualFrameworkMenu</c> in the database (Data Access Layer).
		/// This attribute reference one single object.
		/// </summary>
		/// <remarks>VisualFrameworkMenu.</remarks>
		public AlnoLix.Tree.VisualFrameworkMenu VisualFrameworkMenu
		{
			get 
			{ 
				// Same rules as VisualFrameworkAction: an empty key throws, the cache is tried
				// first, then a load by upper-case ID.
				if (m_IDVisualFrameworkMenu != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDVisualFrameworkMenu);
					if (obj is VisualFrameworkMenu)
					{
						return (VisualFrameworkMenu)obj;
					}
					else
					{
						VisualFrameworkMenus visualframeworkmenus = this.Root().Factory.CreateVisualFrameworkMenus(null, IsReadOnly);
						visualframeworkmenus.Init(DataObjectBase.WC_PREFIX + MEMBER_ID + "='" + m_IDVisualFrameworkMenu.ToString().ToUpper() + "'");
						return visualframeworkmenus[m_IDVisualFrameworkMenu];
					}
				}
				else 
				{
					throw new EmptyMemberPropertyException(this.ObjectType(), this.Identification(), "VisualFrameworkMenu");
				}
			}
			set 
			{ 
				if (this.Root().AllowSetterToRefreshMember)
				{
					this.OnAccess();
				}

				// Same rules as the VisualFrameworkAction setter: null or a different Root throws,
				// and a refused change is ignored.
				if (CanChange(true)) 
				{
					if (value != null)
					{
						if (this.Root() == value.Root())
						{
							m_IDVisualFrameworkMenu = value.Identification();
						}
						else
						{
							throw new InconsistentMemberPropertyException(
								InconsistentMemberPropertyException.Property.Root,
								this.ObjectType(),
								this.Root().CosID,
								value.Root().CosID
							);
						}
					}
					else
					{
						throw new DWCoreEmptyArgumentException("VisualFrameworkMenu");
					}
					SetChanged();
				}
			}
		}

		#endregion
	}
}
