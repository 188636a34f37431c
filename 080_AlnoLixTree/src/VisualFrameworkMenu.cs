using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Specialized;
using AlnoLix.Tools;
using AlnoLix.Tools.Cryptographics;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Menu of a visual framework; owns lazily created item and action collections and is saved
	/// with them through UpdateWithChildCollections.
	/// </summary>
	public class VisualFrameworkMenu : DataObjectBase
    {
        #region Members
        internal const string CLASSNAME = "VisualFrameworkMenu";
        internal const string OBJECT_TYPE = "VisualFrameworkMenu";
        internal const bool OBJECTGROUP_SSO = false;
        //DATA MEMBERS
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDVISUALFRAMEWORK = "IDVisualFramework";
		internal const string MEMBER_IDENTIFIER = "Identifier";
		internal const string MEMBER_DESCRIPTION = "Description";
		internal const string MEMBER_NAME = "Name";
        //CLASS MEMBERS

		private System.Guid m_ID;
		private System.Guid m_IDVisualFramework;
		private int m_Identifier;
		private System.String m_Description;
		private VisualFrameworkMenuItems m_VisualFrameworkMenuItems;
		private VisualFrameworkMenuActions m_VisualFrameworkMenuActions;

		/// <summary>
		/// VisualFrameworkMenu get string of property ID for PropertyFilter.
		/// </summary>
		public static string Property_ID {get{return MEMBER_ID ;}}
		/// <summary>
		/// VisualFrameworkMenu get string of property IDVisualFramework for PropertyFilter.
		/// </summary>
		public static string Property_IDVisualFramework {get{return MEMBER_IDVISUALFRAMEWORK ;}}
		/// <summary>
		/// VisualFrameworkMenu get string of property Identifier for PropertyFilter.
		/// </summary>
		public static string Property_Identifier {get{return MEMBER_IDENTIFIER ;}}
		/// <summary>
		/// VisualFrameworkMenu get string of property Description for PropertyFilter.
		/// </summary>
		public static string Property_Description {get{return MEMBER_DESCRIPTION ;}}
		/// <summary>
		/// VisualFrameworkMenu get string of property Name for PropertyFilter.
		/// </summary>
		public static string Property_Name {get{return MEMBER_NAME ;}}
        internal override StringCollection DataMembers()
        {
            return new StringCollection(){
                  MEMBER_ID,
                  MEMBER_IDVISUALFRAMEWORK,
                  MEMBER_IDENTIFIER,
                  MEMBER_DESCRIPTION,
                  MEMBER_NAME};
        }
        #endregion //Members

        private string m_Name = string.Empty;

        #region Constructors and Destructors
        protected internal VisualFrameworkMenu(DataCollectionBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}
        #endregion

        #region DataObject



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
        /// <summary>
        /// If this class can have multiple parent certain objects, you must to return true.
        /// </summary>
        /// <returns></returns>
        internal override bool MultipleParentType()
        {
			// Returns true because the menu can sit under parents of several object types.
			return true;
        }
        public override string IdentificationName()
        {
            OnAccess();
			return m_Name;
        }
        public override string ObjectType()
        {
			return CLASSNAME;
        }

        public static string ObjectName()
        {
			return OBJECT_TYPE;
        }
        #endregion
        #region Collections

        /// <summary>
        /// Forces the refresh of the owned collections if they are initialized.
        /// </summary>
        protected override void RefreshCollections()
        {
            // An object without an ID has no stored children, so nothing is refreshed.
            if (this.ID == System.Guid.Empty)
                return;
            if (m_VisualFrameworkMenuItems != null)
                m_VisualFrameworkMenuItems.ForceRefresh();
            if (m_VisualFrameworkMenuActions != null)
                m_VisualFrameworkMenuActions.ForceRefresh();
        }
        #endregion //Collections
        #region CheckConditions



        protected override bool MakeNameUnique()
        {
			return false;
        }

        /// <summary>
        /// Resets all members and collection references. 
        /// Use this method only in Delete and PurgeTrash methods.
        /// </summary>
        protected internal override void Clear()
        {
            base.Clear();
            m_IDVisualFramework = System.Guid.Empty;
            m_Identifier = 0;
            m_Description = null;
            m_Name = string.Empty ;

            m_VisualFrameworkMenuItems = null;

            m_VisualFrameworkMenuActions = null;
        }
        #endregion //CheckConditions

        #region DataIO
        internal override bool SupportLazyLoading()
        {
            return false;
        }
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            // Reads through ToString so both GUID values and their string form convert the same
            // way.
            m_ID = DWConvertion.ToGuid(dr[MEMBER_ID] .ToString());
            
            m_IDVisualFramework = DWConvertion.ToGuid(dr[MEMBER_IDVISUALFRAMEWORK] .ToString());
            
            // Identifier is NON-NULL; a DBNull here makes Convert.ToInt32 throw.
            m_Identifier = Convert.ToInt32(dr[MEMBER_IDENTIFIER]);
            
            if (dr[MEMBER_DESCRIPTION] is DBNull == false)
            {
                m_Description = (string)dr[MEMBER_DESCRIPTION];
            }
            else
            {
                m_Description = null;
            }
            
            // Name is cast directly, so a DBNull in this column throws InvalidCastException.
            m_Name = (string)dr[MEMBER_NAME];
        }
		
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// Column positions come from the table, so the array order need not match DataMembers.
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID ;
			arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORK)] = m_IDVisualFramework ;
			arr[dt.Columns.IndexOf(MEMBER_IDENTIFIER)] = m_Identifier ;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description ;
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name ;
		}
		
		protected override void UpdateMemberFinished()
		{
		}


        #endregion //DataIO
        #region Lazy Loadings and Clears

        /// <summary>
        /// Loads the members from the database
        /// </summary>
        /// <param name="dr">Source DataRow from database</param>
        /// <param name="refresh">True if the member has to be refreshed after loading</param>
        protected override void LoadLazy(DataRow dr, bool refresh)
        {
            if (!IsValid)
                return;
            
        }

        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            if (recursive)
            {
                if (m_VisualFrameworkMenuItems != null)
                    m_VisualFrameworkMenuItems.UnloadLazyProperties(true);
                if (m_VisualFrameworkMenuActions != null)
                    m_VisualFrameworkMenuActions.UnloadLazyProperties(true);
            }
        }
        internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
        {
            if (IsValid)
            {
                // Only checked-out or new menus are written; unchanged ones still cascade to their
                // children.
                if (this.IsCheckedout || this.IsNew)
                {

                    if (!this.Update(throwException))
                        return false;
                }

                // Actions are saved before items; a failure in either stops the save and returns
                // false.
                if (recursive && m_VisualFrameworkMenuActions != null)
                    if (!m_VisualFrameworkMenuActions.UpdateChilds(recursive, throwException))
                        return false;
                if (recursive && m_VisualFrameworkMenuItems != null)
                    if (!m_VisualFrameworkMenuItems.UpdateChilds(recursive, throwException))
                        return false;
            }

            return true;
        }
        #endregion //Lazy Loadings

        #region Properties
        #region Readonly properties

        /// <summary>
        /// Gets the ID of the VisualFrameworkMenu.
        /// ID GUID PK
        /// </summary>
        public System.Guid ID
        {
            get{
                
                return m_ID;
                
                }
        }

        /// <summary>
        /// Gets the parent VisualFrameworkMenus collection.
        /// </summary>
        public VisualFrameworkMenus Parent 
        {
            get
            {
                OnAccess();
                return (VisualFrameworkMenus)m_Parent;
            }
        }
        /// <summary>
        /// Gets the collection of the different version of the VisualFrameworkMenu.
        /// </summary>
        public VisualFrameworkMenuHistories History 
        {
            get
            {
                // A new history collection is built on every read, so each access queries the
                // database again.
                return this.Root().Factory.CreateVisualFrameworkMenuHistories(this.Root(), this);
            }
        }
		

        #endregion //Readonly properties

        #region Read Write properties


		/// <summary>
		/// Gets or sets IDVisualFramework of the VisualFrameworkMenu.
		/// IDVisualFramework GUID FK NON-NULL
		/// </summary>
		public System.Guid IDVisualFramework
		{
		    get
		    {
                OnAccess();
				return m_IDVisualFramework;
		    }
            set 
			{
                // Setters refresh from the database first only when the root allows it, so an
                // assignment is not overwritten by a later lazy load.
                if (this.Root().AllowSetterToRefreshMember)
                    OnAccess();
                if (CanChange(true))
                {
					m_IDVisualFramework = value;
					SetChanged();
				}
			}
		}
		/// <summary>
        /// Gets VisualFramework of the VisualFrameworkMenu.
		/// </summary>
		public VisualFramework VisualFramework
		{
			get
			{
				if (m_IDVisualFramework != System.Guid.Empty)
				{
					// The cache is tried first; otherwise one framework is loaded by ID into a
					// fresh collection.
					ITreeBase tb = this.Root().Cache.GetObject(m_IDVisualFramework);
				    if (tb is VisualFramework) return (VisualFramework)tb;
				    else
				    {
				        VisualFrameworks vs = this.Root().Factory.CreateVisualFrameworks(null, IsReadOnly);
				        vs.Init(WC_PREFIX + "ID='" + m_IDVisualFramework.ToString().ToUpper() + "'");
				        return vs[m_IDVisualFramework];
				    }
				}
				else
					return null;
			}
		}
		/// <summary>
		/// Gets or sets Identifier of the VisualFrameworkMenu.
		/// Identifier INT  NON-NULL
		/// </summary>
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
                    OnAccess();
                if (CanChange(true))
                {
					m_Identifier = value;
					SetChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets Description of the VisualFrameworkMenu.
		/// Description NVARCHAR(255)  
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
                    OnAccess();
                if (CanChange(true))
                {
					m_Description = value;
					SetChanged();
				}
			}
		}
		/// <summary>
		/// Gets or sets Name of the VisualFrameworkMenu.
		/// Name NVARCHAR(255) NON-NULL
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
                    OnAccess();
                if (CanChange(true))
                {
					m_Name = value;
					SetChanged();
				}
			}
		}

        #endregion //Read Write properties

        #region Relating Collections


		/// <summary>
		/// Gets the related VisualFrameworkMenuItems.
		/// </summary>  
		public VisualFrameworkMenuItems VisualFrameworkMenuItems
		{ 
			get
			{
                // Not created for an object without an identification, so a new unsaved menu
                // returns null here.
                if (m_VisualFrameworkMenuItems == null && this.Identification()!=System.Guid.Empty)
				{
					//Create the related collection
					m_VisualFrameworkMenuItems = this.Root().Factory.CreateVisualFrameworkMenuItems(this, IsReadOnly);
					// Only top-level items are loaded: those whose parent item is null.
					string wc = "(" + WC_PREFIX + "IDVisualFrameworkMenu='" + Identification().ToString().ToUpper() + "') and (@@IDParentMenuItem is NULL)";
					//set the deleted in he list members readonly if this one is not new.
					m_VisualFrameworkMenuItems.Init(wc, !IsNew);
				}
				return m_VisualFrameworkMenuItems;
			}
		}
		/// <summary>
		/// Gets the related VisualFrameworkMenuActions.
		/// </summary>  
		public VisualFrameworkMenuActions VisualFrameworkMenuActions
		{ 
			get
			{
                if (m_VisualFrameworkMenuActions == null && this.Identification()!=System.Guid.Empty)
				{
					//Create the related collection
					m_VisualFrameworkMenuActions = this.Root().Factory.CreateVisualFrameworkMenuActions(this, IsReadOnly);
					// Actions are loaded by menu ID alone, with no parent filter as items have.
					string wc = WC_PREFIX + "IDVisualFrameworkMenu='" + Identification().ToString().ToUpper() + "'";
					//set the deleted in he list members readonly if this one is not new.
					m_VisualFrameworkMenuActions.Init(wc, !IsNew);
				}
				return m_VisualFrameworkMenuActions;
			}
		}

        #endregion //Relating Collections
        #endregion //Properties
    }


}
