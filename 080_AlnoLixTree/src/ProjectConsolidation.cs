/*
 * Data object for one project consolidation row. RefreshMember and UpdateMember map its fields to
 * the columns listed in DataMembers. The XML column is loaded lazily through LoadLazy, tracked by
 * the m_Lazy_XML and m_Changed_XML flags, and dropped again by FreeUnchangedLazyProperties while
 * unedited. Setters may call OnAccess, must pass CanChange and then call SetChanged. Referenced
 * objects are resolved from their ids through the root cache, falling back to a collection query
 * on the ID.
 */
using System;
using System.Collections.Specialized;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.LogAPI.Main;
using AlnoLix.LogAPI.Config;
using AlnoLix.Replication;
using AlnoLix.Tools.Log;
using AlnoLix.SSOAuthentication.LicServ;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ProjectConsolidation : DataObjectBase
	{
		internal const string				CLASSNAME = "ProjectConsolidation";
		internal const string				OBJECT_TYPE = "ProjectConsolidation";
		internal const bool					OBJECTGROUP_SSO = false;
		/// <summary>
		/// These column names are shared by DataMembers, RefreshMember and UpdateMember; changing
		/// one changes which column is read and written.
		/// </summary>
		internal const string					MEMBER_ID = "ID";
		internal const string					MEMBER_IDPROJECT = "IDProject";
		internal const string					MEMBER_IDAPPLICATIONBOOKINGSTORE = "IDApplicationBookingStore";
		internal const string					MEMBER_NAME = "Name";
		internal const string					MEMBER_DESCRIPTION = "Description";
		internal const string					MEMBER_IDPROJECTNAMESHAREDSTRING = "IDProjectNameSharedString";
		internal const string					MEMBER_XML = "XML";
		internal const string					MEMBER_IDXMLOBJECTDEFINITION = "IDXMLObjectDefinition";
		private Guid					m_ID;
		private Guid					m_IDProject;
		private Guid					m_IDApplicationBookingStore;
		private string					m_Name			= string.Empty;
		private string					m_Description;
		private Guid					m_IDProjectNameSharedString;
		private string					m_XML;
		/// <summary>
		/// True once m_XML holds a loaded or assigned value.
		/// </summary>
		private bool					m_Lazy_XML;
		/// <summary>
		/// True while m_XML holds an edit that has not been saved; it stops the value from being
		/// freed.
		/// </summary>
		private bool					m_Changed_XML;
		private Guid					m_IDXMLObjectDefinition;
		
		
		
		public static string	Property_ID						{ get { return MEMBER_ID; } }
		public static string	Property_IDProject						{ get { return MEMBER_IDPROJECT; } }
		public static string	Property_IDApplicationBookingStore						{ get { return MEMBER_IDAPPLICATIONBOOKINGSTORE; } }
		public static string	Property_Name						{ get { return MEMBER_NAME; } }
		public static string	Property_Description						{ get { return MEMBER_DESCRIPTION; } }
		public static string	Property_IDProjectNameSharedString						{ get { return MEMBER_IDPROJECTNAMESHAREDSTRING; } }
		public static string	Property_XML						{ get { return MEMBER_XML; } }
		public static string	Property_IDXMLObjectDefinition						{ get { return MEMBER_IDXMLOBJECTDEFINITION; } }

		
		/// <summary>
		/// Lists all eight columns, including the lazily loaded XML column.
		/// </summary>
		internal override StringCollection DataMembers()
		{
			StringCollection Members= new StringCollection();
			Members.Add(MEMBER_ID);
			Members.Add(MEMBER_IDPROJECT);
			Members.Add(MEMBER_IDAPPLICATIONBOOKINGSTORE);
			Members.Add(MEMBER_NAME);
			Members.Add(MEMBER_DESCRIPTION);
			Members.Add(MEMBER_IDPROJECTNAMESHAREDSTRING);
			Members.Add(MEMBER_XML);
			Members.Add(MEMBER_IDXMLOBJECTDEFINITION);
			return Members;
		}
		protected internal ProjectConsolidation(DataCollectionBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{		
		}
		
		public override Guid Identification()
		{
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
			return OBJECT_TYPE;
		}
		
		
		
		protected override void RefreshCollections()
		{
		}
				
		protected override bool MakeNameUnique()
		{
			return false;
		}
		
		/// <summary>
		/// m_ID is left as is, so the object keeps its identity. Name goes back to an empty string,
		/// matching its initializer.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();
			
			m_IDProject  = Guid.Empty;
			m_IDApplicationBookingStore  = Guid.Empty;
			m_Name = String.Empty;
			m_Description  = null;
			m_IDProjectNameSharedString  = Guid.Empty;
			m_XML  = null;
			m_IDXMLObjectDefinition  = Guid.Empty;
			
		}
		internal override  bool SupportLazyLoading()
		{
			return true;
		}
		/// <summary>
		/// XML is not read here; LoadLazy reads it. Nullable id columns map DBNull to Guid.Empty,
		/// while IDApplicationBookingStore and Name are read without a DBNull check.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			if(!(dr[MEMBER_IDPROJECT] is System.DBNull))
			{
				
				m_IDProject = DWConvertion.ToGuid(dr[MEMBER_IDPROJECT].ToString());
			}
			else
			{
				m_IDProject = Guid.Empty;
			}
			
			m_IDApplicationBookingStore = DWConvertion.ToGuid(dr[MEMBER_IDAPPLICATIONBOOKINGSTORE].ToString());
			
			m_Name = (string)dr[MEMBER_NAME];
			if(!(dr[MEMBER_DESCRIPTION] is System.DBNull))
			{
				m_Description = (string)dr[MEMBER_DESCRIPTION];
			}
			else
			{
				m_Description = null;
			}
			
			if(!(dr[MEMBER_IDPROJECTNAMESHAREDSTRING] is System.DBNull))
			{
				
				m_IDProjectNameSharedString = DWConvertion.ToGuid(dr[MEMBER_IDPROJECTNAMESHAREDSTRING].ToString());
			}
			else
			{
				m_IDProjectNameSharedString = Guid.Empty;
			}
			
			if(!(dr[MEMBER_IDXMLOBJECTDEFINITION] is System.DBNull))
			{
				
				m_IDXMLObjectDefinition = DWConvertion.ToGuid(dr[MEMBER_IDXMLOBJECTDEFINITION].ToString());
			}
			else
			{
				m_IDXMLObjectDefinition = Guid.Empty;
			}
			
		}
		/// <summary>
		/// Lazy properties are loaded first when LazyLoaded() is false, so m_XML holds a value
		/// before it is copied into arr.
		/// </summary>
		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			
			
			if(!LazyLoaded())
			{
				LoadLazyProperties(true);
			}
			
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			
			// Guid.Empty is written as DBNull, the reverse of RefreshMember. An empty IDProject is
			// stored as NULL and read back as Guid.Empty.
			if(m_IDProject ==  Guid.Empty)
			{
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] =  System.DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECT)] = m_IDProject;
			}
			
			arr[dt.Columns.IndexOf(MEMBER_IDAPPLICATIONBOOKINGSTORE)] = m_IDApplicationBookingStore;
			
			arr[dt.Columns.IndexOf(MEMBER_NAME)] = m_Name;
			arr[dt.Columns.IndexOf(MEMBER_DESCRIPTION)] = m_Description;
			
			if(m_IDProjectNameSharedString ==  Guid.Empty)
			{
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTNAMESHAREDSTRING)] =  System.DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDPROJECTNAMESHAREDSTRING)] = m_IDProjectNameSharedString;
			}
			
			arr[dt.Columns.IndexOf(MEMBER_XML)] = m_XML;
			
			if(m_IDXMLObjectDefinition ==  Guid.Empty)
			{
				arr[dt.Columns.IndexOf(MEMBER_IDXMLOBJECTDEFINITION)] =  System.DBNull.Value;
			}
			else
			{
				arr[dt.Columns.IndexOf(MEMBER_IDXMLOBJECTDEFINITION)] = m_IDXMLObjectDefinition;
			}
			
			
			
		}
		
		/// <summary>
		/// After a save, the XML counts as unchanged again, so FreeUnchangedLazyProperties may drop
		/// it.
		/// </summary>
		protected override void UpdateMemberFinished()
		{
			m_Changed_XML = false;
			
		}
		
		/// <summary>
		/// The condition reduces to "not yet loaded, or refresh requested". A refresh replaces any
		/// edited XML with the row's value and clears the changed flag.
		/// </summary>
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if(IsValid)
			{
				if(!m_Lazy_XML || m_Lazy_XML && refresh!=false )
				{
					
					if(!(dr[MEMBER_XML] is System.DBNull))
					{
						m_XML = (string)dr[MEMBER_XML];
					}
					else
					{
						m_XML = null;
					}
					m_Lazy_XML = true;
					m_Changed_XML = false;
				}
			}
		}
		
		
		/// <summary>
		/// Only an unedited XML value is dropped; the next XML read loads it again.
		/// </summary>
		protected override void FreeUnchangedLazyProperties(bool recursive)
		{
			if(m_Lazy_XML && !m_Changed_XML)
			{
				m_Lazy_XML = false;
				m_XML= null;
			}
		}
		
		/// <summary>
		/// There are no child collections to save. The object saves itself only when it is valid
		/// and is either checked out or new, and it returns false only when Update fails.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if(IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					if(!Update(throwException))
						return false;
				}
			}
			return true;
		}

        public Guid		ID					{ get{ return m_ID;} }
		public  ProjectConsolidations Parent
		{
			get 
			{ 
				OnAccess(); 
				return (ProjectConsolidations)m_Parent; 
			}
		}
		/// <summary>
		/// Creates a new history collection through the factory on every read.
		/// </summary>
		public ProjectConsolidationHistories History
		{
			get
			{
				return this.Root().Factory.CreateProjectConsolidationHistories(this.Root(), this);
			}
		}
		public Guid IDProject
		{
			get
			{
				OnAccess();
				return m_IDProject;
			}
			set
			{
				// OnAccess runs only when the root allows setters to refresh; CanChange(true) then
				// decides whether the value is stored and marked changed.
				if(this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();//check access and refresh if this is ReadOnly
				}
				if (CanChange(true))
				{
					m_IDProject = value;
					SetChanged();
				}
			}
		}

		
		
		public Guid IDApplicationBookingStore
		{
			get
			{
				OnAccess();
				return m_IDApplicationBookingStore;
			}
			set
			{
				if(this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();//check access and refresh if this is ReadOnly
				}
				if (CanChange(true))
				{
					m_IDApplicationBookingStore = value;
					SetChanged();
				}
			}
		}
		
		/// <summary>
		/// Guid.Empty gives null. Otherwise the cache is tried first, then a collection filtered on
		/// the upper-case id is built and indexed by the same id.
		/// </summary>
		public ApplicationBookingStore ApplicationBookingStore { get{  if(m_IDApplicationBookingStore != Guid.Empty)
		{
			ITreeBase obj = this.Root().Cache.GetObject(m_IDApplicationBookingStore);
			if (obj is ApplicationBookingStore)
				return (ApplicationBookingStore)obj;
			ApplicationBookingStores objects = this.Root().Factory.CreateApplicationBookingStores(null, this.IsReadOnly);
			objects.Init( WC_PREFIX + "ID='" + m_IDApplicationBookingStore.ToString().ToUpper() + "'");
			return objects[m_IDApplicationBookingStore];
		}
		return null; } }
		public string Name
		{
			get
			{
				OnAccess();
				return m_Name;
			}
			set
			{
				if(this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();//check access and refresh if this is ReadOnly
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
				if(this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();//check access and refresh if this is ReadOnly
				}
				if (CanChange(true))
				{
					m_Description= value;
					SetChanged();
				}
			}
		}

		
		
		/// <summary>
		/// The internal setter writes the raw id with no CanChange or SetChanged; the
		/// ProjectNameSharedString setter is the path that marks the object changed.
		/// </summary>
		public Guid ProjectNameSharedStringID
		{
			get
			{
				return m_IDProjectNameSharedString;
			}
			internal set
			{
				m_IDProjectNameSharedString = value;
			}
		}
		
		public ProjectSharedString ProjectNameSharedString
		{
			get
			{
				OnAccess();
				if(m_IDProjectNameSharedString != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDProjectNameSharedString);
					if (obj is ProjectSharedString)
						return (ProjectSharedString)obj;
					ProjectSharedStrings objects = this.Root().Factory.CreateProjectSharedStrings(null, this.IsReadOnly);
					objects.Init( WC_PREFIX + "ID='" + m_IDProjectNameSharedString.ToString().ToUpper() + "'");
					return objects[m_IDProjectNameSharedString];
				}
				return null;
			}
			set
			{
				if(this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();//check access and refresh if this is ReadOnly
				}
				// A null value or an object from another Root both store Guid.Empty, and the
				// object is marked changed either way.
				if (CanChange(true))
				{
					if(value != null)
					{
						if(this.Root() == value.Root())
						{
							m_IDProjectNameSharedString = value.Identification();
						}
						else
						{
							m_IDProjectNameSharedString = Guid.Empty;
						}
					}
					else
					{
						m_IDProjectNameSharedString = Guid.Empty;
					}
					SetChanged();
				}
			}
		}
		
      
		public string XML
		{
			get
			{
				OnAccess();
				// Loads lazy properties on first read unless XML was already loaded or assigned.
				if(!m_Lazy_XML && !LazyLoaded())
				{
					LoadLazyProperties(true);
				}
				return m_XML;
			}
			set
			{
				if(this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();//check access and refresh if this is ReadOnly
				}
				// Setting both flags keeps the new value from being freed or overwritten by a
				// non-refresh LoadLazy.
				if (CanChange(true))
				{
					m_XML = value;
					m_Lazy_XML = true;
					m_Changed_XML = true;
					SetChanged();
				}
			}
		}

		
		
		public Guid XMLObjectDefinitionID
		{
			get
			{
				return m_IDXMLObjectDefinition;
			}
			internal set
			{
				m_IDXMLObjectDefinition = value;
			}
		}
		
		/// <summary>
		/// Resolves the id the same way as ProjectNameSharedString: cache first, then an
		/// ID-filtered XMLTypes query. Values from another Root are stored as Guid.Empty.
		/// </summary>
		public XMLType XMLObjectDefinition
		{
			get
			{
				OnAccess();
				if(m_IDXMLObjectDefinition != Guid.Empty)
				{
					ITreeBase obj = this.Root().Cache.GetObject(m_IDXMLObjectDefinition);
					if (obj is XMLType)
						return (XMLType)obj;
					XMLTypes objects = this.Root().Factory.CreateXMLTypes(null, this.IsReadOnly);
					objects.Init( WC_PREFIX + "ID='" + m_IDXMLObjectDefinition.ToString().ToUpper() + "'");
					return objects[m_IDXMLObjectDefinition];
				}
				return null;
			}
			set
			{
				if(this.Root().AllowSetterToRefreshMember)
				{
					OnAccess();//check access and refresh if this is ReadOnly
				}
				if (CanChange(true))
				{
					if(value != null)
					{
						if(this.Root() == value.Root())
						{
							m_IDXMLObjectDefinition = value.Identification();
						}
						else
						{
							m_IDXMLObjectDefinition = Guid.Empty;
						}
					}
					else
					{
						m_IDXMLObjectDefinition = Guid.Empty;
					}
					SetChanged();
				}
			}
		}


		
	}
	
	
}
