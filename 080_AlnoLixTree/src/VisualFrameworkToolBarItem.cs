using System;
using System.Data;
using System.Collections.Specialized;
using System.Runtime.InteropServices;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Element i ett verktygsfält i det visuella ramverket
	/// </summary>
    public class VisualFrameworkToolBarItem : DataObjectBase
    {
        #region Enumeration Types
        #endregion
        #region Constants

        /// <summary>
        /// Klass namnet
        /// </summary>
        internal const string CLASSNAME = "VisualFrameworkToolBarItem";
        
        /// <summary>
        /// Identifierar typen som används i kollektionen via en sträng
        /// </summary>
        internal const string OBJECT_TYPE = "VisualFrameworkToolBarItem";
        internal const bool OBJECTGROUP_SSO = false;
        
        /// <summary>Identifierar ID som används i Databasen</summary>
		internal const string MEMBER_ID									    = "ID";
		/// <summary>Identifierar IDVisualFrameworkToolBar som används i Databasen</summary>
		internal const string MEMBER_IDVISUALFRAMEWORKTOOLBAR				= "IDVisualFrameworkToolBar";
		/// <summary>Identifierar IDToolBarItemType som används i Databasen</summary>
		internal const string MEMBER_IDTOOLBARITEMTYPE					    = "IDToolBarItemType";
		/// <summary>Identifierar IsSeparator som används i Databasen</summary>
		internal const string MEMBER_ISSEPARATOR							= "IsSeparator";
		/// <summary>Identifierar ChildOrder som används i Databasen</summary>
		internal const string MEMBER_CHILDORDER							    = "ChildOrder";
		/// <summary>Identifierar IDVisualFrameworkMenuItem som används i Databasen</summary>
		internal const string MEMBER_IDVISUALFRAMEWORKMENUITEM			    = "IDVisualFrameworkMenuItem";
		/// <summary>Identifierar IDSharedMediaIcon som används i Databasen</summary>
		internal const string MEMBER_IDSHAREDMEDIAICON					    = "IDSharedMediaIcon";
		#endregion
        #region Private Data
		private Guid			m_ID;
		private Guid			m_IDVisualFrameworkToolBar;
		private Guid			m_IDToolBarItemType;
		private bool			m_IsSeparator;
		/// <summary>
		/// ChildOrder starts with DoubleValue.DefaultValue. Clear and RefreshMember can set it to
		/// null.
		/// </summary>
		private DoubleValue		m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);
		private Guid			m_IDVisualFrameworkMenuItem;
		private Guid			m_IDSharedMediaIcon;
        #endregion

        #region Public Static Properties
        /// <summary>Identifierar ID som används i Databasen</summary>
        public static string Property_ID                { get { return MEMBER_ID;						} }
        /// <summary>Identifierar IDVisualFrameworkToolBar som används i Databasen</summary>
        public static string Property_IDVisualFrameworkToolBar { get { return MEMBER_IDVISUALFRAMEWORKTOOLBAR;		} }
        /// <summary>Identifierar IDToolBarItemType som används i Databasen</summary>
        public static string Property_IDToolBarItemType { get { return MEMBER_IDTOOLBARITEMTYPE;		} }
        /// <summary>Identifierar IsSeparator som används i Databasen</summary>
        public static string Property_IsSeparator       { get { return MEMBER_ISSEPARATOR;				} }
        /// <summary>Identifierar ChildOrder som används i Databasen</summary>
        public static string Property_ChildOrder        { get { return MEMBER_CHILDORDER;				} }
        /// <summary>Identifierar IDVisualFrameworkMenuItem som används i Databasen</summary>
        public static string Property_IDVisualFrameworkMenuItem { get { return MEMBER_IDVISUALFRAMEWORKMENUITEM;	} }
        /// <summary>Identifierar IDSharedMediaIcon som används i Databasen</summary>
        public static string Property_IDSharedMediaIcon { get { return MEMBER_IDSHAREDMEDIAICON;			} }
        #endregion

		#region Protected Data Members
		#endregion

		#region protected/public Enumerations
		#endregion

        #region Protected internal construction
        protected internal VisualFrameworkToolBarItem(DataCollectionBase Parent, Boolean ReadOnly) 
			: base(Parent, ReadOnly) 
        {
        }
        #endregion

		#region Internal collection methods

		/// <summary>
		/// Namnen på de kolumner som lagras i databasen
		/// </summary>
		/// <returns></returns>
		internal override StringCollection DataMembers()
		{
			// These are the column names read by RefreshMember and written by UpdateMember.
			return new StringCollection() { MEMBER_ID, MEMBER_IDVISUALFRAMEWORKTOOLBAR, MEMBER_IDTOOLBARITEMTYPE, MEMBER_ISSEPARATOR, MEMBER_CHILDORDER, MEMBER_IDVISUALFRAMEWORKMENUITEM, MEMBER_IDSHAREDMEDIAICON };
		}

		/// <summary>
		/// Kolumnnamn för värdet som agerar nyckelvärde i tabellen
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		/// <summary>
		/// Kollar om det är ett känt SSO objekt
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return OBJECTGROUP_SSO;
		}

		/// <summary>
		/// Kollar om objektet kan ha flera typer av föräldrar
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true;
		}
        #endregion

		#region Public collection methods
		public override Guid Identification()
		{
			return m_ID;
		}

		/// <summary>
		/// Sätter objektets identifikation
		/// </summary>
		/// <returns></returns>
		internal override void Identification(Guid ID)
		{
			m_ID = ID;
		}
		#endregion
		#region Public collection properties
		public override string IdentificationName() 
		{
			return string.Empty;
		}
		/// <summary>
		/// Identifierar typen som används i kollektionen via en sträng
		/// </summary>
        /// <returns>OBJECT_TYPE</returns>
		public override string ObjectType() 
		{
			return OBJECT_TYPE;
        }

        #endregion
        #region Public Class properties
        /// <summary>
        /// Identifierar typen som används i kollektionen via en sträng
        /// </summary>
        /// <returns>Klassnamnet för aktuell klass</returns>
        public static string ObjectName()
        {
            return OBJECT_TYPE;
        }
        #endregion

        #region Protected collection methods
		/// <summary>
		/// Helper function which allows to do additional codeprocessing after refreshes and 
		/// updates of a class.
		/// </summary>
		/// <returns></returns>
        protected override void RefreshCollections()
		{
		}

        /// <summary>
        /// Helper function which allows to make sure that the name is unique within the 
        /// the collection.
        /// </summary>
        /// <returns></returns>
		protected override bool MakeNameUnique()
		{
			return false;
		}

		/// <summary>
		/// m_ID is kept, so a cleared object still has its identity.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			m_IDVisualFrameworkToolBar				= Guid.Empty;
			m_IDToolBarItemType				        = Guid.Empty;
			m_IsSeparator							= false;
			m_ChildOrder.SetNull();
			m_IDVisualFrameworkMenuItem				= Guid.Empty;
			m_IDSharedMediaIcon						= Guid.Empty;
		}
		#endregion
		
        #region Explicit interface implementation
        #endregion

        #region Data Access
        #region Internal Load/Update key methods
        internal override bool SupportLazyLoading()
        {
            return false;
        }
        /// <summary>
        /// Läser in objektets fält från raden dr
        /// </summary>
        /// <param name="dr"></param>
        internal override void RefreshMember(DataRow dr)
        {
			// The Guid columns are converted from their string form.
			m_ID						= DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_IDVisualFrameworkToolBar					= DWConvertion.ToGuid(dr[MEMBER_IDVISUALFRAMEWORKTOOLBAR].ToString());
			m_IDToolBarItemType					= DWConvertion.ToGuid(dr[MEMBER_IDTOOLBARITEMTYPE].ToString());
			m_IsSeparator						= DWConvertion.ToBoolean(dr[MEMBER_ISSEPARATOR]);
			// A DBNull ChildOrder becomes a null DoubleValue.
			if(!(dr[MEMBER_CHILDORDER] is System.DBNull)) 
				m_ChildOrder.Value				= Convert.ToDouble(dr[MEMBER_CHILDORDER]);
			else
				m_ChildOrder.SetNull();
			// A DBNull menu item or icon becomes Guid.Empty. UpdateMember turns Guid.Empty back
			// into DBNull, so the round trip is preserved.
			if(!(dr[MEMBER_IDVISUALFRAMEWORKMENUITEM] is System.DBNull))
				m_IDVisualFrameworkMenuItem    		= DWConvertion.ToGuid(dr[MEMBER_IDVISUALFRAMEWORKMENUITEM].ToString());
			else
				m_IDVisualFrameworkMenuItem			= Guid.Empty;
			if(!(dr[MEMBER_IDSHAREDMEDIAICON] is System.DBNull))
				m_IDSharedMediaIcon    				= DWConvertion.ToGuid(dr[MEMBER_IDSHAREDMEDIAICON].ToString());
			else
				m_IDSharedMediaIcon					= Guid.Empty;
        }

        /// <summary>
        /// Sätter fält i arr som ska sparas i databasen för tabellen
        /// med matchande värden i dt
        /// </summary>
        /// <param name="dt"></param>
        /// <param name="arr"></param>
        protected override void UpdateMember(DataTable dt, ref object[] arr)
        {
			// Each value is placed at the index of its column in dt. Every column in DataMembers
			// must exist in the table.
			arr[dt.Columns.IndexOf(MEMBER_ID)]						= m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORKTOOLBAR)]				= m_IDVisualFrameworkToolBar;
			arr[dt.Columns.IndexOf(MEMBER_IDTOOLBARITEMTYPE)]					= m_IDToolBarItemType;
			arr[dt.Columns.IndexOf(MEMBER_ISSEPARATOR)]							= m_IsSeparator;
			// A null ChildOrder is stored as DBNull.
			if(m_ChildOrder.Null)
				arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)]							= DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_CHILDORDER)]							= m_ChildOrder.Value;
            if (m_IDVisualFrameworkMenuItem == Guid.Empty)
				arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORKMENUITEM)]			= DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_IDVISUALFRAMEWORKMENUITEM)]			= m_IDVisualFrameworkMenuItem;
            if (m_IDSharedMediaIcon == Guid.Empty)
				arr[dt.Columns.IndexOf(MEMBER_IDSHAREDMEDIAICON)]					= DBNull.Value;
			else
				arr[dt.Columns.IndexOf(MEMBER_IDSHAREDMEDIAICON)]					= m_IDSharedMediaIcon;
        }

        /// <summary>
        /// Anropas när uppdateringen av fälten är klar
        /// </summary>
        protected override void UpdateMemberFinished()
        {
        }

        protected override void LoadLazy(DataRow dr, Boolean refresh)
        {
            // This type has no lazy properties, so nothing is loaded in either case.
            if (refresh == false && IsValid == true)
            {
            	return;
            }
        }

        protected override void FreeUnchangedLazyProperties(Boolean recursive)
        {
        }

        /// <summary>
        /// Recursive update
        /// </summary>
        internal override bool UpdateWithChildCollections(Boolean recursive, Boolean throwException)
        {
            // Check if object is valid
            if (IsValid == true)
            {
                // Check if object has been altered
                if (IsCheckedout == true || IsNew == true)
                {
                	// Try to update the object
                    if (this.Update(throwException) == false)
                        return false;
                }
            }
            return true;
        }
        #endregion
        #endregion
        #region Public properties

		/// <summary>
		/// Provides readonly access to the unique Guid identification for 
		/// VisualFrameworkToolBarItem-object and all objects inheriting from 
		/// VisualFrameworkToolBarItem-object
		/// </summary>
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		/// <summary>
		/// Provides readonly access to the parent collection which owns this class
		/// </summary>
		public VisualFrameworkToolBarItems Parent
		{
			get
			{
                OnAccess();
                return (VisualFrameworkToolBarItems)m_Parent;
			}
		}

		/// <summary>
		/// Provides readonly access to the historical collection which owns this class.
		/// </summary>
		public VisualFrameworkToolBarItemHistories History
		{
			get
			{
				// Each read creates a new history collection through the factory.
				return Root().Factory.CreateVisualFrameworkToolBarItemHistories(Root(), this);	
			}
		}

		public Guid IDVisualFrameworkToolBar
		{
			get 
			{
                OnAccess();
				return m_IDVisualFrameworkToolBar;
			}
			set 
			{
                // A setter refreshes the object first only when the root allows it. If CanChange
                // fails, the value is dropped without notice.
                if (Root().AllowSetterToRefreshMember == true)
                    OnAccess();

                if (CanChange(true) == false)
					return;
				m_IDVisualFrameworkToolBar = value;
				SetChanged();
			}
		}

		public VisualFrameworkToolBar VisualFrameworkToolBar
		{
			get 
			{
				// The shared cache is tried first. Otherwise a collection is loaded that is
				// filtered on this one ID.
                OnAccess();
				if(m_IDVisualFrameworkToolBar != Guid.Empty)
				{
					ITreeBase Obj = Root().Cache.GetObject(m_IDVisualFrameworkToolBar);
                    if (Obj is VisualFrameworkToolBar)
                        return (VisualFrameworkToolBar)Obj;

					VisualFrameworkToolBars coll = Root().Factory.CreateVisualFrameworkToolBars(null, IsReadOnly);
					coll.Init(WC_PREFIX + Property_ID + "='" + m_IDVisualFrameworkToolBar.ToString().ToUpper() + "'");
					return coll[m_IDVisualFrameworkToolBar];
				}
				else
				    return null;
			}
		}

		/// <summary>
		/// The Guid is matched to the enum member whose EnumMetaIdentificationAttribute ID equals
		/// the upper-case Guid string. The comparison is case-sensitive, and no match gives
		/// Unknown.
		/// </summary>
		public EVisualFrameworkToolBarItemType ToolBarItemTypeEnum
		{
			get 
			{
                OnAccess();
				Type enumtype = typeof(EVisualFrameworkToolBarItemType);
				//hämta alla fält från enumeration
                System.Reflection.FieldInfo[] fields = enumtype.GetFields(System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
                for (int i = 0; i < fields.Length; i++)
                {
                    //leta efter attribut EnumMetaIdentificationAttribute
                    object[] attbs = fields[i].GetCustomAttributes(false);
                    for (int j = 0; j < attbs.Length; j++)
                    {
						if(attbs[j].GetType() == typeof(EnumMetaIdentificationAttribute)) 
						{
							if(m_IDToolBarItemType.ToString().ToUpper() == ((EnumMetaIdentificationAttribute)attbs[j]).ID)
							{
								// For a static field, GetValue ignores its argument.
								return (EVisualFrameworkToolBarItemType)fields[i].GetValue(fields[i]);
							}
						}
                    }
                }
				return EVisualFrameworkToolBarItemType.Unknown;
			}
			// An enum member without the attribute leaves the type unchanged and does not mark the
			// object as changed.
			set 
			{
                if (Root().AllowSetterToRefreshMember == true)
                    OnAccess();

                Type tp = value.GetType();
				System.Reflection.FieldInfo fi = tp.GetField(value.ToString(), System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.Public);
				if(CanChange(true) && fi != null) 
				{
					object[] attbs = fi.GetCustomAttributes(false);
					for(int j = 0; j < attbs.Length; j++) 
					{
						if(attbs[j].GetType() == typeof(EnumMetaIdentificationAttribute))
						{	
							// The attribute's ID must be a valid Guid string, or the constructor
							// throws.
							m_IDToolBarItemType = new Guid(((EnumMetaIdentificationAttribute)attbs[j]).ID);
							SetChanged();
						}
					}
				}
			}
		}
		public Guid ToolBarItemTypeID
		{
			get 
			{
				return m_IDToolBarItemType;
			}
			// Internal setters change the field without SetChanged, so the object is not marked
			// for saving.
			internal set 
			{
				m_IDToolBarItemType = value;
			}
		}
		public VisualFrameworkToolBarItemType ToolBarItemType
		{
			get 
			{
                OnAccess();
				if(m_IDToolBarItemType != Guid.Empty)
				{
					ITreeBase Obj = Root().Cache.GetObject(m_IDToolBarItemType);
                    if (Obj is VisualFrameworkToolBarItemType)
                        return (VisualFrameworkToolBarItemType)Obj;

					VisualFrameworkToolBarItemTypes coll = Root().Factory.CreateVisualFrameworkToolBarItemTypes(null, IsReadOnly);
					coll.Init(WC_PREFIX + Property_ID + "='" + m_IDToolBarItemType.ToString().ToUpper() + "'");
					return coll[m_IDToolBarItemType];
				}
				// Unlike the other references, an empty type throws instead of returning null.
				throw new EmptyMemberPropertyException(ObjectType(), Identification(), "ToolBarItemType");
			}
			set 
			{
                if (Root().AllowSetterToRefreshMember == true)
                    OnAccess();

                if (CanChange(true) == false)
					return;

				if(value != null) 
				{
					// An object from another root is rejected with an exception.
					if(Root() == value.Root())
					{
						m_IDToolBarItemType = value.Identification();
					}
					else 
					{
						throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), Root().CosID, value.Root().CosID);
					}
				}
				else
					throw new DWCoreEmptyArgumentException("ToolBarItemType");

				SetChanged();
			}
		}
		public bool IsSeparator
		{
			get 
			{
                OnAccess();
				return m_IsSeparator;
			}
			set 
			{
                if (Root().AllowSetterToRefreshMember == true)
                    OnAccess();

                if (CanChange(true) == false)
					return;
				m_IsSeparator = value;
				SetChanged();
			}
		}
		public DoubleValue ChildOrder
		{
			get 
			{
                OnAccess();
				return m_ChildOrder;
			}
			set 
			{
                if (Root().AllowSetterToRefreshMember == true)
                    OnAccess();

                if (CanChange(true) == false)
					return;
				// The DoubleValue reference itself is stored, not a copy.
				m_ChildOrder = value;
				SetChanged();
			}
		}
		public Guid VisualFrameworkMenuItemID
		{
			get 
			{
				return m_IDVisualFrameworkMenuItem;
			}
			internal set 
			{
				m_IDVisualFrameworkMenuItem = value;
			}
		}
		public VisualFrameworkMenuItem VisualFrameworkMenuItem
		{
			get 
			{
                OnAccess();
				if(m_IDVisualFrameworkMenuItem != Guid.Empty)
				{
					ITreeBase Obj = Root().Cache.GetObject(m_IDVisualFrameworkMenuItem);
                    if (Obj is VisualFrameworkMenuItem)
                        return (VisualFrameworkMenuItem)Obj;

					VisualFrameworkMenuItems coll = Root().Factory.CreateVisualFrameworkMenuItems(null, IsReadOnly);
					coll.Init(WC_PREFIX + Property_ID + "='" + m_IDVisualFrameworkMenuItem.ToString().ToUpper() + "'");
					return coll[m_IDVisualFrameworkMenuItem];
				}
				else
				    return null;
			}
			set 
			{
                if (Root().AllowSetterToRefreshMember == true)
                    OnAccess();

                if (CanChange(true) == false)
					return;
				
				if(value != null) 
				{
					// An object from another root clears the link instead of throwing. The object
					// is still marked as changed.
					if(Root() == value.Root())
					{
						m_IDVisualFrameworkMenuItem = value.Identification();
					}
					else 
					{
						m_IDVisualFrameworkMenuItem = Guid.Empty;
					}
				}
				else
					m_IDVisualFrameworkMenuItem = Guid.Empty;

				SetChanged();
			}
		}
		public Guid SharedMediaIconID
		{
			get 
			{
				return m_IDSharedMediaIcon;
			}
			internal set 
			{
				m_IDSharedMediaIcon = value;
			}
		}
		public ProjectSharedMedia SharedMediaIcon
		{
			get 
			{
                OnAccess();
				if(m_IDSharedMediaIcon != Guid.Empty)
				{
					ITreeBase Obj = Root().Cache.GetObject(m_IDSharedMediaIcon);
                    if (Obj is ProjectSharedMedia)
                        return (ProjectSharedMedia)Obj;

					ProjectSharedMedias coll = Root().Factory.CreateProjectSharedMedias(null, IsReadOnly);
					coll.Init(WC_PREFIX + Property_ID + "='" + m_IDSharedMediaIcon.ToString().ToUpper() + "'");
					return coll[m_IDSharedMediaIcon];
				}
				else
				    return null;
			}
			set 
			{
                if (Root().AllowSetterToRefreshMember == true)
                    OnAccess();

                if (CanChange(true) == false)
					return;
				
				if(value != null) 
				{
					if(Root() == value.Root())
					{
						m_IDSharedMediaIcon = value.Identification();
					}
					else 
					{
						// As with the menu item, an icon from another root or a null value clears
						// the link.
						m_IDSharedMediaIcon = Guid.Empty;
					}
				}
				else
					m_IDSharedMediaIcon = Guid.Empty;

				SetChanged();
			}
		}
		#endregion
	}
}
