/*
 * Maps one menu item row to typed fields and back. RefreshMember reads the ten named columns,
 * turning DBNull into Guid.Empty, null or a null ChildOrder. UpdateMember reverses that mapping
 * when it fills an update array. Public getters call OnAccess first. Setters refresh when the root
 * allows it, assign only when CanChange(true) holds, and then call SetChanged. Reference
 * properties resolve a stored Guid through the root cache, falling back to a one-row collection
 * query, and the child item and action collections are built lazily. RefreshCollections,
 * FreeUnchangedLazyProperties and UpdateWithChildCollections reach only child collections that
 * have already been created.
 */
#region


using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Exceptions;
using AlnoLix.Tools.Log;

#endregion

namespace AlnoLix.Tree
{	/// <summary>
	/// AlnoLix - VisualFrameworkMenuItem
	/// </summary>
	public class VisualFrameworkMenuItem : DataObjectBase
	{
		#region DWCore Members
		internal const string CLASSNAME = "VisualFrameworkMenuItem";
		internal const string OBJECT_TYPE = "VisualFrameworkMenuItem";
		internal const bool OBJECTGROUP_SSO = false;
		/// <summary>
		/// These strings serve both as the property names returned by the Property_ getters and as
		/// the column names read in RefreshMember and written in UpdateMember. Changing one changes
		/// the column used.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORKMENU = "IDVisualFrameworkMenu";
		internal const string MEMBER_IDPARENTMENUITEM = "IDParentMenuItem";
		internal const string MEMBER_CHILDORDER = "ChildOrder";
		internal const string MEMBER_ISSEPARATOR = "IsSeparator";
		internal const string MEMBER_IDPROJECTSHAREDSTRING = "IDProjectSharedString";
		internal const string MEMBER_IDPROJECTSHAREDSTRINGSHORTCUT = "IDProjectSharedStringShortCut";
		internal const string MEMBER_IDENTIFIER = "Identifier";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_IDSHAREDMEDIAICON = "IDSharedMediaIcon";
		// instance variables
		private Guid m_ID = Guid.Empty;
		private Guid m_IDVisualFrameworkMenu = Guid.Empty;
		private Guid m_IDParentMenuItem = Guid.Empty;
		private DoubleValue m_ChildOrder = new DoubleValue( DoubleValue.DefaultValue, false );
		private bool m_IsSeparator = false;
		private Guid m_IDProjectSharedString = Guid.Empty;
		private Guid m_IDProjectSharedStringShortCut = Guid.Empty;
		private int m_Identifier = 0; // default value
		private String m_Description = null;
		private Guid m_IDSharedMediaIcon = Guid.Empty;
		/// <summary>
		/// Both stay null until their property getter creates them and are set back to null by
		/// Clear.
		/// </summary>
		private VisualFrameworkMenuItems m_VisualFrameworkMenuItems = null; // lazy
		private VisualFrameworkMenuItemActions m_VisualFrameworkMenuItemActions = null; // lazy
		// member names
		public static string Property_ID { get { return MEMBER_ID; } }
		public static string Property_IDVisualFrameworkMenu { get { return MEMBER_IDVISUALFRAMEWORKMENU; } }
		public static string Property_IDParentMenuItem { get { return MEMBER_IDPARENTMENUITEM; } }
		public static string Property_ChildOrder { get { return MEMBER_CHILDORDER; } }
		public static string Property_IsSeparator { get { return MEMBER_ISSEPARATOR; } }
		public static string Property_IDProjectSharedString { get { return MEMBER_IDPROJECTSHAREDSTRING; } }
		public static string Property_IDProjectSharedStringShortCut { get { return MEMBER_IDPROJECTSHAREDSTRINGSHORTCUT; } }
		public static string Property_Identifier { get { return MEMBER_IDENTIFIER; } }
		public static string Property_Description { get { return MEMBER_DESCRIPTION; } }
		public static string Property_IDSharedMediaIcon { get { return MEMBER_IDSHAREDMEDIAICON; } }

		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			// A new collection is built on every call, listing the same ten column names.
			return new System.Collections.Specialized.StringCollection() { 
				MEMBER_ID, 
				MEMBER_IDVISUALFRAMEWORKMENU, 
				MEMBER_IDPARENTMENUITEM, 
				MEMBER_CHILDORDER, 
				MEMBER_ISSEPARATOR, 
				MEMBER_IDPROJECTSHAREDSTRING, 
				MEMBER_IDPROJECTSHAREDSTRINGSHORTCUT, 
				MEMBER_IDENTIFIER, 
				MEMBER_DESCRIPTION, 
				MEMBER_IDSHAREDMEDIAICON, 
			};
		}
		
		// constructors
		protected internal VisualFrameworkMenuItem(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}
		// TREEADAPTER
		public override Guid Identification() {return m_ID;}
		/// <summary>
		/// Assigns the field directly, bypassing CanChange and SetChanged.
		/// </summary>
		internal override void Identification(Guid ID) {m_ID = ID;}
		internal override string IdentificationColumn() {return MEMBER_ID;}
		internal override bool IsSsoMember() {return OBJECTGROUP_SSO;}
		internal override bool MultipleParentType() {return true;}
		public override string IdentificationName() {return string.Empty;}
		public override string ObjectType() {return OBJECT_TYPE;}
		public static string ObjectName() {return OBJECT_TYPE;}
		// end TREEADAPTER

		protected override void RefreshCollections()
		{
			// An item with an empty ID skips the refresh. Only child collections already created
			// are forced to refresh; the others load when first read.
			if (this.ID == Guid.Empty) return;
			if (m_VisualFrameworkMenuItems != null) m_VisualFrameworkMenuItems.ForceRefresh( ); // Lazy
			if (m_VisualFrameworkMenuItemActions != null) m_VisualFrameworkMenuItemActions.ForceRefresh( ); // Lazy
		}

		protected override bool MakeNameUnique() {return false;}
		
		// Clear Members
		protected internal override void Clear()
		{
			// base.Clear runs first and m_ID is left as it is. Dropping the lazy collections makes
			// the next access rebuild them with the current ID.
			base.Clear();
			m_IDVisualFrameworkMenu = Guid.Empty; // Default value
			m_IDParentMenuItem = Guid.Empty; // Default value
			m_ChildOrder.SetNull(); // Default value DoubleValue.DefaultValue only for Properties!
			m_IsSeparator = false; // Default value
			m_IDProjectSharedString = Guid.Empty; // Default value
			m_IDProjectSharedStringShortCut = Guid.Empty; // Default value
			m_Identifier = 0; // Default value
			m_Description = null; // Default value
			m_IDSharedMediaIcon = Guid.Empty; // Default value
			// clear lazy members
			m_VisualFrameworkMenuItems = null; // lazy
			m_VisualFrameworkMenuItemActions = null; // lazy
		}

		// keine lazy Member gefunden
		internal override bool SupportLazyLoading() {return false;}

		// contains business rules and not needed for each member
		internal override void RefreshMember(DataRow dr)
		{
			// ID is read with no DBNull check. Every nullable Guid column maps DBNull to
			// Guid.Empty, so the two are indistinguishable once loaded.
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString( ));
			if (!(dr[MEMBER_IDVISUALFRAMEWORKMENU] is DBNull)) 
				m_IDVisualFrameworkMenu = DWConvertion.ToGuid(dr[MEMBER_IDVISUALFRAMEWORKMENU].ToString( ));
			else m_IDVisualFrameworkMenu = Guid.Empty;
			if (!(dr[MEMBER_IDPARENTMENUITEM] is DBNull)) 
				m_IDParentMenuItem = DWConvertion.ToGuid(dr[MEMBER_IDPARENTMENUITEM].ToString( ));
			else m_IDParentMenuItem = Guid.Empty;
			if (!(dr[MEMBER_CHILDORDER] is DBNull)) 
				this.m_ChildOrder.Value = Convert.ToDouble( dr[MEMBER_CHILDORDER]);
			else m_ChildOrder.SetNull();
			m_IsSeparator = DWConvertion.ToBoolean(dr[MEMBER_ISSEPARATOR]);
			if (!(dr[MEMBER_IDPROJECTSHAREDSTRING] is DBNull)) 
				m_IDProjectSharedString = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTSHAREDSTRING].ToString( ));
			else m_IDProjectSharedString = Guid.Empty;
			if (!(dr[MEMBER_IDPROJECTSHAREDSTRINGSHORTCUT] is DBNull)) 
				m_IDProjectSharedStringShortCut = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTSHAREDSTRINGSHORTCUT].ToString( ));
			else m_IDProjectSharedStringShortCut = Guid.Empty;
			// Identifier has no DBNull check; Convert.ToInt32 on DBNull throws
			// InvalidCastException, so a null in that column aborts the refresh.
			m_Identifier = Convert.ToInt32( dr[MEMBER_IDENTIFIER]);
			if (!(dr[MEMBER_DESCRIPTION] is DBNull)) 
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			else m_Description = null;
			if (!(dr[MEMBER_IDSHAREDMEDIAICON] is DBNull)) 
				m_IDSharedMediaIcon = DWConvertion.ToGuid(dr[MEMBER_IDSHAREDMEDIAICON].ToString( ));
			else m_IDSharedMediaIcon = Guid.Empty;
		}

		// contains business rules and not needed for each member
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Each value goes to the array slot found by column name. DataColumnCollection.IndexOf
			// gives -1 for an unknown name, which makes the array write throw. Guid.Empty is
			// written back as DBNull, mirroring RefreshMember.
			arr[dt.Columns.IndexOf( MEMBER_ID)] = m_ID;
			
			if (m_IDVisualFrameworkMenu == Guid.Empty)
				arr[dt.Columns.IndexOf( MEMBER_IDVISUALFRAMEWORKMENU)] = DBNull.Value;
			else arr[dt.Columns.IndexOf( MEMBER_IDVISUALFRAMEWORKMENU)] = m_IDVisualFrameworkMenu;
			
			if (m_IDParentMenuItem == Guid.Empty)
				arr[dt.Columns.IndexOf( MEMBER_IDPARENTMENUITEM)] = DBNull.Value;
			else arr[dt.Columns.IndexOf( MEMBER_IDPARENTMENUITEM)] = m_IDParentMenuItem;
			
			// A ChildOrder marked null is written as DBNull; otherwise its double value is
			// written.
			if (m_ChildOrder.Null)
				arr[dt.Columns.IndexOf( MEMBER_CHILDORDER)] = DBNull.Value;
			else arr[dt.Columns.IndexOf( MEMBER_CHILDORDER)] = m_ChildOrder.Value;
			
			arr[dt.Columns.IndexOf( MEMBER_ISSEPARATOR)] = m_IsSeparator;
			
			if (m_IDProjectSharedString == Guid.Empty)
				arr[dt.Columns.IndexOf( MEMBER_IDPROJECTSHAREDSTRING)] = DBNull.Value;
			else arr[dt.Columns.IndexOf( MEMBER_IDPROJECTSHAREDSTRING)] = m_IDProjectSharedString;
			
			if (m_IDProjectSharedStringShortCut == Guid.Empty)
				arr[dt.Columns.IndexOf( MEMBER_IDPROJECTSHAREDSTRINGSHORTCUT)] = DBNull.Value;
			else arr[dt.Columns.IndexOf( MEMBER_IDPROJECTSHAREDSTRINGSHORTCUT)] = m_IDProjectSharedStringShortCut;
			
			arr[dt.Columns.IndexOf( MEMBER_IDENTIFIER)] = m_Identifier;
			// Description is stored as the string itself with no DBNull mapping, so a null string
			// is written as null.
			arr[dt.Columns.IndexOf( MEMBER_DESCRIPTION)] = m_Description;
			
			if (m_IDSharedMediaIcon == Guid.Empty)
				arr[dt.Columns.IndexOf( MEMBER_IDSHAREDMEDIAICON)] = DBNull.Value;
			else arr[dt.Columns.IndexOf( MEMBER_IDSHAREDMEDIAICON)] = m_IDSharedMediaIcon;
		}

		protected override void UpdateMemberFinished()
		{
		}
		
		// Load Lazy
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			// the property was loaded, only if this object is valid or createent new
			if (IsValid) { }
		}

		// UnloadLazyProperties for the property
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			// Only a recursive call passes unloading on, and only to child collections already
			// created; a non-recursive call does nothing here.
			if (recursive)
			{
				if (m_VisualFrameworkMenuItems != null) m_VisualFrameworkMenuItems.UnloadLazyProperties( recursive);
				if (m_VisualFrameworkMenuItemActions != null) m_VisualFrameworkMenuItemActions.UnloadLazyProperties( recursive);
			}
		}
		
		/// <summary>
		/// Update VisualFrameworkMenuItem and all CollectionClasses
		/// </summary>
		/// <param name="recursive">Update all child Collection and Objects</param>
		/// <param name="throwException"></param>
		/// <returns>true, when all Update without any exception returned true</returns>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// An invalid object reports true without saving. The item saves itself only when
			// checked out or new, and a false from Update stops before any child is touched.
			// Children are then saved actions first, then items. For example, if Update succeeds
			// but the actions return false, the result is false and the child items are not saved.
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					// update itself
					if (!this.Update( throwException))
						return false;    
				} // next is to update all dependant Collections. Maybe there are changes to add or to remove
				if (recursive && m_VisualFrameworkMenuItemActions != null) if (!m_VisualFrameworkMenuItemActions.UpdateChilds( recursive, throwException)) return false;
				if (recursive && m_VisualFrameworkMenuItems != null) if (!m_VisualFrameworkMenuItems.UpdateChilds( recursive, throwException)) return false;
			}
			return true;
		}
		#endregion

		#region code behind this class

// the ID of the BO
public Guid ID
{
	get { return m_ID; }	
}
/// <summary>
/// The cast throws InvalidCastException if m_Parent is some other collection type; a null parent
/// gives null.
/// </summary>
public VisualFrameworkMenuItems Parent { get { OnAccess(); return (VisualFrameworkMenuItems) this.m_Parent; } }
public VisualFrameworkMenuItemHistories History
{
	get
	{
		// Builds a new history collection on every read; nothing is cached in this object.
		return Root().Factory.CreateVisualFrameworkMenuItemHistories( Root(), this);
	}
}

// IDVisualFrameworkMenu - primary
public Guid IDVisualFrameworkMenu
{
	get { OnAccess();return m_IDVisualFrameworkMenu;}
	set 
	{
		// The same setter pattern repeats for each plain property. When CanChange(true) is false
		// the value is dropped and SetChanged is not called.
		if (Root().AllowSetterToRefreshMember) { OnAccess(); } // refresh data and stamp version
		if (CanChange(true)) 
		{
			m_IDVisualFrameworkMenu = value;
			SetChanged();
		}
	}
	}
// IDParentMenuItem - primary
public Guid IDParentMenuItem
{
	get { OnAccess();return m_IDParentMenuItem;}
	set 
	{
		if (Root().AllowSetterToRefreshMember) { OnAccess(); } // refresh data and stamp version
		if (CanChange(true)) 
		{
			m_IDParentMenuItem = value;
			SetChanged();
		}
	}
	}
// ChildOrder - primary
public DoubleValue ChildOrder
{
	get { OnAccess();return m_ChildOrder;}
	set 
	{
		if (Root().AllowSetterToRefreshMember) { OnAccess(); } // refresh data and stamp version
		if (CanChange(true)) 
		{
			// The whole DoubleValue instance is replaced, not just its value.
			m_ChildOrder = value;
			SetChanged();
		}
	}
	}
// IsSeparator - primary
public bool IsSeparator
{
	get { OnAccess();return m_IsSeparator;}
	set 
	{
		if (Root().AllowSetterToRefreshMember) { OnAccess(); } // refresh data and stamp version
		if (CanChange(true)) 
		{
			m_IsSeparator = value;
			SetChanged();
		}
	}
	}

//IDProjectSharedString - NEW HARDCODED
// GetProperty / SetProperty for ProjectSharedString
	// this is the real property
	public Guid ProjectSharedStringID
	{
		// Unlike ProjectSharedString, this getter skips OnAccess, and its internal setter skips
		// CanChange and SetChanged.
		get    { return  m_IDProjectSharedString;}
		internal set {m_IDProjectSharedString = value;}
	}

	public ProjectSharedString ProjectSharedString
	{
		get 
		{ 
			OnAccess();
			// An empty id yields null. A cached ProjectSharedString is returned directly;
			// otherwise a collection filtered on the upper-case id is built and indexed by that
			// Guid, and its result is returned.
			if (m_IDProjectSharedString != Guid.Empty) 
			{
				ITreeBase ret = Root().Cache.GetObject(m_IDProjectSharedString);
				if (ret is ProjectSharedString) return (ProjectSharedString) ret;
				ProjectSharedStrings coll = Root().Factory.CreateProjectSharedStrings(null, IsReadOnly);
				coll.Init( DataObjectBase.WC_PREFIX + "ID='"+m_IDProjectSharedString.ToString().ToUpper()+"'"); // hier ID direkt ueberschreiben
				return coll[m_IDProjectSharedString]; 
			}
			return null;
		}
		set 
		{
			if (Root().AllowSetterToRefreshMember) { OnAccess(); } // refresh data and stamp version
			if (CanChange(true)) 
			{
				if (value != null) 
				{
                    // Only an object from the same Root is linked. One from another Root or null
                    // clears the id to Guid.Empty, and SetChanged runs in every case.
                    if (this.Root( ) == value.Root( ))
                        m_IDProjectSharedString = value.Identification( );
                    else
                        m_IDProjectSharedString = Guid.Empty;
				}
				else m_IDProjectSharedString = Guid.Empty;
				SetChanged();
			}
		}
	}
//IDProjectSharedStringShortCut - NEW HARDCODED
// GetProperty / SetProperty for ProjectSharedStringShortCut
	// this is the real property
	public Guid ProjectSharedStringShortCutID
	{
		// Same pattern as ProjectSharedStringID: no OnAccess on read and no change tracking on the
		// internal set.
		get    { return  m_IDProjectSharedStringShortCut;}
		internal set {m_IDProjectSharedStringShortCut = value;}
	}

	public ProjectSharedString ProjectSharedStringShortCut
	{
		get 
		{ 
			OnAccess();
			// Resolves the shortcut id exactly like ProjectSharedString, through the cache first
			// and then a one-row ProjectSharedStrings query.
			if (m_IDProjectSharedStringShortCut != Guid.Empty) 
			{
				ITreeBase ret = Root().Cache.GetObject(m_IDProjectSharedStringShortCut);
				if (ret is ProjectSharedString) return (ProjectSharedString) ret;
				ProjectSharedStrings coll = Root().Factory.CreateProjectSharedStrings(null, IsReadOnly);
				coll.Init( DataObjectBase.WC_PREFIX + "ID='"+m_IDProjectSharedStringShortCut.ToString().ToUpper()+"'"); // hier ID direkt ueberschreiben
				return coll[m_IDProjectSharedStringShortCut]; 
			}
			return null;
		}
		set 
		{
			if (Root().AllowSetterToRefreshMember) { OnAccess(); } // refresh data and stamp version
			if (CanChange(true)) 
			{
				if (value != null) 
				{
                    // The cross-root rule matches ProjectSharedString: a foreign or null value
                    // stores Guid.Empty.
                    if (this.Root( ) == value.Root( ))
                        m_IDProjectSharedStringShortCut = value.Identification( );
                    else
                        m_IDProjectSharedStringShortCut = Guid.Empty;
				}
				else m_IDProjectSharedStringShortCut = Guid.Empty;
				SetChanged();
			}
		}
	}
// Identifier - primary
public int Identifier
{
	get { OnAccess();return m_Identifier;}
	set 
	{
		if (Root().AllowSetterToRefreshMember) { OnAccess(); } // refresh data and stamp version
		if (CanChange(true)) 
		{
			m_Identifier = value;
			SetChanged();
		}
	}
	}
// Description - primary
public String Description
{
	get { OnAccess();return m_Description;}
	set 
	{
		if (Root().AllowSetterToRefreshMember) { OnAccess(); } // refresh data and stamp version
		if (CanChange(true)) 
		{
			m_Description = value;
			SetChanged();
		}
	}
	}

//IDSharedMediaIcon - NEW HARDCODED
// GetProperty / SetProperty for SharedMediaIcon
	// this is the real property
	public Guid SharedMediaIconID
	{
		// Reads the raw icon id without OnAccess; the internal setter does no change tracking.
		get    { return  m_IDSharedMediaIcon;}
		internal set {m_IDSharedMediaIcon = value;}
	}

	public ProjectSharedMedia SharedMediaIcon
	{
		get 
		{ 
			OnAccess();
			if (m_IDSharedMediaIcon != Guid.Empty) 
			{
				// The cache hit must be a ProjectSharedMedia; any other cached type falls through
				// to a ProjectSharedMedias query on the id.
				ITreeBase ret = Root().Cache.GetObject(m_IDSharedMediaIcon);
				if (ret is ProjectSharedMedia) return (ProjectSharedMedia) ret;
				ProjectSharedMedias coll = Root().Factory.CreateProjectSharedMedias(null, IsReadOnly);
				coll.Init( DataObjectBase.WC_PREFIX + "ID='"+m_IDSharedMediaIcon.ToString().ToUpper()+"'"); // hier ID direkt ueberschreiben
				return coll[m_IDSharedMediaIcon]; 
			}
			return null;
		}
		set 
		{
			if (Root().AllowSetterToRefreshMember) { OnAccess(); } // refresh data and stamp version
			if (CanChange(true)) 
			{
				if (value != null) 
				{
                    // An icon from another Root is not linked and the id becomes Guid.Empty.
                    if (this.Root( ) == value.Root( ))
                        m_IDSharedMediaIcon = value.Identification( );
                    else
                        m_IDSharedMediaIcon = Guid.Empty;
				}
				else m_IDSharedMediaIcon = Guid.Empty;
				SetChanged();
			}
		}
	}

	//VisualFrameworkMenuItems - Lazy - TRUE - CONTAINER
	// refresh without data
	public VisualFrameworkMenuItems VisualFrameworkMenuItems
	{
		get
		{ 
			// Created once, and only when this item has an id, otherwise null is returned. The
			// filter selects rows whose IDParentMenuItem equals this id. A new item passes false
			// as the second argument, so its child list starts without a database read.
			if (m_VisualFrameworkMenuItems == null && this.Identification( ) != Guid.Empty) 
			{
				m_VisualFrameworkMenuItems = Root().Factory.CreateVisualFrameworkMenuItems(this, IsReadOnly);
				m_VisualFrameworkMenuItems.Init( DataObjectBase.WC_PREFIX + "IDParentMenuItem='" + this.Identification( ).ToString().ToUpper() + "'", !IsNew); // hier ID direkt ueberschreiben, refresh wenn nicht new und nicht im sql ersetzen
				
			}
			return m_VisualFrameworkMenuItems;
		}
	}
	//VisualFrameworkMenuItemActions - Lazy - TRUE - CONTAINER
	// refresh without data
	public VisualFrameworkMenuItemActions VisualFrameworkMenuItemActions
	{
		get
		{ 
			// Same lazy rule as the child items, filtered on IDVisualFrameworkMenuItem. For a new
			// item !IsNew is false, so its action list starts empty.
			if (m_VisualFrameworkMenuItemActions == null && this.Identification( ) != Guid.Empty) 
			{
				m_VisualFrameworkMenuItemActions = Root().Factory.CreateVisualFrameworkMenuItemActions(this, IsReadOnly);
				m_VisualFrameworkMenuItemActions.Init( DataObjectBase.WC_PREFIX + "IDVisualFrameworkMenuItem='" + this.Identification( ).ToString().ToUpper() + "'", !IsNew); // hier ID direkt ueberschreiben, refresh wenn nicht new und nicht im sql ersetzen
				
			}
			return m_VisualFrameworkMenuItemActions;
		}
	}

	#endregion
	}
}
