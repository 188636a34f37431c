/*
 * Exposes permission-related data to COM clients through two entity collections, a version history
 * collection, three history snapshot classes and a nullable integer wrapper. The two
 * DataCollectionBase collections find members by Guid, by position or by name. They create new
 * members through the root's factory and rebuild a separate read-only trash collection from
 * deleted members. The history collection is filled once per instance from the rows
 * SelectHistoryIDs returns for its parent, and each entry is keyed by its stamp version. The
 * snapshot classes copy one DataRow into private fields in RefreshMember, and their getters call
 * GetMembers while Loaded is false.
 */
using System;
using System.Runtime.InteropServices;
using System.Collections;
using System.Data;

namespace FendeZo
{
	/// <summary>
	/// COM-facing collection of SsoCustomGroupRole members. Storage, time-stamp checks and access
	/// hooks come from DataCollectionBase. This class adds typed lookup, creation linked to either
	/// an SsoCustomGroup or an SsoRole parent, and trash handling.
	/// </summary>
	[ComVisible(true)]
	[Guid("d991c5f5-da1f-4d7d-92ef-96764b09a2e0")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[System.ComponentModel.DescriptionAttribute("The collection object for data type SsoCustomGroupRole")] 
	public class SsoCustomGroupRoles : DataCollectionBase
	{
		/// <summary>
		/// ReadOnly goes to the base and is read back as IsReadOnly, which makes Add throw and is
		/// handed to the factory for each created member.
		/// </summary>
		protected internal SsoCustomGroupRoles(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// CheckTimeStamp and OnAccess run before the enumerator is built, so every typed walk over
		/// m_Collection.Values first passes through the base class's freshness and access hooks.
		/// </summary>
		internal SsoCustomGroupRolesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoCustomGroupRolesEnumerator(m_Collection.Values.GetEnumerator());
		}

		/// <summary>
		/// COM entry that takes the Guid as text. A null or unparsable string fails in new Guid,
		/// and a null lookup result becomes MemberDoesNotExistOrIsNotAccessibleException. Both
		/// reach the caller wrapped in COMTreeException.
		/// </summary>
		[System.ComponentModel.DescriptionAttribute("Returns a SsoCustomGroupRole object by key. the function returns an exception if the key does not exist.")]
		[DispId(50000)]
		public SsoCustomGroupRole ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				object member = m_Collection[new Guid(key)];
				if (member == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (SsoCustomGroupRole)member;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Internal overload for callers that already hold a Guid; it takes the same steps and
		/// wraps errors the same way, without the parse.
		/// </summary>
		internal SsoCustomGroupRole ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				object member = m_Collection[key];
				if (member == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (SsoCustomGroupRole)member;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Counts members as the enumerator yields them, so Index 2 returns the third one yielded.
		/// A negative Index, or one at or past the count, falls through to null instead of
		/// throwing.
		/// </summary>
		[DispId(50001)]
		[System.ComponentModel.DescriptionAttribute("Returns a SsoCustomGroupRole object by numeric index. The function returns null if no SsoCustomGroupRole object with the given index was found.")]
		public SsoCustomGroupRole Item(int Index)
		{
			try
			{
				// Starts at -1 so the first successful MoveNext makes position 0.
				int position = -1;
				SsoCustomGroupRoles.SsoCustomGroupRolesEnumerator enumerator = GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					position++;
					SsoCustomGroupRole member = enumerator.Current;
					if (position == Index)
					{
						return member;
					}
				}
				return null;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Returns a freshly built read-only collection holding its own m_Collection, rather than
		/// handing out m_trashcan itself.
		/// </summary>
		[System.ComponentModel.DescriptionAttribute("Returns the deleted SsoCustomGroupRoles which were moved to the trashcan. A checkin empties the trashcan.")]
		[DispId(50005)]
		public SsoCustomGroupRoles Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// The null parent and ReadOnly true mean the trash collection cannot Add.
				// m_isTrash flags it for the base class, and SetRoot gives it this collection's
				// root even though it has no parent.
				SsoCustomGroupRoles trash = new SsoCustomGroupRoles(null, true);
				trash.m_isTrash = true;
				trash.SetRoot(this.Root);
				// Entries already cached in m_trashcan are copied first, keyed by Identification;
				// null values are skipped.
				foreach (DictionaryEntry entry in m_trashcan)
				{
					SsoCustomGroupRole member = (SsoCustomGroupRole)entry.Value;
					if (member != null)
					{
						trash.m_Collection.Add(member.Identification(), member);
					}
				}
				// Only when the cache yields nothing does Refresh(true) run on the trash
				// collection. Whatever it loads is written back into m_trashcan, so later calls
				// are served from the cache; the indexer assignment overwrites a repeated key
				// instead of throwing.
				if (trash.Count == 0)
				{
					try
					{
						trash.Refresh(true);
						foreach (DataObjectBase deleted in trash)
						{
							m_trashcan[deleted.Identification()] = deleted;
						}
					}
					catch (Exception ex)
					{
						// A failed reload is logged and not rethrown, so the caller simply gets
						// null below.
						AlnoLix.Tools.Log.LOG.WriteError(ex, new string[0]);
					}
				}
				// An empty trash is reported as null, not as an empty collection, so COM callers
				// must test for null.
				if (trash.Count == 0)
				{
					return null;
				}
				return trash;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		[ComVisible(false)]
		public override string ObjectType()
		{
			// This string, not the class name, is what the not-found and read-only exceptions in
			// this class receive.
			return "SsoRoleAuthenticationObj";
		}

		internal override string IdentificationColumn()
		{
			return "ID";
		}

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

		internal DataObjectBase Parent
		{
			get
			{
				return m_Parent;
			}
		}

		/// <summary>
		/// Builds one member from a database row: the Guid is parsed from the ID column and the
		/// factory supplies the object. The row's values are applied unless the member is already
		/// valid and checked out, which keeps a checked-out member's state from being overwritten
		/// by the row.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			SsoCustomGroupRole member = this.Root.Factory.CreateSsoCustomGroupRole(id, this, IsReadOnly);
			if (member != null)
			{
				if (!member.IsValid || !member.IsCheckedout)
				{
					member.Refresh(dr);
				}
			}
			// Status is read from the StampStatus column as an integer cast to EObjectStatus. Any
			// failure here is swallowed, such as DBNull (InvalidCastException), a missing column,
			// or a null member from the factory. The member is then returned without InitStatus
			// and PostInitialize.
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);
				member.PostInitialize();
			}
			catch (Exception)
			{
			}
			return member;
		}

		/// <summary>
		/// Creates a member with a fresh Guid marked New, links it to the parent and then adds it.
		/// On a read-only collection it throws CollectionIsReadOnlyException, wrapped like every
		/// other failure. If the factory returns null, the result is null.
		/// </summary>
		[System.ComponentModel.DescriptionAttribute("Create a new SsoCustomGroupRole object and add it to the collection")]
		[DispId(50010)]
		public SsoCustomGroupRole Add()
		{
			try
			{
				OnAccess();
				SsoCustomGroupRole result = null;
				if (!IsReadOnly)
				{
					Guid id = Guid.NewGuid();
					SsoCustomGroupRole member = this.Root.Factory.CreateSsoCustomGroupRole(id, this, IsReadOnly);
					if (member != null)
					{
						member.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
						// This is an exact GetType comparison, so a parent whose type derives from
						// SsoCustomGroup or SsoRole matches neither branch and the member gets no
						// back-reference. A null m_Parent throws here.
						if (m_Parent.GetType() == typeof(SsoCustomGroup))
						{
							member.SsoCustomGroup = (SsoCustomGroup)m_Parent;
						}
						if (m_Parent.GetType() == typeof(SsoRole))
						{
							member.SsoRole = (SsoRole)m_Parent;
						}
						// PostInitialize runs after the parent link is set and before the member
						// enters the collection.
						member.PostInitialize();
						AddMemberToCollection(member);
						result = member;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				return result;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Typed wrapper over the values enumerator. Current casts each value to
		/// SsoCustomGroupRole, so a value of another type fails when Current is read, not in
		/// MoveNext.
		/// </summary>
		internal class SsoCustomGroupRolesEnumerator
		{
			private IEnumerator baseEnumerator;

			public SsoCustomGroupRolesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoCustomGroupRole Current
			{
				get
				{
					return (SsoCustomGroupRole)baseEnumerator.Current;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}

	/// <summary>
	/// History collection keyed by stamp version. It stays empty until Init supplies a parent and
	/// the rows are loaded.
	/// </summary>
	[ComVisible(true)]
	[Guid("6bd14459-a0a2-45c0-9be3-09e8044d2ba0")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[System.ComponentModel.DescriptionAttribute("The history collection object for data type RegisterredApplication")] 
	public class RegisterredApplicationHistories : DictionaryBase
	{
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal RegisterredApplicationHistories(Root root)
		{
			// m_diction refers to this object's own IDictionary implementation, so adds go through
			// DictionaryBase's explicit interface members and their OnValidate and OnInsert hooks.
			m_diction = this;
			m_Root = root;
		}

		[System.ComponentModel.DescriptionAttribute("Tests if the member with the long/Key key is contained in this collection.")]
		[DispId(50000)]
		public bool Contains(long key)
		{
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// The new modifier hides DictionaryBase.Clear only when it is called through this type. A
		/// call through DictionaryBase or IDictionary still reaches the base method.
		/// </summary>
		[System.ComponentModel.DescriptionAttribute("This method is empty and does nothing. It prevents from being executed.")]
		[DispId(50001)]
		public new void Clear()
		{
		}

		/// <summary>
		/// A null Parent keeps the parent from an earlier Init, and a non-null one replaces it.
		/// Members already loaded stay, because InitializeCollection reloads only an empty
		/// collection. The first call therefore needs a non-null Parent, or GetMembers fails on
		/// m_Parent and the error comes back as COMTreeException.
		/// </summary>
		[DispId(50002)]
		[System.ComponentModel.DescriptionAttribute("Init the collection with the object related to the parent only")]
		public void Init(DataObjectBase Parent)
		{
			try
			{
				if (Parent != null)
				{
					m_Parent = Parent;
				}
				InitializeCollection();
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Returns true when it loaded rows and false when members were already present.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// Queries history IDs by the parent's object type and its upper-cased identification text.
		/// It builds one history per row and adds it keyed by StampVersion; two rows with the same
		/// version make Hashtable.Add throw ArgumentException.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				DataTable ids = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow row in ids.Rows)
				{
					RegisterredApplicationHistory history = CreateMember(row);
					if (history != null)
					{
						AddMemberToCollection(history);
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		internal void AddMemberToCollection(RegisterredApplicationHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Positional access over the underlying Hashtable, whose enumeration order is not defined,
		/// so index 0 need not be the lowest version. Out-of-range indexes give null.
		/// </summary>
		[DispId(50010)]
		[System.ComponentModel.DescriptionAttribute("Returns a RegisterredApplicationHistory by index. Returns null if no RegisterredApplicationHistory with the given index was found.")]
		public RegisterredApplicationHistory Item(int index)
		{
			int position = -1;
			RegisterredApplicationHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				position++;
				RegisterredApplicationHistory history = enumerator.Current;
				if (position == index)
				{
					return history;
				}
			}
			return null;
		}

		/// <summary>
		/// Wraps the base enumerator, which yields DictionaryEntry items, so the typed Current can
		/// unwrap Value.
		/// </summary>
		private new RegisterredApplicationHistoriesEnumerator GetEnumerator()
		{
			return new RegisterredApplicationHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Exact match on StampTime using DateTime.Equals, which compares ticks. A time that
		/// differs by even one tick finds nothing and returns null.
		/// </summary>
		[System.ComponentModel.DescriptionAttribute("Returns a RegisterredApplicationHistory by time stamp.Returns null if no RegisterredApplicationHistory with the correct timestamp was found.")]
		[DispId(50011)]
		public RegisterredApplicationHistory ItemByTime(DateTime Index)
		{
			return TimeStamp(Index);
		}

		private RegisterredApplicationHistory TimeStamp(DateTime TimeStamp)
		{
			RegisterredApplicationHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				RegisterredApplicationHistory history = enumerator.Current;
				if (history != null)
				{
					if (history.StampTime.Equals(TimeStamp))
					{
						return history;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Scans the entries comparing StampVersion. Since the version is also the dictionary key,
		/// at most one entry can match; with no match the result is null.
		/// </summary>
		[DispId(50012)]
		[System.ComponentModel.DescriptionAttribute("Returns a RegisterredApplicationHistory by version. Returns null if no RegisterredApplicationHistory with the given version was found.")]
		public RegisterredApplicationHistory GetHistoryByVersion(int Version)
		{
			RegisterredApplicationHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				RegisterredApplicationHistory history = enumerator.Current;
				if (history.StampVersion == Version)
				{
					return history;
				}
			}
			return null;
		}

		/// <summary>
		/// Each history receives the root and the current parent, and RefreshStamp fills its stamp
		/// data from the row.
		/// </summary>
		protected internal RegisterredApplicationHistory CreateMember(DataRow dr)
		{
			RegisterredApplicationHistory history = new RegisterredApplicationHistory(m_Root, m_Parent);
			if (history != null)
			{
				history.RefreshStamp(dr);
			}
			return history;
		}

		/// <summary>
		/// Public typed wrapper: Current takes the DictionaryEntry from the base enumerator and
		/// casts its Value.
		/// </summary>
		public class RegisterredApplicationHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public RegisterredApplicationHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public RegisterredApplicationHistory Current
			{
				get
				{
					return (RegisterredApplicationHistory)((DictionaryEntry)baseEnumerator.Current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}

	/// <summary>
	/// Snapshot of one older version of a role permission row. RefreshMember copies three Guid
	/// columns, and the getters return them as text.
	/// </summary>
	[ComVisible(true)]
	[Guid("9af5e920-058f-4210-8158-6f90ecb36b40")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[System.ComponentModel.DescriptionAttribute("ProjectRegisterredRolePermissionHistory containing an old version of ProjectRegisterredRolePermission ")] 
	public class ProjectRegisterredRolePermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDRolePerm;
		private Guid m_IDRegisterredApplication;

		internal ProjectRegisterredRolePermissionHistory(Root root, DataObjectBase Parent) : base(root, Parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDRolePerm = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRolePerm"]);
			m_IDRegisterredApplication = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRegisterredApplication"]);
		}

		/// <summary>
		/// Each getter loads through GetMembers while Loaded is false, then returns the stored Guid
		/// formatted by Guid.ToString. Errors are wrapped in COMTreeException.
		/// </summary>
		public string ID
		{
			[System.ComponentModel.DescriptionAttribute("ID of the object")]
			[DispId(110)]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_ID.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		public string IDRolePerm
		{
			[DispId(120)]
			[System.ComponentModel.DescriptionAttribute("referenced id of the project or model role permission object")]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_IDRolePerm.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		public string IDRegisterredApplication
		{
			[System.ComponentModel.DescriptionAttribute("ID of referenced Registerred Application object")]
			[DispId(130)]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_IDRegisterredApplication.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
	}

	/// <summary>
	/// Snapshot of one older Permission version. Besides its own columns, it can hand out the
	/// property history for the same parent and stamp version.
	/// </summary>
	[ComVisible(true)]
	[Guid("cbbdc436-4e51-4466-aeba-dfd477744bb6")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[System.ComponentModel.DescriptionAttribute("PermissionHistory containing an old version of Permission ")] 
	public class PermissionHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_Type;
		private string m_Name;
		private string m_Description;
		private string m_XMLDefinition;
		private Guid m_IDXMLDefinition;

		internal PermissionHistory(Root root, DataObjectBase Parent) : base(root, Parent)
		{
		}

		/// <summary>
		/// A new PropertiesHistory is built and initialized on every read, so two reads return
		/// separate objects.
		/// </summary>
		public PropertiesHistory Properties
		{
			[System.ComponentModel.DescriptionAttribute("return the Properties collection")]
			get
			{
				try
				{
					PropertiesHistory properties = new PropertiesHistory(this.Root());
					properties.Init(Parent(), StampVersion);
					return properties;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		/// <summary>
		/// Name is cast directly, so a DBNull Name throws InvalidCastException. Description and
		/// XMLDefinition map DBNull to null, and a DBNull IDXMLDefinition becomes Guid.Empty.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_Type = AlnoLix.Tools.DWConvertion.ToGuid(dr["Type"]);
			m_Name = (string)dr["Name"];
			if (!(dr["Description"] is DBNull))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			if (!(dr["XMLDefinition"] is DBNull))
			{
				m_XMLDefinition = (string)dr["XMLDefinition"];
			}
			else
			{
				m_XMLDefinition = null;
			}
			if (!(dr["IDXMLDefinition"] is DBNull))
			{
				m_IDXMLDefinition = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDXMLDefinition"]);
			}
			else
			{
				m_IDXMLDefinition = Guid.Empty;
			}
		}

		public string ID
		{
			[System.ComponentModel.DescriptionAttribute("ID of the object")]
			[DispId(120)]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_ID.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		public string Type
		{
			[System.ComponentModel.DescriptionAttribute("Referenced ID of Type for the permission")]
			[DispId(130)]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_Type.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		public string Name
		{
			[DispId(100)]
			[System.ComponentModel.DescriptionAttribute("Unique Name of the permission")]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_Name;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		/// <summary>
		/// Returns null when the row held DBNull for Description, after the lazy load.
		/// </summary>
		public string Description
		{
			[DispId(110)]
			[System.ComponentModel.DescriptionAttribute("Description of a permission definition")]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_Description;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		public string XMLDefinition
		{
			[System.ComponentModel.DescriptionAttribute("XML document containing the language specific display names and the value range")]
			[DispId(140)]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_XMLDefinition;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		/// <summary>
		/// A row without an XML definition reaches callers as the string form of Guid.Empty, not as
		/// null.
		/// </summary>
		public string IDXMLDefinition
		{
			[System.ComponentModel.DescriptionAttribute("Referenced ID of the XML definition")]
			[DispId(150)]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_IDXMLDefinition.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
	}

	/// <summary>
	/// Snapshot of one older authorization setting value: three Guid references plus a nullable
	/// text Value.
	/// </summary>
	[ComVisible(true)]
	[Guid("3bee6b0f-3398-47b4-a66b-fe377ff43b5f")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[System.ComponentModel.DescriptionAttribute("AuthorizationSettingValueHistory containing an old version of AuthorizationSettingValue ")] 
	public class AuthorizationSettingValueHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDSetting;
		private Guid m_IDAuthorizationObject;
		private string m_Value;

		internal AuthorizationSettingValueHistory(Root root, DataObjectBase Parent) : base(root, Parent)
		{
		}

		/// <summary>
		/// DBNull in Value becomes null. The Guid columns go through DWConvertion.ToGuid with no
		/// DBNull test here.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDSetting = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDSetting"]);
			m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			if (!(dr["Value"] is DBNull))
			{
				m_Value = (string)dr["Value"];
			}
			else
			{
				m_Value = null;
			}
		}

		public string ID
		{
			[DispId(100)]
			[System.ComponentModel.DescriptionAttribute("ID of the authorization setting value")]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_ID.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		public string IDSetting
		{
			[System.ComponentModel.DescriptionAttribute("Referenced ID of the parent setting")]
			[DispId(110)]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_IDSetting.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		public string IDAuthorizationObject
		{
			[System.ComponentModel.DescriptionAttribute("Referenced ID of custom or manual authentication object user or group")]
			[DispId(120)]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_IDAuthorizationObject.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		/// <summary>
		/// Returns null for a value stored as DBNull, after the lazy load.
		/// </summary>
		public string Value
		{
			[DispId(130)]
			[System.ComponentModel.DescriptionAttribute("Value of the setting")]
			get
			{
				try
				{
					if (!Loaded)
					{
						GetMembers();
					}
					return m_Value;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
	}

	/// <summary>
	/// Same collection pattern as SsoCustomGroupRoles, for AuthorizationObject members, with
	/// case-insensitive name lookup added. Here Add is internal and sets no parent link.
	/// </summary>
	[ComVisible(true)]
	[Guid("3e67b86f-c377-42a9-aee3-c174e9e356cd")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[System.ComponentModel.DescriptionAttribute("The collection object for data type AuthorizationObject")] 
	public class AuthorizationObjects : DataCollectionBase
	{
		protected internal AuthorizationObjects(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		internal AuthorizationObjectsEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new AuthorizationObjectsEnumerator(m_Collection.Values.GetEnumerator());
		}

		[DispId(50000)]
		[System.ComponentModel.DescriptionAttribute("Returns a AuthorizationObject object by key. the function returns an exception if the key does not exist.")]
		public AuthorizationObject ItemByGuid(string key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				object member = m_Collection[new Guid(key)];
				if (member == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (AuthorizationObject)member;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		internal AuthorizationObject ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				object member = m_Collection[key];
				if (member == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (AuthorizationObject)member;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		[DispId(50001)]
		[System.ComponentModel.DescriptionAttribute("Returns a AuthorizationObject object by numeric index. The function returns null if no AuthorizationObject object with the given index was found.")]
		public AuthorizationObject Item(int Index)
		{
			try
			{
				int position = -1;
				AuthorizationObjectsEnumerator enumerator = GetStrongEnumerator();
				while (enumerator.MoveNext())
				{
					position++;
					AuthorizationObject member = enumerator.Current;
					if (position == Index)
					{
						return member;
					}
				}
				return null;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// A missing match or a null name becomes MemberDoesNotExistOrIsNotAccessibleException,
		/// wrapped in COMTreeException.
		/// </summary>
		[System.ComponentModel.DescriptionAttribute("Returns a AuthorizationObject by name. Returns an exception if no AuthorizationObject object with name memberName was found.")]
		[DispId(50002)]
		public AuthorizationObject ItemByName(string memberName)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				AuthorizationObject member = Name(memberName);
				if (member == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return member;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Returns false for a null name. The hooks still run inside GetStrongEnumerator, but
		/// failures here are not wrapped in COMTreeException.
		/// </summary>
		[DispId(50003)]
		[System.ComponentModel.DescriptionAttribute("Tests if the member with the name is contained in this collection.")]
		public bool ContainsName(string name)
		{
			return Name(name) != null;
		}

		/// <summary>
		/// Compares names after ToUpper in the current culture and prefers an active member. With
		/// matches inactive A then active B, it keeps A, replaces it with B and stops. If no match
		/// is active, it returns the first match.
		/// </summary>
		private AuthorizationObject Name(string membername)
		{
			if (membername == null)
			{
				return null;
			}
			AuthorizationObject found = null;
			AuthorizationObjectsEnumerator enumerator = GetStrongEnumerator();
			while (enumerator.MoveNext())
			{
				AuthorizationObject member = enumerator.Current;
				if (member != null && member.Name != null && member.Name.ToUpper().Equals(membername.ToUpper()))
				{
					if (found == null || member.Active)
					{
						found = member;
					}
					if (found.Active)
					{
						break;
					}
				}
			}
			return found;
		}

		/// <summary>
		/// Same trash logic as SsoCustomGroupRoles.Trashcan: cached entries first, a logged reload
		/// only when the cache is empty, and null for an empty result.
		/// </summary>
		[DispId(50005)]
		[System.ComponentModel.DescriptionAttribute("Returns the deleted AuthorizationObjects which were moved to the trashcan. A checkin empties the trashcan.")]
		public AuthorizationObjects Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				AuthorizationObjects trash = new AuthorizationObjects(null, true);
				trash.m_isTrash = true;
				trash.SetRoot(this.Root);
				foreach (DictionaryEntry entry in m_trashcan)
				{
					AuthorizationObject member = (AuthorizationObject)entry.Value;
					if (member != null)
					{
						trash.m_Collection.Add(member.Identification(), member);
					}
				}
				if (trash.Count == 0)
				{
					try
					{
						trash.Refresh(true);
						foreach (DataObjectBase deleted in trash)
						{
							m_trashcan[deleted.Identification()] = deleted;
						}
					}
					catch (Exception ex)
					{
						AlnoLix.Tools.Log.LOG.WriteError(ex, new string[0]);
					}
				}
				if (trash.Count == 0)
				{
					return null;
				}
				return trash;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		[ComVisible(false)]
		public override string ObjectType()
		{
			return "AuthorizationObject";
		}

		internal override string IdentificationColumn()
		{
			return "ID";
		}

		internal override bool IsSsoMember()
		{
			return false;
		}

		internal override bool MultipleParentType()
		{
			return true;
		}

		internal override bool CheckoutEnabled()
		{
			return true;
		}

		/// <summary>
		/// Same row handling as SsoCustomGroupRoles.CreateMember, including the silently swallowed
		/// status errors.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			AuthorizationObject member = this.Root.Factory.CreateAuthorizationObject(id, this, IsReadOnly);
			if (member != null)
			{
				if (!member.IsValid || !member.IsCheckedout)
				{
					member.Refresh(dr);
				}
			}
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);
				member.PostInitialize();
			}
			catch (Exception)
			{
			}
			return member;
		}

		/// <summary>
		/// Internal, so COM clients cannot reach it despite the DispId. Creation, status and error
		/// wrapping follow SsoCustomGroupRoles.Add, minus the parent link.
		/// </summary>
		[DispId(50010)]
		[System.ComponentModel.DescriptionAttribute("Create a new AuthorizationObject object and add it to the collection")]
		internal AuthorizationObject Add()
		{
			try
			{
				OnAccess();
				AuthorizationObject result = null;
				if (!IsReadOnly)
				{
					Guid id = Guid.NewGuid();
					AuthorizationObject member = this.Root.Factory.CreateAuthorizationObject(id, this, IsReadOnly);
					if (member != null)
					{
						member.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
						member.PostInitialize();
						AddMemberToCollection(member);
						result = member;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				return result;
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		internal class AuthorizationObjectsEnumerator
		{
			private IEnumerator baseEnumerator;

			public AuthorizationObjectsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public AuthorizationObject Current
			{
				get
				{
					return (AuthorizationObject)baseEnumerator.Current;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}

	/// <summary>
	/// Nullable int wrapper for COM. m_Member keeps its last value even while m_Null is true, and
	/// the Value getter returns it regardless of the flag.
	/// </summary>
	[ComVisible(true)]
	[Guid("0C145F40-6B2C-439c-ADA7-E73BB5A8D218")]
	[System.ComponentModel.DescriptionAttribute("It contains an int value plus the possibility to be set to null")] 

	public class IntValue
	{
		private int m_Member;
		private bool m_Null;

		internal static int DefaultValue
		{
			get
			{
				return 0;
			}
		}

		public IntValue(int Value, bool Null)
		{
			m_Member = Value;
			m_Null = Null;
		}

		/// <summary>
		/// Leaves m_Member unchanged; assigning Value later clears the flag again.
		/// </summary>
		[DispId(300000)]
		[System.ComponentModel.DescriptionAttribute("set the value to be null")]
		public void SetNull()
		{
			m_Null = true;
		}

		public bool Null
		{
			[System.ComponentModel.DescriptionAttribute("return true if the value is set to be null")]
			[DispId(300001)]
			get
			{
				return m_Null;
			}
			// Setting Null to false exposes whatever m_Member held, for example a value stored
			// before SetNull.
			set
			{
				m_Null = value;
			}
		}

		public int Value
		{
			[DispId(300002)]
			[System.ComponentModel.DescriptionAttribute("return the value. It is only correct if Null is not set to true.")]
			get
			{
				return m_Member;
			}
			// Assigning any value, including 0, also marks the wrapper as non-null.
			set
			{
				m_Member = value;
				m_Null = false;
			}
		}

		/// <summary>
		/// Requires the exact same runtime type and the same Null flag. Two null wrappers are equal
		/// whatever they store, so IntValue(5, true) equals IntValue(7, true), while IntValue(5,
		/// false) equals only another non-null 5.
		/// </summary>
		[DispId(300003)]
		[System.ComponentModel.DescriptionAttribute("The Equals method determines whether the specified object is of same type and has the same content.")]
		public override bool Equals(object obj)
		{
			if (obj != null && obj.GetType() == GetType() && Null == ((IntValue)obj).Null)
			{
				if (Null)
				{
					return true;
				}
				return Value == ((IntValue)obj).Value;
			}
			return false;
		}

		[DispId(300004)]
		[System.ComponentModel.DescriptionAttribute("The GetHashCode method serves as a hash function for this object type.")]
		public override int GetHashCode()
		{
			// Every null wrapper hashes to 0, consistent with Equals treating all null wrappers as
			// equal regardless of m_Member.
			return m_Null ? 0 : m_Member.GetHashCode();
		}
	}
};
