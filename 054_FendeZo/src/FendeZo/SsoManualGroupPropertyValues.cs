/*
 * Wraps database rows as COM-visible objects. It defines a collection of
 * SsoManualGroupPropertyValue members keyed by Guid, several history classes that each hold one
 * stored version of a record, and a RepositoryRolePermission history collection keyed by stamp
 * version. Live collection reads first run CheckTimeStamp and OnAccess and then look in the
 * internal dictionary. Members come from a DataRow in CreateMember, or are made fresh through the
 * root factory in Add. History classes fill their fields from a row in RefreshMember, and their
 * getters call GetMembers first whenever Loaded is false. Most public members wrap failures in
 * COMTreeException, so COM clients see a single exception type.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using System.Reflection;
using System.ComponentModel;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

namespace FendeZo
{

	/// <summary>
	///  The collection object for data type SsoManualGroupPropertyValue
	/// </summary>
	[ComVisible(true), Guid("2575ca47-c812-4dd4-a543-e73f47e8db55"),ClassInterface(ClassInterfaceType.AutoDual),Description("The collection object for data type SsoManualGroupPropertyValue")]
	public class SsoManualGroupPropertyValues : DataCollectionBase
	{
		protected internal SsoManualGroupPropertyValues(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly)
		{
		}

		/// <summary>
		/// Checks the timestamp and signals access before handing out an enumerator, then wraps the
		/// dictionary's values so callers get typed members without casting; Item depends on this
		/// to walk the collection.
		/// </summary>
		internal SsoManualGroupPropertyValuesEnumerator GetStrongEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoManualGroupPropertyValuesEnumerator(this.m_Collection.Values.GetEnumerator());
		}

		/// <summary>
		/// A typed wrapper that keeps no state beyond the wrapped enumerator, so MoveNext, Current
		/// and Reset behave exactly as that enumerator does.
		/// </summary>
		internal class SsoManualGroupPropertyValuesEnumerator
		{
			// A copy of the collection's enumerator
			System.Collections.IEnumerator baseEnumerator;

			// Initialize by storing the collection enumerator
			public SsoManualGroupPropertyValuesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public SsoManualGroupPropertyValue Current
			{
				get
				{
					// Each value is cast to SsoManualGroupPropertyValue, so a value of any other
					// type raises InvalidCastException here.
					object o = this.baseEnumerator.Current;
					return (SsoManualGroupPropertyValue)o;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}

        [DispId(50000), 
        Description("Returns a SsoManualGroupPropertyValue object by key. the function returns an exception if the key does not exist.")]
		public SsoManualGroupPropertyValue ItemByGuid(string key)
		{
			try
			{
				// new Guid(key) below throws FormatException for a malformed string; the catch
				// rewraps that, like the missing-member exception, as COMTreeException.
				CheckTimeStamp();
				OnAccess();
				object o = m_Collection[new Guid(key)];
				// A null from the indexer becomes MemberDoesNotExistOrIsNotAccessibleException
				// carrying the object type and the key, so callers never receive null from this
				// method.
				if (o == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				else
				{
					return (SsoManualGroupPropertyValue)o;
				}
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Internal overload for callers that already hold a Guid: it skips string parsing but
		/// keeps the same checks and wrapping.
		/// </summary>
		internal SsoManualGroupPropertyValue ItemByGuid(Guid key)
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				object o = m_Collection[key];
				if (o == null)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				else
				{
					return (SsoManualGroupPropertyValue)o;
				}
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}
			
		[DispId(50001), 
		Description("Returns a SsoManualGroupPropertyValue object by numeric index. The function returns null if no SsoManualGroupPropertyValue object with the given index was found.")]
		public SsoManualGroupPropertyValue Item(int Index)
		{
			try
			{
				// Walks the members in enumeration order and counts from zero, so Index 0 is the
				// first member. A negative index, or one at or beyond the count, finds no match
				// and returns null. For example, with three members Index 2 returns the third and
				// Index 3 returns null. Each call scans linearly.
				SsoManualGroupPropertyValue obj = null;
				SsoManualGroupPropertyValues.SsoManualGroupPropertyValuesEnumerator enumerator = GetStrongEnumerator();
				int objcount = -1;
				while (enumerator.MoveNext())
				{
					objcount++;
					obj = enumerator.Current;
					if (objcount == Index) return obj;
				}
				return null;
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		[DispId(50005), 
		Description("Returns the deleted SsoManualGroupPropertyValues which were moved to the trashcan. A checkin empties the trashcan.")]
		public SsoManualGroupPropertyValues Trashcan()
		{
			try
			{
				CheckTimeStamp();
				OnAccess();
				// The result is a new read-only collection flagged as trash and attached to the
				// same Root. It is filled first from the in-memory m_trashcan entries, keyed by
				// each member's identification, and null entries are skipped.
				SsoManualGroupPropertyValues cldObj = new SsoManualGroupPropertyValues(null, true);
				cldObj.m_isTrash = true;
				cldObj.SetRoot(Root);
				foreach (System.Collections.DictionaryEntry dEntry in m_trashcan)
				{
					SsoManualGroupPropertyValue mbr = (SsoManualGroupPropertyValue)dEntry.Value;
					if (mbr != null)
					{
						cldObj.m_Collection.Add(mbr.Identification(), mbr);
					}
				}
				// Only when memory holds nothing does it ask the store through Refresh(true).
				// Every member loaded that way is cached in m_trashcan, so the next call finds it
				// without refreshing again.
				if (cldObj.Count == 0)
				{
					try
					{
						cldObj.Refresh(true);

						foreach (DataObjectBase dob in cldObj)
						{
							m_trashcan[dob.Identification()] = dob;
						}
					}
					catch (Exception ex)
					{
						// A failed refresh is logged and not rethrown, so the caller gets the
						// empty-result path below instead of an exception.
						LOG.WriteError(ex);
					}
				}
				// An empty trashcan is returned as null rather than as an empty collection, so
				// callers must check for null.
				if (cldObj.Count == 0)
				{
					return null;
				}
				else
				{
					return cldObj;
				}
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		[ComVisible(false)]
		public override string ObjectType()
		{
			// This string, not the class name, is what the exceptions thrown by this collection
			// receive as the object type.
			return "SsoPropertyValue";
		}

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
		    // The member Guid is read as text from the column named by IdentificationColumn and
		    // then parsed; a value that is not a Guid string throws here.
		    Guid objectid = new System.Guid(dr[this.IdentificationColumn()].ToString());
		    // The factory receives this collection as parent, together with the collection's
		    // read-only flag.
		    SsoManualGroupPropertyValue mbr = this.Root.Factory.CreateSsoManualGroupPropertyValue(objectid, this, this.IsReadOnly);
		    if (mbr != null)
		    {
		        // Row data is applied only when the member is not yet valid or is not checked out,
		        // so a valid, checked-out member is not overwritten from the row.
		        if (!mbr.IsValid || !mbr.IsCheckedout)
		        {
		            mbr.Refresh(dr);  
		        }
		    }
		    try
		    {
		        // StampStatus is converted to an integer and cast to EObjectStatus. If that
		        // conversion throws, the empty catch skips both InitStatus and PostInitialize, and
		        // the member is returned as it stands.
		        EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
		        mbr.InitStatus(status, false);
		        mbr.PostInitialize();
		    }
		    catch (Exception)
		    {
		    }
		    return mbr;
        }

        [DispId(50010), 
        Description("Create a new SsoManualGroupPropertyValue object and add it to the collection")]
		public SsoManualGroupPropertyValue Add()
		{
			try
			{
				// On a writable collection this creates a member with a new Guid, marks it New,
				// links it to the parent, finishes initialization and adds it. On a read-only
				// collection it throws CollectionIsReadOnlyException, which the catch wraps.
				OnAccess();
				SsoManualGroupPropertyValue o = null;
				if (!IsReadOnly)
				{
					System.Guid objectId;
					objectId = System.Guid.NewGuid();
					o = this.Root.Factory.CreateSsoManualGroupPropertyValue(objectId, this, this.IsReadOnly);
					if (o != null)
					{
						// InitStatus runs before PostInitialize, the same order CreateMember uses
						// for loaded rows, and both run before the member joins the collection.
						o.InitStatus(EObjectStatus.New, true);
						// The link reads m_Parent.Identification(), so m_Parent must be set here;
						// with a null parent a NullReferenceException is raised, and the catch
						// wraps it as COMTreeException.
						o.IDCombAuthObj = m_Parent.Identification();
						o.PostInitialize();
						AddMemberToCollection(o);
						return o;
					}
				}
				else
				{
					throw new CollectionIsReadOnlyException(ObjectType());
				}
				// Reached only when the factory returned null; in that case nothing is added and
				// null is returned.
				return o;
			}
			catch(Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		/// <summary>
		/// Hides the base Parent behind a typed view; the cast throws InvalidCastException when the
		/// parent is not an SsoManualGroup.
		/// </summary>
		internal new SsoManualGroup Parent
		{
			get
			{
				return (SsoManualGroup) m_Parent;
			}
		}

		/// <summary>
		/// Names the DataRow column that CreateMember parses as the member Guid.
		/// </summary>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// This override and the two after it report fixed capabilities to the base class: an SSO
		/// member, more than one possible parent type, and checkout enabled.
		/// </summary>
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

    }

	/// <summary>
	///  SsoGlobalPropertyValueHistory containing an old version of SsoGlobalPropertyValue 
	/// </summary>
	[ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual), Description("SsoGlobalPropertyValueHistory containing an old version of SsoGlobalPropertyValue "), Guid("08f4058c-3b45-4926-95f2-bbfd57bfdd79")]
	public class SsoGlobalPropertyValueHistory :HistoryBase
	{

		/// <summary>
		/// Fields in this history class are set only by RefreshMember; every getter calls
		/// GetMembers first when Loaded is false, so reading any property can trigger a load.
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// ID of the object
		/// </summary>
		[Description("ID of the object"), DispId(100)]
		public string ID
		{
			get
			{
			    try
			    {
			        // Guid fields are handed to COM clients as strings via ToString.
			        if (!Loaded) GetMembers();
			        return m_ID.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private Guid m_IDSsoPropertyDefinition;
		/// <summary>
		/// Referenced ID of the user property definition
		/// </summary>
		[Description("Referenced ID of the user property definition"), DispId(110)]
		public string IDSsoPropertyDefinition
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_IDSsoPropertyDefinition.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private string m_StringValue;
		/// <summary>
		/// String value if property definition is set to string data type, can be null
		/// </summary>
		[DispId(120), Description("String value if property definition is set to string data type, can be null")]
		public string StringValue
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_StringValue;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private string m_XmlValue;
		/// <summary>
		/// Xml if property definition is set to be of xml data type, can be null
		/// </summary>
		[Description("Xml if property definition is set to be of xml data type, can be null"), DispId(130)]
		public string XmlValue
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_XmlValue;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private byte[] m_BinaryValue;
		/// <summary>
		/// Binary value, if property definition set to data type binary, can be null
		/// </summary>
		[DispId(140), Description("Binary value, if property definition set to data type binary, can be null")]
		public byte[] BinaryValue
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_BinaryValue;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}


		/// <summary>
		/// Receives the root and the live object it records a version of; the fields keep their
		/// default values until RefreshMember runs.
		/// </summary>
		internal SsoGlobalPropertyValueHistory(Root root, DataObjectBase Parent) : base(root, Parent) {}

		internal override void RefreshMember(DataRow dr)
		{
			// Both Guid columns go through DWConvertion.ToGuid. Each of the three value columns
			// maps DBNull to null and is otherwise cast directly, so a column holding an
			// unexpected type throws InvalidCastException.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDSsoPropertyDefinition = DWConvertion.ToGuid(dr["IDSsoPropertyDefinition"]);
			if (! (dr["StringValue"] is System.DBNull))
			{
				m_StringValue = (string)dr["StringValue"];
			}
			else
			{
				m_StringValue = null;
			}
			if (! (dr["XmlValue"] is System.DBNull))
			{
				m_XmlValue = (string)dr["XmlValue"];
			}
			else
			{
				m_XmlValue = null;
			}
			if (! (dr["BinaryValue"] is System.DBNull))
			{
				m_BinaryValue = (byte[])dr["BinaryValue"];
			}
			else
			{
				m_BinaryValue = null;
			}
		}

	}

	/// <summary>
	///  SsoCustomUserManualGroupHistory containing an old version of SsoCustomUserManualGroup 
	/// </summary>
	[ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual), Description("SsoCustomUserManualGroupHistory containing an old version of SsoCustomUserManualGroup "), Guid("c8f319f0-5ce8-4ad1-a513-cfb366a6b5ee")]
	public class SsoCustomUserManualGroupHistory :HistoryBase
	{

		/// <summary>
		/// Follows the same lazy-load pattern: RefreshMember fills the fields, and each getter
		/// loads first when needed.
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// ID of the object
		/// </summary>
		[Description("ID of the object"), DispId(100)]
		public string ID
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_ID.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private Guid m_IDCustomUser;
		/// <summary>
		/// Referenced ID of the windows user
		/// </summary>
		[DispId(110), Description("Referenced ID of the windows user")]
		public string IDCustomUser
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_IDCustomUser.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private Guid m_IDManualGroup;
		/// <summary>
		/// Referenced ID of the manual group
		/// </summary>
		[Description("Referenced ID of the manual group"), DispId(120)]
		public string IDManualGroup
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_IDManualGroup.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}


		internal SsoCustomUserManualGroupHistory(Root root, DataObjectBase Parent) : base(root, Parent) {}

		internal override void RefreshMember(DataRow dr)
		{
			// All three columns are Guids converted with DWConvertion.ToGuid; this record has no
			// nullable columns.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDCustomUser = DWConvertion.ToGuid(dr["IDCustomUser"]);
			m_IDManualGroup = DWConvertion.ToGuid(dr["IDManualGroup"]);
		}

	}

	/// <summary>
	///  RepositoryRolePermissionHistory containing an old version of RepositoryRolePermission 
	/// </summary>
	[ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual), Description("RepositoryRolePermissionHistory containing an old version of RepositoryRolePermission "), Guid("1d0111b9-6c5c-40e7-bb18-137d7ce0cd0d")]
	public class RepositoryRolePermissionHistory :HistoryBase
	{

		/// <summary>
		/// Follows the same lazy-load pattern: RefreshMember fills the three Guid fields, and each
		/// getter loads first when needed.
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// ID of object
		/// </summary>
		[Description("ID of object"), DispId(100)]
		public string ID
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_ID.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private Guid m_IDRepositoryRole;
		/// <summary>
		/// Referenced ID of repository role
		/// </summary>
		[Description("Referenced ID of repository role"), DispId(110)]
		public string IDRepositoryRole
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_IDRepositoryRole.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private Guid m_IDPermission;
		/// <summary>
		/// Referenced ID of permission
		/// </summary>
		[Description("Referenced ID of permission"), DispId(120)]
		public string IDPermission
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_IDPermission.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}


		internal RepositoryRolePermissionHistory(Root root, DataObjectBase Parent) : base(root, Parent) {}

		internal override void RefreshMember(DataRow dr)
		{
			// All three columns are Guids converted with DWConvertion.ToGuid.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRepositoryRole = DWConvertion.ToGuid(dr["IDRepositoryRole"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
		}

	}

	/// <summary>
	///  The history collection object for data type RepositoryRolePermission
	/// </summary>
	[ComVisible(true), Guid("606e2fdf-205d-40d3-aa33-b22faa34992e"),ClassInterface(ClassInterfaceType.AutoDual),Description("The history collection object for data type RepositoryRolePermission")]
	public class RepositoryRolePermissionHistories : System.Collections.DictionaryBase
	{
		// ' Fields
		private IDictionary m_diction;
		private Root m_Root;
		/// <summary>
		/// Set by Init and read by GetMembers and CreateMember, so Init must supply a non-null
		/// parent before members are loaded.
		/// </summary>
		private DataObjectBase m_Parent;
		
		/// <summary>
		/// m_diction is set to this object, so its Add and Contains calls work on the
		/// DictionaryBase's own storage; m_Parent stays null until Init supplies one.
		/// </summary>
		internal RepositoryRolePermissionHistories(Root root)
		{
			m_diction = this;
			m_Root = root;
		}

		public class RepositoryRolePermissionHistoriesEnumerator
		{
			// A copy of the collection's enumerator
			System.Collections.IEnumerator baseEnumerator;

			// Initialize by storing the collection enumerator
			public RepositoryRolePermissionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public RepositoryRolePermissionHistory Current
			{
				get
				{
					object o = this.baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items, so Current unwraps Value;
					// the key is the stamp version.
					return (RepositoryRolePermissionHistory)((DictionaryEntry)o).Value;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}

		[DispId(50000),
		Description("Tests if the member with the long/Key key is contained in this collection.")]
		public bool Contains(long key)
		{
			// The long is range-checked before being narrowed to int, so the cast cannot wrap: 5
			// looks up key 5, while 2^32 + 5 returns false instead of matching 5.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		[DispId(50001),
		Description("This method is empty and does nothing. It prevents from being executed." )]
		public void Clear()
		{
		}

		[DispId(50002),
		Description("Init the collection with the object related to the parent only")]
		public void Init(DataObjectBase Parent)
		{
			// A null Parent keeps any parent set earlier. Loading happens only while the
			// collection is empty, so a second Init on a filled collection does not reload, even
			// when given a different parent.
			try
			{
				if (Parent != null)
				{
					m_Parent = Parent;
				}
				this.InitializeCollection();
				
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
		}

		protected virtual bool InitializeCollection()
		{
			// Returns true only when this call loaded members; an already filled collection is
			// left as it is.
			if (this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			else
			{
				return false;
			}
		}

		private void GetMembers()
		{
			try
			{
				// History IDs are selected by the parent's object type and by its identification
				// written as an upper-case string.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				foreach (DataRow mrow in dt.Rows)
				{
					// Each returned row becomes one history object carrying that row's stamp data.
					RepositoryRolePermissionHistory mbr = CreateMember(mrow);
					if (mbr != null)
					{
						this.AddMemberToCollection(mbr);
					}
				}
			}
			catch (Exception ex)
			{
				// Rethrows to the caller; Init then wraps the exception in COMTreeException.
				throw ex;
			}
		}
		internal void AddMemberToCollection(RepositoryRolePermissionHistory Obj)
		{
			// Keyed by StampVersion, so two rows with the same version make Add throw
			// ArgumentException, because DictionaryBase rejects duplicate keys.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		[DispId(50010),
		Description("Returns a RepositoryRolePermissionHistory by index. Returns null if no RepositoryRolePermissionHistory with the given index was found.")]
		public RepositoryRolePermissionHistory Item(int index)
		{
			// Index counts from zero in the dictionary's enumeration order. For the
			// hashtable-backed DictionaryBase, that order is not guaranteed to follow version or
			// insertion order.
			RepositoryRolePermissionHistory obj = null;
			RepositoryRolePermissionHistories.RepositoryRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
			int objcount = -1;
			while (enumerator.MoveNext())
			{
				objcount++;
				obj = enumerator.Current;
				if (objcount == (index)) 
					return obj;
			}
			return null;
		}

		private RepositoryRolePermissionHistories.RepositoryRolePermissionHistoriesEnumerator GetEnumerator()
		{
			// Wraps the base DictionaryBase enumerator, whose items are DictionaryEntry pairs.
			return new RepositoryRolePermissionHistories.RepositoryRolePermissionHistoriesEnumerator(base.GetEnumerator());
		}

		[DispId(50011),
		Description("Returns a RepositoryRolePermissionHistory by time stamp.Returns null if no RepositoryRolePermissionHistory with the correct timestamp was found.")]
		public RepositoryRolePermissionHistory ItemByTime(DateTime Index)
		{
			return this.TimeStamp(Index);
		}

		private RepositoryRolePermissionHistory TimeStamp(DateTime TimeStamp)
		{
			RepositoryRolePermissionHistory fItem = null;
			RepositoryRolePermissionHistories.RepositoryRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				fItem = enumerator.Current;
				if (fItem != null)
				{
					// Matches only on exact DateTime equality of StampTime, so a time that differs
					// by a single tick returns null.
					if (fItem.StampTime.Equals(TimeStamp))
					{
						return fItem;
					}
				}
			}
			return null;
		}

		[DispId(50012),
		Description("Returns a RepositoryRolePermissionHistory by version. Returns null if no RepositoryRolePermissionHistory with the given version was found.")]
		public RepositoryRolePermissionHistory GetHistoryByVersion(int Version)
		{
			RepositoryRolePermissionHistory fItem = null;
			RepositoryRolePermissionHistories.RepositoryRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				fItem = enumerator.Current;
				// Linear scan that returns the first entry whose StampVersion equals Version.
				if (fItem.StampVersion == Version)
				{
					return fItem;
				}
			}
			return null;
		}

		protected internal RepositoryRolePermissionHistory CreateMember(DataRow dr)
		{
			// Only RefreshStamp is applied to the row and RefreshMember is not called; the field
			// values are left to the getters, which call GetMembers when Loaded is false.
			RepositoryRolePermissionHistory mbr = new RepositoryRolePermissionHistory(m_Root, m_Parent);
			if (mbr != null)
			{
				mbr.RefreshStamp(dr);
			}
			return mbr;
		}

	}

	/// <summary>
	///  ProjectHistory containing an old version of Project 
	/// </summary>
	[ComVisible(true), ClassInterface(ClassInterfaceType.AutoDual), Description("ProjectHistory containing an old version of Project "), Guid("29edec16-aadd-4219-a7af-e5c73fcac2a0")]
	public class ProjectHistory :HistoryBase
	{

		/// <summary>
		/// Builds a new PropertiesHistory on every read and initializes it with this history's
		/// parent and StampVersion; the result is not cached between reads.
		/// </summary>
		public PropertiesHistory Properties
		{
			[Description("return the Properties collection")]
			get
			{
				try
				{
					PropertiesHistory Properties;
					Properties = new PropertiesHistory(this.Root());
					Properties.Init(this.Parent(), this.StampVersion);
					return Properties;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		/// <summary>
		/// The scalar fields below follow the lazy-load pattern, filled by RefreshMember and loaded
		/// on first read.
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// ID of the project
		/// </summary>
		[DispId(120), Description("ID of the project")]
		public string ID
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_ID.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private string m_Name;
		/// <summary>
		/// unique name of the project within the object store
		/// </summary>
		[DispId(100), Description("unique name of the project within the object store")]
		public string Name
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_Name;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private string m_Description;
		/// <summary>
		/// Description of the project
		/// </summary>
		[Description("Description of the project"), DispId(110)]
		public string Description
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_Description;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private Int32 m_UpgradeVersion;
		/// <summary>
		/// Version of the reporting in case of upgrading
		/// </summary>
		[DispId(130), Description("Version of the reporting in case of upgrading")]
		public int UpgradeVersion
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_UpgradeVersion;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}


		internal ProjectHistory(Root root, DataObjectBase Parent) : base(root, Parent) {}

		internal override void RefreshMember(DataRow dr)
		{
			// Name is cast directly and so cannot be DBNull, while Description maps DBNull to
			// null. UpgradeVersion goes through Convert.ToInt32, which throws on DBNull.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = (string)dr["Name"];
			if (!(dr["Description"] is System.DBNull))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			m_UpgradeVersion = Convert.ToInt32(dr["UpgradeVersion"]);
		}

	}
	
	[Guid("8db8480a-7a99-4d35-a045-fcca6fc88e37")]
	[ComVisible(true)]
	[Description("AuthorizationObjectHistory containing an old version of AuthorizationObject ")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class AuthorizationObjectHistory :HistoryBase
	{

		/// <summary>
		/// Every field here is filled by RefreshMember and loaded on first read when Loaded is
		/// false.
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// ID of the object
		/// </summary>
		[Description("ID of the object"), DispId(100)]
		public string ID
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_ID.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private Guid m_IDAuthorizationObjectType;
		/// <summary>
		/// Referenced type of the authorization object type
		/// </summary>
		[Description("Referenced type of the authorization object type"), DispId(110)]
		public string IDAuthorizationObjectType
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_IDAuthorizationObjectType.ToString();
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private string m_Name;
		/// <summary>
		/// Unique name of the authentication object
		/// </summary>
		[DispId(120), Description("Unique name of the authentication object")]
		public string Name
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_Name;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private string m_Description;
		/// <summary>
		/// Description of authentication object
		/// </summary>
		[Description("Description of authentication object"), DispId(130)]
		public string Description
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_Description;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private string m_Identity;
		/// <summary>
		/// Unique identifier of the authorization object
		/// </summary>
		[Description("Unique identifier of the authorization object"), DispId(140)]
		public string Identity
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_Identity;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private bool m_Active;
		/// <summary>
		/// Defines wether the entry is to be used or not.
		/// </summary>
		[DispId(150), Description("Defines wether the entry is to be used or not.")]
		public bool Active
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_Active;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}

		private bool m_AddedByLogon;
		/// <summary>
		/// Set to 1 if the logon process adds the record
		/// </summary>
		[DispId(160), Description("Set to 1 if the logon process adds the record")]
		public bool AddedByLogon
		{
			get
			{
			    try
			    {
			        if (!Loaded) GetMembers();
			        return m_AddedByLogon;
			    }
			    catch (Exception ex)
			    {
			        throw new COMTreeException(ex);
			    }
			}
		}


		internal AuthorizationObjectHistory(Root root, DataObjectBase Parent) : base(root, Parent) {}

		internal override void RefreshMember(DataRow dr)
		{
			// Name and Identity are cast directly, so they cannot be DBNull, and only Description
			// accepts DBNull. Active and AddedByLogon are converted through
			// DWConvertion.ToBoolean.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDAuthorizationObjectType = DWConvertion.ToGuid(dr["IDAuthorizationObjectType"]);
			m_Name = (string)dr["Name"];
			if (!(dr["Description"] is System.DBNull))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			m_Identity = (string)dr["Identity"];
			m_Active = DWConvertion.ToBoolean(dr["Active"]);
			m_AddedByLogon = DWConvertion.ToBoolean(dr["AddedByLogon"]);
		}

	}

}
