/*
 * Maps one row of the VisualFrameworkTreeNode table to an object that can be loaded, edited and
 * written back. RefreshMember copies the row's columns into fields, and UpdateMember writes them
 * into an array for the save. Query is the only lazily held column: LoadLazy fills it, the Query
 * getter and UpdateMember trigger that load, and FreeUnchangedLazyProperties drops it again when
 * unedited. Properties that resolve a referenced object look in Root().Cache first and otherwise
 * run a one-row collection query on the stored ID. Child nodes and actions are collections built
 * on first access, filtered by this node's ID, and UpdateWithChildCollections saves this node
 * before them.
 */
using System;
using System.Data;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Exceptions;
using AlnoLix.ServerAPI.Interfaces;
using AlnoLix.ServerAPI;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Messages;
using AlnoLix.ServerAPI.Exceptions.Message;
using AlnoLix.ServerAPI.Exceptions.ObjectBase;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Represents a DataObject of VisualFrameworkTreeNode.
	/// </summary>
	/// <remarks>
	/// Representative class for table: <b>VisualFrameworkTreeNode</b>.
	/// </remarks>
	public class VisualFrameworkTreeNode: DataObjectBase
	{
		internal const string CLASSNAME="VisualFrameworkTreeNode";
		/// <summary>
		/// Returned by both ObjectType() and ObjectName().
		/// </summary>
		internal const string OBJECT_TYPE="VisualFrameworkTreeNode";
		internal const bool OBJECTGROUP_SSO=false;
		/// <summary>
		/// The MEMBER_ constants are the table's column names. They index the DataRow in
		/// RefreshMember and LoadLazy, locate slots in UpdateMember and make up DataMembers, so
		/// each must match a real column name.
		/// </summary>
		internal const string MEMBER_ID="ID";
		internal const string MEMBER_IDVISUALFRAMEWORK="IDVisualFramework";
		internal const string MEMBER_CHILDORDER="ChildOrder";
		internal const string MEMBER_IDPARENTTREENODE="IDParentTreeNode";
		internal const string MEMBER_IDPROJECTSHAREDSTRING="IDProjectSharedString";
		internal const string MEMBER_IDVISUALFRAMEWORKMENU="IDVisualFrameworkMenu";
		internal const string MEMBER_QUERY="Query";
		internal const string MEMBER_IDSHAREDMEDIAICONEXPANDED="IDSharedMediaIconExpanded";
		internal const string MEMBER_IDSHAREDMEDIAICONCOLLAPSED="IDSharedMediaIconCollapsed";
		internal const string MEMBER_IDENTIFIER="Identifier";

		/// <summary>
		/// Primary key, set only through Identification(Guid) and RefreshMember; the public ID
		/// property has no setter.
		/// </summary>
		private Guid m_ID;  
		private Guid m_IDVisualFramework;  
		/// <summary>
		/// For the optional references, Guid.Empty means no reference. RefreshMember turns DBNull
		/// into Guid.Empty and UpdateMember turns Guid.Empty back into DBNull, so a null column
		/// survives a load and save.
		/// </summary>
		private Guid m_IDParentTreeNode;  
		private Guid m_IDProjectSharedString;  
		private Guid m_IDVisualFrameworkMenu;  
		/// <summary>
		/// Holds the lazily loaded Query text, which stays null until LoadLazy or the setter fills
		/// it.
		/// </summary>
		private string m_Query=null;  
		/// <summary>
		/// True once Query holds either the loaded column or a value set in code; LoadLazy and
		/// FreeUnchangedLazyProperties use it to decide whether to load or free.
		/// </summary>
		private bool m_Lazy_Query=false;
		/// <summary>
		/// True while Query holds a local edit not yet saved; it keeps FreeUnchangedLazyProperties
		/// from discarding that edit.
		/// </summary>
		private bool m_Changed_Query=false;
		private Guid m_IDSharedMediaIconExpanded;  
		private Guid m_IDSharedMediaIconCollapsed;  
		private int m_Identifier;  
		/// <summary>
		/// A DoubleValue carries its own null flag; RefreshMember and Clear call SetNull for a
		/// missing value, and UpdateMember writes DBNull when Null is set.
		/// </summary>
		private DoubleValue m_ChildOrder=new DoubleValue(DoubleValue.DefaultValue, false);  
		/// <summary>
		/// Child collections are cached here after first access through their properties; Clear
		/// resets them to null so the next access builds them again.
		/// </summary>
		private VisualFrameworkTreeNodes m_VisualFrameworkTreeNodes;
		private VisualFrameworkTreeNodeActions m_VisualFrameworkTreeNodeActions;
		/// <summary>
		/// Returns the Membername ID.
		/// </summary>
		public static string Property_ID
		{
			// The static Property_ accessors return the same column-name constants, so code
			// outside the assembly can name a member without the internal constants.
			get	{ return MEMBER_ID;}
		}
		/// <summary>
		/// Returns the Membername IDVisualFramework.
		/// </summary>
		public static string Property_IDVisualFramework
		{
			get	{ return MEMBER_IDVISUALFRAMEWORK;}
		}
		/// <summary>
		/// Returns the Membername ChildOrder.
		/// </summary>
		public static string Property_ChildOrder
		{
			get	{ return MEMBER_CHILDORDER;}
		}
		/// <summary>
		/// Returns the Membername IDParentTreeNode.
		/// </summary>
		public static string Property_IDParentTreeNode
		{
			get	{ return MEMBER_IDPARENTTREENODE;}
		}
		/// <summary>
		/// Returns the Membername IDProjectSharedString.
		/// </summary>
		public static string Property_IDProjectSharedString
		{
			get	{ return MEMBER_IDPROJECTSHAREDSTRING;}
		}
		/// <summary>
		/// Returns the Membername IDVisualFrameworkMenu.
		/// </summary>
		public static string Property_IDVisualFrameworkMenu
		{
			get	{ return MEMBER_IDVISUALFRAMEWORKMENU;}
		}
		/// <summary>
		/// Returns the Membername Query.
		/// </summary>
		public static string Property_Query
		{
			get	{ return MEMBER_QUERY;}
		}
		/// <summary>
		/// Returns the Membername IDSharedMediaIconExpanded.
		/// </summary>
		public static string Property_IDSharedMediaIconExpanded
		{
			get	{ return MEMBER_IDSHAREDMEDIAICONEXPANDED;}
		}
		/// <summary>
		/// Returns the Membername IDSharedMediaIconCollapsed.
		/// </summary>
		public static string Property_IDSharedMediaIconCollapsed
		{
			get	{ return MEMBER_IDSHAREDMEDIAICONCOLLAPSED;}
		}
		/// <summary>
		/// Returns the Membername Identifier.
		/// </summary>
		public static string Property_Identifier
		{
			get	{ return MEMBER_IDENTIFIER;}
		}

		/// <summary>
		/// Builds a new collection on each call with all ten column names, Query included even
		/// though it is loaded separately.
		/// </summary>
		internal override StringCollection DataMembers()
		{
            return new StringCollection() { MEMBER_ID, MEMBER_IDVISUALFRAMEWORK, MEMBER_CHILDORDER, MEMBER_IDPARENTTREENODE, MEMBER_IDPROJECTSHAREDSTRING, MEMBER_IDVISUALFRAMEWORKMENU, MEMBER_QUERY, MEMBER_IDSHAREDMEDIAICONEXPANDED, MEMBER_IDSHAREDMEDIAICONCOLLAPSED, MEMBER_IDENTIFIER };
		}
        /// <summary>
        /// creates a new .ctor
        /// </summary>
        protected internal VisualFrameworkTreeNode(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }

        #region virtual functions
        /// <summary>
        /// wird automatisch von der Utility-Klasse aufgerufen.
        /// </summary> 
        public override Guid Identification()
        {
            // Returns the key field directly without OnAccess.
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
            return false;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

        /// <summary>
        /// Returns always string.Empty
        /// </summary>
        /// <returns>string.Empty</returns>
        public override string IdentificationName()
        {
            return string.Empty;
        }

        /// <summary>
        /// Returns the object type. 
        /// </summary>
        /// <returns>"VisualFrameworkTreeNode"</returns>
        public override string ObjectType()
        {
            return VisualFrameworkTreeNode.OBJECT_TYPE;
        }

        /// <summary>
        /// Returns the object Name. 
        /// </summary>
        /// <returns>"VisualFrameworkTreeNode"</returns>
        public static string ObjectName()
        {
            return VisualFrameworkTreeNode.OBJECT_TYPE;
        }
        /// <summary>
        /// Erneuert alle Collections, die auf diesem Objekt aufsetzen.
        /// </summary>
        protected override void RefreshCollections()
        {
            // Both child collections filter on this node's ID, so nothing is refreshed while the
            // key is empty. Only collections already created are refreshed; ones not yet built
            // will read fresh data on first access anyway.
            if (this.ID == Guid.Empty)
                return;
            if (m_VisualFrameworkTreeNodes != null)
                m_VisualFrameworkTreeNodes.ForceRefresh();
            if (m_VisualFrameworkTreeNodeActions != null)
                m_VisualFrameworkTreeNodeActions.ForceRefresh();
        }
        /// <summary>
        /// macht den namen eindeutig, indem z.B, index hochgezählt wird.
        /// </summary>
        protected override bool MakeNameUnique()
        {
            // Returns false and changes nothing; IdentificationName is always empty for this type.
            return false;
        }

        /// <summary>
        /// setzt die Felder der DataObjectBase auf null zurück.
        /// </summary>
        protected internal override void Clear()
        {
            // Base state is cleared first, then every field except m_ID is reset, so
            // Identification() still returns the same key after Clear.
            base.Clear();
            m_IDVisualFramework = Guid.Empty;
            m_ChildOrder.SetNull();
            m_IDParentTreeNode = Guid.Empty;
            m_IDProjectSharedString = Guid.Empty;
            m_IDVisualFrameworkMenu = Guid.Empty;
            m_Query = null;
            // Resetting both lazy flags means the next Query read loads the column again.
            m_Lazy_Query = false;
            m_Changed_Query = false;
            m_IDSharedMediaIconExpanded = Guid.Empty;
            m_IDSharedMediaIconCollapsed = Guid.Empty;
            m_Identifier = 0;
            // Dropping the cached collections means they are rebuilt with a new query on next
            // access.
            m_VisualFrameworkTreeNodes = null;
            m_VisualFrameworkTreeNodeActions = null;
        }

        internal override bool SupportLazyLoading()
        {
            // True because Query is held apart from the other columns and loaded through LoadLazy.
            return true;
        }

        /// <summary>
        /// liest die Daten aus der Datenbank anhand der Pk ID und legt die Felder gemÃ¤Ãƒ Ã¤re Datenbank fest.
        /// </summary>
        internal override void RefreshMember(DataRow dr)
        {
            // Only the eagerly held columns are read here; Query is read by LoadLazy. ID,
            // IDVisualFramework and Identifier are converted without a DBNull check, unlike the
            // optional columns below.
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
            m_IDVisualFramework = DWConvertion.ToGuid(dr[MEMBER_IDVISUALFRAMEWORK].ToString());
            // A DBNull ChildOrder becomes SetNull; otherwise the value is converted, e.g. a stored
            // 2.5 gives Value 2.5.
            if (!(dr[MEMBER_CHILDORDER] is DBNull))
            {
                m_ChildOrder.Value = Convert.ToDouble(dr[MEMBER_CHILDORDER]);
            }
            else
            {
                m_ChildOrder.SetNull();
            }
            if (!(dr[MEMBER_IDPARENTTREENODE] is DBNull))
            {
                m_IDParentTreeNode = DWConvertion.ToGuid(dr[MEMBER_IDPARENTTREENODE].ToString());
            }
            else
            {
                m_IDParentTreeNode = Guid.Empty;
            }

            if (!(dr[MEMBER_IDPROJECTSHAREDSTRING] is DBNull))
            {
                m_IDProjectSharedString = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTSHAREDSTRING].ToString());
            }
            else
            {
                m_IDProjectSharedString = Guid.Empty;
            }

            if (!(dr[MEMBER_IDVISUALFRAMEWORKMENU] is DBNull))
            {
                m_IDVisualFrameworkMenu = DWConvertion.ToGuid(dr[MEMBER_IDVISUALFRAMEWORKMENU].ToString());
            }
            else
            {
                m_IDVisualFrameworkMenu = Guid.Empty;
            }
            if (!(dr[MEMBER_IDSHAREDMEDIAICONEXPANDED] is DBNull))
            {
                m_IDSharedMediaIconExpanded = DWConvertion.ToGuid(dr[MEMBER_IDSHAREDMEDIAICONEXPANDED].ToString());
            }
            else
            {
                m_IDSharedMediaIconExpanded = Guid.Empty;
            }
            if (!(dr[MEMBER_IDSHAREDMEDIAICONCOLLAPSED] is DBNull))
            {
                m_IDSharedMediaIconCollapsed = DWConvertion.ToGuid(dr[MEMBER_IDSHAREDMEDIAICONCOLLAPSED].ToString());
            }
            else
            {
                m_IDSharedMediaIconCollapsed = Guid.Empty;
            }
            // Convert.ToInt32 accepts any numeric column type, e.g. a stored 7 gives m_Identifier
            // 7.
            m_Identifier = Convert.ToInt32(dr[MEMBER_IDENTIFIER]);
        }

        /// <summary>
        /// setzt Datenobjekt zurÃ¼ck an den Server.
        /// </summary>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
            // Query must be in memory before the row is written. Without this load m_Query would
            // still be null here, and null would be put into the Query slot of arr.
            if (!m_Lazy_Query && !this.LazyLoaded())
            {
                LoadLazyProperties(true);
            }
            // Each slot is found by column name with IndexOf, so the column order of dt does not
            // matter. A name missing from dt gives -1 and the array assignment fails.
            arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
            arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORK)] = m_IDVisualFramework;
            // A null ChildOrder goes out as DBNull; otherwise its double value is stored.
            if (m_ChildOrder.Null)
            {
                arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)] = m_ChildOrder.Value;
            }
            // Each optional reference is stored as DBNull when Guid.Empty and as its Guid
            // otherwise, matching how RefreshMember reads it back.
            if (m_IDParentTreeNode == Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_IDPARENTTREENODE)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_IDPARENTTREENODE)] = m_IDParentTreeNode;
            }
            if (m_IDProjectSharedString == Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_IDPROJECTSHAREDSTRING)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_IDPROJECTSHAREDSTRING)] = m_IDProjectSharedString;
            }
            if (m_IDVisualFrameworkMenu == Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORKMENU)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORKMENU)] = m_IDVisualFrameworkMenu;
            }
            // Query is written as held in memory, including null.
            arr[dt.Columns.IndexOf(MEMBER_QUERY)] = m_Query;
            if (m_IDSharedMediaIconExpanded == Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_IDSHAREDMEDIAICONEXPANDED)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_IDSHAREDMEDIAICONEXPANDED)] = m_IDSharedMediaIconExpanded;
            }
            if (m_IDSharedMediaIconCollapsed == Guid.Empty)
            {
                arr[dt.Columns.IndexOf(MEMBER_IDSHAREDMEDIAICONCOLLAPSED)] = System.DBNull.Value;
            }
            else
            {
                arr[dt.Columns.IndexOf(MEMBER_IDSHAREDMEDIAICONCOLLAPSED)] = m_IDSharedMediaIconCollapsed;
            }
            // Identifier is always written, with 0 after Clear.
            arr[dt.Columns.IndexOf(MEMBER_IDENTIFIER)] = m_Identifier;
        }

        /// <summary>
        /// wird nach einem Update/Checkin des Members vom Datenbankserver aufgerufen.
        /// </summary>
        protected override void UpdateMemberFinished()
        {
            // Clearing the flag after a successful save lets FreeUnchangedLazyProperties release
            // Query again.
            m_Changed_Query = false;
        }

        /// <summary>
        /// lÃ¤dt die LazyLoading-Member ein.
        /// </summary>
        /// <param name="refresh">erzwingt das LazyLoading.</param>
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            // Nothing is loaded while the object is not valid, and the lazy flags stay as they
            // were.
            if (IsValid)
            {
                // The condition reduces to !m_Lazy_Query || refresh. If Query is already loaded
                // and refresh is false, the load is skipped and a local edit is kept. With refresh
                // true the column is read again, and any unsaved edit is replaced and its changed
                // flag cleared.
                if (!m_Lazy_Query || (m_Lazy_Query && refresh != false))
                {
                    // A DBNull column becomes null; otherwise the value is cast to string.
                    if (!(dr[MEMBER_QUERY] is DBNull))
                    {
                        m_Query = (string)dr[MEMBER_QUERY];
                    }
                    else
                    {
                        m_Query = null;
                    }

                    // Marks Query as loaded and unedited, so the getter will not reload it and it
                    // can be freed later.
                    m_Lazy_Query = true;
                    m_Changed_Query = false;
                }
            }
        }

        /// <summary>
        /// LÃ¶scht den Inhalt des LazyLoading-Feldes, wenn dies nicht verÃ¤ndert worden ist, um Speicherplatz zu sparen.
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            // Frees Query only when loaded and unedited; an edited value stays until
            // UpdateMemberFinished clears the changed flag. A later Query read loads it again.
            if (m_Lazy_Query && !m_Changed_Query)
            {
                m_Lazy_Query = false;
                m_Query = null;
            }
            // With recursive set, the request passes only to child collections already created
            // here.
            if (recursive)
            {
                if (m_VisualFrameworkTreeNodes != null)
                    m_VisualFrameworkTreeNodes.UnloadLazyProperties(recursive);
                if (m_VisualFrameworkTreeNodeActions != null)
                    m_VisualFrameworkTreeNodeActions.UnloadLazyProperties(recursive);
            }
        }

        /// <summary>
        /// selbst ausgecheckte Objekte werden zurÃ¼ck an den Server gesetzt evtl. abhÃ¤ngig vom recursive-Flag rekursiv.
        /// </summary>
        /// <param name="recursive">softwareseitige rekursion - hiermit werden child-objekte gesetzt wenn sie ausgecheckt sind</param>
        /// <param name="throwException">wenn dieser Flag gesetzt ist, wir bei Fehlern eine Exception geworfen</param>
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            // An invalid object returns true without saving anything. A valid one calls Update on
            // itself only when checked out or new, so an unchanged loaded node is not rewritten.
            if (IsValid)
            {
                if (this.IsCheckedout || this.IsNew)
                {
                    if (!Update(throwException))
                        return false;
                }
                // Actions are saved before child nodes, both after this node. The first false
                // result stops the remaining saves and is returned to the caller.
                if (recursive && m_VisualFrameworkTreeNodeActions != null)
                {
                    if (!m_VisualFrameworkTreeNodeActions.UpdateChilds(recursive, throwException))
                        return false;
                }
                if (recursive && m_VisualFrameworkTreeNodes != null)
                {
                    if (!m_VisualFrameworkTreeNodes.UpdateChilds(recursive, throwException))
                        return false;
                }
            }
            return true;
        }
        #endregion
        /// <summary>
		/// the Member's ID. It's the Primary Key of the table. On Primary Keys no property changes are allowed. 
		/// </summary>
		public Guid ID
		{
			// Read without OnAccess, like Identification().
			get	{ 
				return m_ID;	
			}
		}

		/// <summary>
		/// the parent collection. The parent is a reference to an object that exists in a table of this database. 
		/// </summary>
		public VisualFrameworkTreeNodes Parent
		{
			get
			{
				// OnAccess runs before m_Parent is cast; a parent of another collection type makes
				// the cast throw, and a null parent gives null.
				OnAccess();
				return (VisualFrameworkTreeNodes)m_Parent;
			}
		}
        /// <summary>
        /// Erzeugt ein neues DataObjekt zur Ermittlung der History des Objektes.
        /// </summary>
        public VisualFrameworkTreeNodeHistories History
        {
            get
            {
                // Each read asks the factory again, so keep the result when using it more than
                // once.
                return Root().Factory.CreateVisualFrameworkTreeNodeHistories(this.Root(), this);
            }
        }


        /// <summary>
		/// Member accessor for member: IDVisualFramework
		/// </summary>
		/// <remarks>
		/// Description ForMember IDVisualFramework:.
		/// </remarks>
		public Guid IDVisualFramework
		{
			get	
			{ 
				// The value getters call OnAccess before returning the field; the ...ID getters
				// below return the raw field without it.
				OnAccess();
				return m_IDVisualFramework;	
			}
			set	
			{
                // OnAccess runs in a setter only when the root's AllowSetterToRefreshMember is
                // set. The value is stored and SetChanged called only if CanChange(true) returns
                // true; otherwise the assignment has no effect here.
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
				if (CanChange(true))
				{
					m_IDVisualFramework=value;
					this.SetChanged();
				}
			}
		}
        /// <summary>
        /// Eigenschaft für eigenschaft IDVisualFramework.
        /// </summary>
        public VisualFramework VisualFramework
        {
            get
            {
                OnAccess();
                // An empty ID yields null. Otherwise the root's cache is tried first, and an
                // object of another type under that ID is ignored.
                if (m_IDVisualFramework != Guid.Empty)
                {
                    ITreeBase member = this.Root().Cache.GetObject(m_IDVisualFramework);
                    if (member != null && member is VisualFramework)
                    {
                        return (VisualFramework)member;
                    }
                    // On a cache miss, a parentless collection with this object's read-only flag
                    // is queried for exactly the upper-cased ID. E.g.
                    // 3f2504e0-4f89-11d3-9a0c-0305e82c3301 gives
                    // ID='3F2504E0-4F89-11D3-9A0C-0305E82C3301', and the key indexer returns the
                    // row.
                    VisualFrameworks coll = Root().Factory.CreateVisualFrameworks(null, this.IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDVisualFramework.ToString().ToUpper() + "'");
                    return coll[m_IDVisualFramework];
                }
                return null;
            }
        }

		/// <summary>
		/// Member accessor for member: ChildOrder
		/// </summary>
		/// <remarks>
		/// Description ForMember ChildOrder:.
		/// </remarks>
		public DoubleValue ChildOrder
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
                    this.OnAccess();
                }
				if (CanChange(true))
				{
					// The DoubleValue instance itself is stored, so later changes to the passed
					// object are seen through this field.
					m_ChildOrder=value;
					this.SetChanged();
				}
			}
		}

		/// <summary>
		/// Member accessor for member: IDParentTreeNode
		/// </summary>
		/// <remarks>
		/// Description ForMember IDParentTreeNode:.
		/// </remarks>
		public Guid IDParentTreeNode
		{
			get	
			{ 
				OnAccess();
				return m_IDParentTreeNode;	
			}
			set	
			{
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
				if (CanChange(true))
				{
					m_IDParentTreeNode=value;
					this.SetChanged();
				}
			}
		}
        /// <summary>
        /// returns or sets the ProjectSharedStringID (ProjectSharedMedia) Member. Typname: "VisualFrameworkTreeNode". Name: null.
        /// Für internen Gebrauch!
        /// </summary>
        public Guid ProjectSharedStringID
        {
            // Raw access to the reference ID: no OnAccess on read, and the internal setter skips
            // CanChange and SetChanged.
            get	{ return m_IDProjectSharedString;}
            internal set	{ m_IDProjectSharedString = value;	}
        }

        /// <summary>
        /// Eigenschaft für eigenschaft IDProjectSharedString.
        /// </summary>
        public ProjectSharedString ProjectSharedString
        {
            get
            {
                OnAccess();
                // Resolved like VisualFramework: empty ID gives null, then the cache, then a
                // one-row query by upper-cased ID.
                if (m_IDProjectSharedString != Guid.Empty)
                {
                    ITreeBase member = this.Root().Cache.GetObject(m_IDProjectSharedString);
                    if (member != null && member is ProjectSharedString)
                    {
                        return (ProjectSharedString)member;
                    }
                    ProjectSharedStrings coll = Root().Factory.CreateProjectSharedStrings(null, this.IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDProjectSharedString.ToString().ToUpper() + "'");
                    return coll[m_IDProjectSharedString];
                }
                return null;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
                if (CanChange(true))
                {
                    // Only an object from the same Root is linked. A null value or an object from
                    // another root both set Guid.Empty, and SetChanged is called in all three
                    // cases.
                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            m_IDProjectSharedString = value.Identification();
                        }
                        else
                        {
                            m_IDProjectSharedString = Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDProjectSharedString = Guid.Empty;
                    }
                    this.SetChanged();
                }
            }
        }
        /// <summary>
        /// returns or sets the VisualFrameworkMenuID (VisualFrameworkMenu) Member. Typname: "VisualFrameworkTreeNode". Name: null.
        /// Für internen Gebrauch!
        /// </summary>
        public Guid VisualFrameworkMenuID
        {
            // Raw menu reference ID, read without OnAccess and set internally without CanChange or
            // SetChanged.
            get	{ return m_IDVisualFrameworkMenu;}
            internal set	{ m_IDVisualFrameworkMenu = value;	}
        }

        /// <summary>
        /// Eigenschaft für eigenschaft IDVisualFrameworkMenu.
        /// </summary>
        public VisualFrameworkMenu VisualFrameworkMenu
        {
            get
            {
                OnAccess();
                // Same three-step lookup: empty gives null, a cached VisualFrameworkMenu is
                // returned, otherwise one row is queried by ID.
                if (m_IDVisualFrameworkMenu != Guid.Empty)
                {
                    ITreeBase member = this.Root().Cache.GetObject(m_IDVisualFrameworkMenu);
                    if (member != null && member is VisualFrameworkMenu)
                    {
                        return (VisualFrameworkMenu)member;
                    }
                    VisualFrameworkMenus coll = Root().Factory.CreateVisualFrameworkMenus(null, this.IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDVisualFrameworkMenu.ToString().ToUpper() + "'");
                    return coll[m_IDVisualFrameworkMenu];
                }
                return null;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
                if (CanChange(true))
                {
                    // Foreign-root and null values both clear the reference, which UpdateMember
                    // then writes as DBNull.
                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            m_IDVisualFrameworkMenu = value.Identification();
                        }
                        else
                        {
                            m_IDVisualFrameworkMenu = Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDVisualFrameworkMenu = Guid.Empty;
                    }
                    this.SetChanged();
                }
            }
        }
		/// <summary>
		/// Member accessor for member: Query
		/// </summary>
		/// <remarks>
		/// Description ForMember Query:.
		/// </remarks>
		public string Query
		{
			get	
			{ 
				OnAccess();
				// On first read Query is loaded unless it is already held or the whole object
				// reports itself lazy-loaded.
				if (!m_Lazy_Query && !this.LazyLoaded())
				{
					LoadLazyProperties (true);
				}
				return m_Query;	
			}
			set	
			{ 
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
				if (CanChange(true))
				{
					// Setting Query marks it loaded and changed, so LoadLazy without refresh won't
					// overwrite it and FreeUnchangedLazyProperties won't drop it before the save.
					m_Query=value;
					m_Lazy_Query=true;
					m_Changed_Query=true;
					this.SetChanged();
				}
			}
		}
        /// <summary>
        /// returns or sets the SharedMediaIconExpandedID (ProjectSharedMedia) Member. Typname: "VisualFrameworkTreeNode". Name: null.
        /// Für internen Gebrauch!
        /// </summary>
        public Guid SharedMediaIconExpandedID
        {
            // Raw expanded-icon ID, returned without OnAccess; the internal setter bypasses change
            // tracking.
            get	{ return m_IDSharedMediaIconExpanded;}
            internal set	{ m_IDSharedMediaIconExpanded = value;	}
        }

        /// <summary>
        /// Eigenschaft für eigenschaft IDSharedMediaIconExpanded.
        /// </summary>
        public ProjectSharedMedia SharedMediaIconExpanded
        {
            get
            {
                OnAccess();
                // Both icon properties resolve to ProjectSharedMedia; a cached object of another
                // type under the same ID is ignored and the table is queried instead.
                if (m_IDSharedMediaIconExpanded != Guid.Empty)
                {
                    ITreeBase member = this.Root().Cache.GetObject(m_IDSharedMediaIconExpanded);
                    if (member != null && member is ProjectSharedMedia)
                    {
                        return (ProjectSharedMedia)member;
                    }
                    ProjectSharedMedias coll = Root().Factory.CreateProjectSharedMedias(null, this.IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDSharedMediaIconExpanded.ToString().ToUpper() + "'");
                    return coll[m_IDSharedMediaIconExpanded];
                }
                return null;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
                if (CanChange(true))
                {
                    // Same-root rule as the other reference setters: anything else stores
                    // Guid.Empty and still marks the object changed.
                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            m_IDSharedMediaIconExpanded = value.Identification();
                        }
                        else
                        {
                            m_IDSharedMediaIconExpanded = Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDSharedMediaIconExpanded = Guid.Empty;
                    }
                    this.SetChanged();
                }
            }
        }
        /// <summary>
        /// returns or sets the SharedMediaIconCollapsedID (ProjectSharedMedia) Member. Typname: "VisualFrameworkTreeNode". Name: null.
        /// Für internen Gebrauch!
        /// </summary>
        public Guid SharedMediaIconCollapsedID
        {
            // Raw collapsed-icon ID, same access rules as SharedMediaIconExpandedID.
            get	{ return m_IDSharedMediaIconCollapsed;}
            internal set	{ m_IDSharedMediaIconCollapsed = value;	}
        }

        /// <summary>
        /// Eigenschaft für eigenschaft IDSharedMediaIconCollapsed.
        /// </summary>
        public ProjectSharedMedia SharedMediaIconCollapsed
        {
            get
            {
                OnAccess();
                // Same lookup as SharedMediaIconExpanded, for the collapsed-icon ID.
                if (m_IDSharedMediaIconCollapsed != Guid.Empty)
                {
                    ITreeBase member = this.Root().Cache.GetObject(m_IDSharedMediaIconCollapsed);
                    if (member != null && member is ProjectSharedMedia)
                    {
                        return (ProjectSharedMedia)member;
                    }
                    ProjectSharedMedias coll = Root().Factory.CreateProjectSharedMedias(null, this.IsReadOnly);
                    coll.Init(WC_PREFIX + "ID='" + m_IDSharedMediaIconCollapsed.ToString().ToUpper() + "'");
                    return coll[m_IDSharedMediaIconCollapsed];
                }
                return null;
            }
            set
            {
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
                if (CanChange(true))
                {
                    // Null or a foreign-root value clears the collapsed icon reference.
                    if (value != null)
                    {
                        if (this.Root() == value.Root())
                        {
                            m_IDSharedMediaIconCollapsed = value.Identification();
                        }
                        else
                        {
                            m_IDSharedMediaIconCollapsed = Guid.Empty;
                        }
                    }
                    else
                    {
                        m_IDSharedMediaIconCollapsed = Guid.Empty;
                    }
                    this.SetChanged();
                }
            }
        }
		/// <summary>
		/// Member accessor for member: Identifier
		/// </summary>
		/// <remarks>
		/// Description ForMember Identifier:.
		/// </remarks>
		public int Identifier
		{
			get	
			{ 
				OnAccess();
				return m_Identifier;	
			}
			set	
			{
                if (this.Root().AllowSetterToRefreshMember)
                {
                    this.OnAccess();
                }
				if (CanChange(true))
				{
					// Stored only when CanChange(true) allows it, then flagged with SetChanged.
					m_Identifier=value;
					this.SetChanged();
				}
			}
		}
			/// <summary>
			/// Returns a collection of childs of type VisualFrameworkTreeNodes.
			/// </summary>
			/// <remarks>
			/// Representative class for table: <b>VisualFrameworkTreeNode</b>.
			/// <P align="left">Description For Table VisualFrameworkTreeNode:.</P>
			/// </remarks>
			public VisualFrameworkTreeNodes VisualFrameworkTreeNodes 
			{
				get
				{
					// Built once and cached; while this node's key is empty the property returns
					// null. The filter selects nodes whose IDParentTreeNode is this node's ID, so
					// these are the direct children in the tree. Init receives !IsNew, which is
					// false for a new node.
					if (m_VisualFrameworkTreeNodes==null && Identification()!=Guid.Empty)
					{
						m_VisualFrameworkTreeNodes=this.Root().Factory.CreateVisualFrameworkTreeNodes (this, this.IsReadOnly);
						m_VisualFrameworkTreeNodes.Init (WC_PREFIX+"IDParentTreeNode='"+Identification().ToString().ToUpper()+"'", !this.IsNew);
					}
					return m_VisualFrameworkTreeNodes;
				}
			}
			/// <summary>
			/// Returns a collection of childs of type VisualFrameworkTreeNodeActions.
			/// </summary>
			public VisualFrameworkTreeNodeActions VisualFrameworkTreeNodeActions 
			{
				get
				{
					if (m_VisualFrameworkTreeNodeActions==null && Identification()!=Guid.Empty)
					{
						m_VisualFrameworkTreeNodeActions=this.Root().Factory.CreateVisualFrameworkTreeNodeActions (this, this.IsReadOnly);
						// Actions are selected by their IDVisualFrameworkTreeNode column matching
						// this node's upper-cased ID, and built only once the key is set.
						m_VisualFrameworkTreeNodeActions.Init (WC_PREFIX+"IDVisualFrameworkTreeNode='"+Identification().ToString().ToUpper()+"'", !this.IsNew);
					}
					return m_VisualFrameworkTreeNodeActions;
				}
			}
	}
}
