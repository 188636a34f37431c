/*
 * Holds two data-object types. SsoSettings is a collection of SsoSetting members kept in the
 * inherited m_diction by Guid. Its members can be reached by Guid, by position and by
 * case-insensitive name, RummageTrashcan gives a separate trash view, and Add creates new members.
 * Rows from the data layer become members through CreateMember. SsoProvider is a single record:
 * RefreshMember copies its columns in and UpdateMember copies them out, while the Assembly bytes
 * are loaded only on demand and tracked by two flags. Most public reads call CheckTimeStamp and
 * OnAccess before touching the stored members.
 */
using System;
using System.Collections.Generic;
using System.Collections;

namespace AlnoLix.Tree
{
	using Torvodex.Diagnostic.Logs;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.Tools;
	
	#region System - Header
	
	#region SsoSettings
	
	public class SsoSettings : DataCollectionBase
	{
		#region Constructors
		
		protected internal SsoSettings(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
			// Constructor
		}
		#endregion
		
		
		#region Indexers
		
		/// <summary>
		/// Looks a member up by its Guid key. When the lookup yields null, the root's
		/// IndexerThrowsException setting decides between throwing
		/// MemberDoesNotExistOrIsNotAccessibleException and returning null.
		/// </summary>
		public SsoSetting this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object result = m_diction[key];
				if (result == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (SsoSetting)(result);
			}
		}
		
		/// <summary>
		/// Returns the member at a zero-based position, or null past the end. Without an order
		/// list, the position counts along the enumeration of this collection, so a negative index
		/// never matches. With an order list, a request past its end first appends every dictionary
		/// member not yet listed, each under the next free position. With three listed ids and five
		/// members, asking for 4 appends the two missing ids as 3 and 4 and returns the second. The
		/// final lookup goes through the Guid indexer and follows its throwing rule.
		/// </summary>
		public SsoSetting this[int Index]
		{
			get
			{
				int i = -1;
				SsoSetting Obj = null;
				if (m_orderlist == null)
				{
					foreach (SsoSetting result in this)
					{
						i++;
						Obj = result;
						if (i == Index)
						{
							return Obj;
						}
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}
					
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
		}
		#endregion
		
		#region Member Functions
		
		/// <summary>
		/// Hides the base enumerator so that foreach over the collection yields typed SsoSetting
		/// values instead of DictionaryEntry items; Name and the position indexer rely on this.
		/// </summary>
		public new SsoSettingsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoSettingsEnumerator(base.GetEnumerator());;
		}
		#endregion
		
		#region Trashcan
		
		/// <summary>
		/// Builds a separate read-only collection, marked as trash and sharing this root and where
		/// clause, from the entries held in m_trashcan. When none are cached, it refreshes the new
		/// collection and copies what it loads back into m_trashcan under each member's id, so the
		/// next call can answer from the cache. Load errors are logged and swallowed, and an empty
		/// result comes back as null rather than as an empty collection.
		/// </summary>
		public SsoSettings RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			SsoSettings result = new SsoSettings(null, true);
			
			result.m_isTrash = true;
			result.Root(Root());
			result.m_WhereClause = m_WhereClause;
			SsoSetting Obj;
			foreach (object objObj in m_trashcan)
			{
				Obj = (SsoSetting)(((System.Collections.DictionaryEntry)objObj).Value);
				
				if (Obj != null)
				{
					result.m_diction.Add(Obj.Identification(), Obj);
				}
			}
			if (result.Count == 0)
			{
				try
				{
					result.Refresh(true);
					
					foreach (DataObjectBase member in result)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch(System.Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}
			if (result.Count == 0)
			{
				return null;
			}
			return result;
		}
		#endregion
		
		#region FriendlyIndexers
		
		/// <summary>
		/// Case-insensitive lookup by Name. A missing name throws or yields null depending on the
		/// root's IndexerThrowsException setting, while ContainsName below just returns false for
		/// it.
		/// </summary>
		public SsoSetting this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				SsoSetting Obj = Name(memberName);
				if (Obj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return Obj;
			}
		}
		public bool ContainsName(string name)
		{
			return Name(name) != null;
		}
		
		/// <summary>
		/// Scans members in enumeration order and returns the first whose Name matches after
		/// upper-casing both sides. A null search name or no match gives null, and members with a
		/// null Name are skipped. Each call is a linear scan.
		/// </summary>
		private SsoSetting Name (string membername)
		{
			if (membername == null)
			{
				return null;
			}
			SsoSetting Obj = null;
			foreach (SsoSetting result in this)
			{
				Obj = result;
				if (Obj != null)
				{
					if (Obj.Name != null)
						if (Obj.Name.ToUpper().Equals(membername.ToUpper()))
							return Obj;
				}
			}
			return null;
		}
		#endregion
		
		#region redirect methods to client or server side
		
		/// <summary>
		/// This is the type name that the not-found and read-only exceptions of this collection
		/// report.
		/// </summary>
		public override string ObjectType()
		{
			return "SsoSetting";
		}
		#endregion
		
		#region DataObject
		
		/// <summary>
		/// Column read by CreateMember to get each row's Guid.
		/// </summary>
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		#endregion
		
		#region DataCollection
		
		internal override bool IsSsoMember()
		{
			return true;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		#endregion
		
		#region Child Creation
		
		/// <summary>
		/// Turns one data row into a member. The ID column text is parsed as a Guid, so a missing
		/// or malformed value throws here before any object is made. The factory result is
		/// refreshed from the row only when it is not yet valid and not checked out, so values
		/// already held by such an object are not overwritten.
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			SsoSetting Obj = Root().Factory.CreateSsoSetting(id, this, IsReadOnly);
			if (Obj != null && !Obj.IsValid && !Obj.IsCheckedout)
			{
				Obj.Refresh(dr);
			}
			
			try
			{
				// StampStatus is read as an integer and cast to EObjectStatus; if the factory
				// returned null, this step fails inside the try and null is returned.
				EObjectStatus objectStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				Obj.InitStatus(objectStatus, false);
				Obj.PostInitialize();
			}
			catch (Exception)
			{
				// We do not want to stop when something goes wrong
				// during initialization here
			}
			
			return Obj;
		}
		#endregion
		
		#region AddMembers
		
		public SsoSetting Add()
		{
			return Add(Guid.NewGuid());
		}
		/// <summary>
		/// Throws CollectionIsReadOnlyException on a read-only collection. Otherwise the new member
		/// gets status New, then PostInitialize, and only then joins the collection. If the factory
		/// yields null, nothing is added and null is returned.
		/// </summary>
		public SsoSetting Add(Guid id)
		{
			OnAccess();
			SsoSetting result = null;
			
			if (!IsReadOnly)
			{
				SsoSetting Obj = Root().Factory.CreateSsoSetting(id, this, IsReadOnly);
				
				if (Obj != null)
				{
					Obj.InitStatus(EObjectStatus.New, true);
					Obj.PostInitialize();
					AddMemberToCollection(Obj);
					result = Obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return result;
		}
		#endregion
		
		#region Class SsoSettingsEnumerator
		
		/// <summary>
		/// Current takes the Value of each DictionaryEntry from the base enumerator and casts it to
		/// SsoSetting, so the base must yield DictionaryEntry items.
		/// </summary>
		public class SsoSettingsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public SsoSettingsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public SsoSetting Current
			{
				get
				{
					Object enumObj = baseEnumerator.Current;
					return (SsoSetting)(((System.Collections.DictionaryEntry)enumObj).Value);
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}
	#endregion

	#region SsoProvider

	public class SsoProvider : DataObjectBase
	{
		internal const string CLASSNAME = "SsoProvider";
		internal const string OBJECT_TYPE = "SsoProvider";
		internal const bool OBJECTGROUP_SSO = true;
		/// <summary>
		/// Column names shared by RefreshMember, UpdateMember, LoadLazy and DataMembers, and
		/// exposed unchanged through the static Property_ getters.
		/// </summary>
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_SSOTYPE = "SSOType";
		internal const string MEMBER_PATH = "Path";
		internal const string MEMBER_VERSION = "Version";
		internal const string MEMBER_ASSEMBLY = "Assembly";
		internal const string MEMBER_PARAMETER = "Parameter";
		internal const string MEMBER_INFORMATION = "Information";
		
		private Guid m_ID;
		private Guid m_SSOType;
		/// <summary>
		/// Bytes of the Assembly column, filled only by LoadLazy or the Assembly setter and
		/// released again by FreeUnchangedLazyProperties.
		/// </summary>
		private byte[] m_Assembly;
		/// <summary>
		/// True once m_Assembly holds a loaded or assigned value.
		/// </summary>
		private bool m_Lazy_Assembly = false;
		/// <summary>
		/// True from an assignment through the Assembly setter until UpdateMemberFinished or a
		/// reload by LoadLazy clears it.
		/// </summary>
		private bool m_Changed_Assembly = false;
		private string m_Parameter;
		private byte[] m_Information;
		public static string Property_ID
		{
			get
			{
				return MEMBER_ID;
			}
		}
		public static string Property_SSOType
		{
			get
			{
				return MEMBER_SSOTYPE;
			}
		}
		public static string Property_Path
		{
			get
			{
				return MEMBER_PATH;
			}
		}
		public static string Property_Version
		{
			get
			{
				return MEMBER_VERSION;
			}
		}
		public static string Property_Assembly
		{
			get
			{
				return MEMBER_ASSEMBLY;
			}
		}
		public static string Property_Parameter
		{
			get
			{
				return MEMBER_PARAMETER;
			}
		}
		public static string Property_Information
		{
			get
			{
				return MEMBER_INFORMATION;
			}
		}
		
		/// <summary>
		/// Lists all seven columns, including the lazily loaded Assembly.
		/// </summary>
		internal override System.Collections.Specialized.StringCollection DataMembers()
		{
			return new System.Collections.Specialized.StringCollection(){MEMBER_ID, MEMBER_SSOTYPE, MEMBER_PATH, MEMBER_VERSION, MEMBER_ASSEMBLY, MEMBER_PARAMETER, MEMBER_INFORMATION};
		}
		
		private string m_Path = string.Empty;
		private string m_Version = string.Empty;
		protected internal SsoProvider(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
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
			return true;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		public override string IdentificationName()
		{
			return string.Empty;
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
		
		protected internal override void Clear()
		{
			base.Clear();
			
			m_SSOType = Guid.Empty;
			m_Path = string.Empty;
			m_Version = string.Empty;
			m_Parameter = null;
		}
		
		internal override bool SupportLazyLoading() 
		{
			return true;
		}
		
		/// <summary>
		/// Copies the eagerly loaded columns from a row and leaves Assembly to LoadLazy. Path and
		/// Version are cast straight to string, so a DBNull in either throws, while Parameter maps
		/// DBNull to null.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			m_SSOType = DWConvertion.ToGuid(dr[MEMBER_SSOTYPE].ToString());
			m_Path = (string)dr[MEMBER_PATH];
			m_Version = (string)dr[MEMBER_VERSION];
			
			if (!(dr[MEMBER_PARAMETER] is System.DBNull))
			{
				m_Parameter = (string)dr[MEMBER_PARAMETER];
			}
			else
			{
				m_Parameter = null;
			}
			// A null Information column is stored as null.
			if (!(dr[MEMBER_INFORMATION] is System.DBNull))
			{
				m_Information = (byte[])(dr[MEMBER_INFORMATION]);
			}
			else
			{
				m_Information = null;
			}
		}
		
		/// <summary>
		/// When the lazy properties are not loaded and no new Assembly was assigned, they are
		/// loaded first, so the Assembly slot receives the stored bytes rather than an unloaded
		/// null. Each value goes to the array slot found by its column name in dt.
		/// </summary>
		protected override void UpdateMember(System.Data.DataTable dt, ref object[] arr)
		{
			if (!LazyLoaded() && !m_Changed_Assembly) 
			{
				LoadLazyProperties(true);
			}
			
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_SSOTYPE)] = m_SSOType;
			arr[dt.Columns.IndexOf(MEMBER_PATH)] = m_Path;
			arr[dt.Columns.IndexOf(MEMBER_VERSION)] = m_Version;
			arr[dt.Columns.IndexOf(MEMBER_ASSEMBLY)] = m_Assembly;
			arr[dt.Columns.IndexOf(MEMBER_PARAMETER)] = m_Parameter;
			arr[dt.Columns.IndexOf(MEMBER_INFORMATION)] = m_Information;

		}

		/// <summary>
		/// Clears the change mark after a write, which lets FreeUnchangedLazyProperties release the
		/// bytes again.
		/// </summary>
		protected override void UpdateMemberFinished()
		{
			m_Changed_Assembly = false;
		}
		
		/// <summary>
		/// Runs only for a valid object. The condition reduces to "not yet loaded, or refresh
		/// requested": once the bytes are loaded, refresh false leaves them alone and refresh true
		/// reads them again. Loading resets the change mark, so an assigned value not yet written
		/// is replaced by the row's value.
		/// </summary>
		protected override void LoadLazy(System.Data.DataRow dr, bool refresh)
		{
			if (IsValid)
			{
				if (!m_Lazy_Assembly || m_Lazy_Assembly && refresh != false)
				{
					if (!(dr[MEMBER_ASSEMBLY] is System.DBNull))
					{
						m_Assembly = (byte[])(dr[MEMBER_ASSEMBLY]);
					}
					else
					{
						m_Assembly = null;
					}
					
					m_Lazy_Assembly = true;
					m_Changed_Assembly = false;
				}
			}
		}
        /// <summary>
        /// Frees the bytes only when they were loaded and have not changed since, so an assignment
        /// still waiting to be written is kept.
        /// </summary>
        protected override void FreeUnchangedLazyProperties(bool recursive)
        {
            if (m_Lazy_Assembly)
            {
                if (!m_Changed_Assembly)
                {
                    m_Lazy_Assembly = false;
                    m_Assembly = null;
                }
            }

        }

		/// <summary>
		/// Writes this object only when it is valid and either checked out or new. It returns false
		/// only when that Update fails, and true when nothing needed writing.
		/// </summary>
		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			if (IsValid)
			{
				if (IsCheckedout || IsNew)
				{
					if (!Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}
		
		#region Properties
		public Guid ID
		{
			get
			{
				return m_ID;
			}
		}

		#endregion
		
		#region Member Properties
		
		/// <summary>
		/// Casts the stored parent to SsoProviders.
		/// </summary>
		public SsoProviders Parent 
		{
			get
			{
				OnAccess();
				return (SsoProviders)m_Parent;
			}
		}
		/// <summary>
		/// Asks the factory for a fresh history collection on every read.
		/// </summary>
		public SsoProviderHistories History 
		{
			get
			{
				return Root().Factory.CreateSsoProviderHistories(Root(), this);
			}
		}
		
		public Guid SSOType
		{
			get
			{
				OnAccess();
				return m_SSOType;
			}
			// Every setter here follows this pattern: OnAccess runs only when the root allows
			// setters to refresh the member, CanChange(true) decides whether the value is taken,
			// and SetChanged marks the object for a later write.
			set
			{
            	if (Root().AllowSetterToRefreshMember)
                {
                	OnAccess();
                }
				if (CanChange(true))
				{
					m_SSOType = value;
					SetChanged();
				}
			}
		}
		public string Path
		{
			get
			{
				OnAccess();
				return m_Path;
			}
			set
			{
            	if (Root().AllowSetterToRefreshMember)
                {
                	OnAccess();
                }
				if (CanChange(true))
				{
					m_Path = value;
					SetChanged();
				}
			}
		}
		public string Version
		{
			get
			{
				OnAccess();
				return m_Version;
			}
			set
			{
            	if (Root().AllowSetterToRefreshMember)
                {
                	OnAccess();
                }
				if (CanChange(true))
				{
					m_Version = value;
					SetChanged();
				}
			}
		}
		public byte[] Assembly
		{
			get
			{
				OnAccess();
				// Loads the lazy properties on first read when neither the flag nor LazyLoaded()
				// shows them as present.
				if (!m_Lazy_Assembly && !LazyLoaded())
				{
					LoadLazyProperties(true);
				}
				return m_Assembly;
			}
			set
			{
            	if (Root().AllowSetterToRefreshMember)
                {
                	OnAccess();
                }
				// Besides storing the bytes, marks them as loaded and changed, so UpdateMember
				// writes them and FreeUnchangedLazyProperties keeps them.
				if (CanChange(true))
				{
					m_Assembly = value;
					m_Lazy_Assembly = true;
					m_Changed_Assembly = true;
					SetChanged();
				}
			}
		}
		/// <summary>
		/// Opens the Assembly column as a stream through GetBlobStream, passing a fixed table name,
		/// a key column name and this object's ID, without touching m_Assembly or the lazy flags.
		/// </summary>
		public System.IO.Stream GetAssemblyAsBlobStream(AlnoLix.ServerAPI.Database.BlobAccess access)
		{
			string tableName = "oCustomSSO";
			string blobMemberName = MEMBER_ASSEMBLY;
			string idMemberName = "IDCustomSSO";
			return GetBlobStream(tableName, blobMemberName, idMemberName, m_ID, access);
		}
		public string Parameter
		{
			get
			{
				OnAccess();
				return m_Parameter;
			}
			set
			{
            	if (Root().AllowSetterToRefreshMember)
                {
                	OnAccess();
                }
				if (CanChange(true))
				{
					m_Parameter = value;
					SetChanged();
				}
			}
		}
		/// <summary>
		/// Unlike Assembly, Information is read with the other columns in RefreshMember and has no
		/// lazy loading.
		/// </summary>
		public byte[] Information
		{
			get
			{
				OnAccess();
				return m_Information;
			}
			set
			{
            	if (Root().AllowSetterToRefreshMember)
                {
                	OnAccess();
                }
				if (CanChange(true))
				{
					m_Information = value;
					SetChanged();
				}
			}
		}

		#endregion
	}
	#endregion

	#endregion
}
