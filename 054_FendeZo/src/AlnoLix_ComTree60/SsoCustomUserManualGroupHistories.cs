/*
 * Builds history collections and history snapshots for versioned objects and exposes them to COM
 * clients. A collection (SsoCustomUserManualGroupHistories, PermissionHistories) is created with
 * the Root. Init then binds it to a parent object and, only while it is empty, asks
 * Root.Data.SelectHistoryIDs for the parent's history rows. Each row becomes a history object that
 * is handed the row through RefreshStamp and stored under its StampVersion. Lookups by position,
 * time stamp or version walk the entries with a small typed enumerator that unwraps each
 * DictionaryEntry. The snapshot classes fill their fields from a row in RefreshMember, and their
 * getters call GetMembers when Loaded is false, wrapping failures in COMTreeException.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using AlnoLix_ComTree60;
using System.Runtime.InteropServices;
using System.ComponentModel;
using AlnoLix.Tools;
using System.Data;
using System.Collections;


namespace AlnoLix_ComTree60
{
	#region Comments
	// For objectdatatype SsoCustomUserManualGroup
	#endregion 

	#region Class SsoCustomUserManualGroupHistories

	/// <summary>
	/// The history collection object for data type SsoCustomUserManualGroup
	/// </summary>
	[ComVisible(true)]
	[Description("The history collection object for data type SsoCustomUserManualGroup")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("1618a085-b291-4410-b9f4-72968c9b34c9")]
	public class SsoCustomUserManualGroupHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// Refers to this same instance, so members are added and found through the IDictionary
		/// interface of DictionaryBase. It is set once, in the constructor.
		/// </summary>
		private IDictionary m_diction;
		/// <summary>
		/// Gives GetMembers its data layer and is passed to every history object the collection
		/// creates.
		/// </summary>
		private Root m_Root;
		/// <summary>
		/// The object whose history is listed. It stays null until Init gets a non-null parent;
		/// GetMembers run while it is null throws a NullReferenceException, which Init wraps in
		/// COMTreeException.
		/// </summary>
		private DataObjectBase m_Parent;
		
		/// <summary>
		/// The collection starts empty and unbound. Lookups return null until Init has loaded
		/// members.
		/// </summary>
		internal SsoCustomUserManualGroupHistories(Root root)
		{
			m_diction = this;
			m_Root = root;
		}

		/// <summary> 
		/// Tests if the member with the long/Key key is contained in this collection. 
		/// </summary> 
		[DispId(50000)]
		[Description("Tests if the member with the long/Key key is contained in this collection.")]
		public bool Contains(long key)
		{
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// This method is empty and does nothing. It prevents from being executed.
		/// </summary>
		[Description("This method is empty and does nothing. It prevents from being executed.")]
		[DispId(50001)]
		public new void Clear()
		{
			
		}

		/// <summary>
		/// Init the collection with the object related to the parent only
		/// </summary>
		/// <param name="Parent"></param>
		[DispId(50002)]
		[Description("Init the collection with the object related to the parent only")]
		public void Init(DataObjectBase Parent)
		{
			// Every exception raised while loading, including a duplicate key, leaves this method
			// wrapped in COMTreeException.
			try
			{
				// A null Parent keeps any parent set by an earlier call instead of clearing it.
				if(Parent != null)
					m_Parent = Parent;
				// Loading runs only when the collection is empty. A second Init with another
				// parent on a filled collection therefore keeps the old members.
				InitializeCollection();
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
			return;
		}
		
		protected virtual bool InitializeCollection()
		{
			// Returns true when a load was run and false when members were already present. If the
			// data layer returns no rows, Count stays 0, so the next Init queries again.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}


		
		
		private void GetMembers()
		{
			try
			{
				// Queries history rows by the parent's object type and the upper-cased text of its
				// identification. Each returned row becomes one history member.
				System.Data.DataTable myTable = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				SsoCustomUserManualGroupHistory myObject;
				foreach (DataRow dr in myTable.Rows)
				{
					myObject = CreateMember(dr);
					if (myObject != null)
					{
						AddMemberToCollection(myObject); //add a new object
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return;
		}
		internal void AddMemberToCollection(SsoCustomUserManualGroupHistory Obj)
		{
			// StampVersion is the dictionary key. Two rows with the same version make
			// IDictionary.Add throw ArgumentException, which stops the load partway; members added
			// before the duplicate stay in the collection.
			m_diction.Add(Obj.StampVersion ,Obj);
		}


		/// <summary> 
		/// Returns a SsoCustomUserManualGroupHistory by index. Returns null if no SsoCustomUserManualGroupHistory
		/// with the given index was found.
		/// </summary> 
		[Description("Returns a SsoCustomUserManualGroupHistory by index. Returns null if no SsoCustomUserManualGroupHistory with the given index was found.")]
		[DispId(50010)]
		public SsoCustomUserManualGroupHistory Item(int index)
		{
			// Counts from 0 in the order the underlying Hashtable enumerates, which need not
			// follow version or insertion order. With three members, index 2 gives the third entry
			// met, and index 3 or -1 gives null. Each call walks the entries from the start.
			int i = -1;
			SsoCustomUserManualGroupHistory myObject=null;

			SsoCustomUserManualGroupHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				i++;
				myObject = enumerator.Current;
				if (i == index)
					return myObject;
			}   					
			return null;
		}

		//Custom Enumerator
		private SsoCustomUserManualGroupHistoriesEnumerator GetEnumerator() 
		{
			// Wraps the base dictionary enumerator so that Current yields the typed history object
			// rather than a DictionaryEntry. The collection must not be changed while this
			// enumerator is in use.
			return new SsoCustomUserManualGroupHistoriesEnumerator(base.GetEnumerator());
		}
		/// <summary> 
		/// Returns a SsoCustomUserManualGroupHistory by time stamp.Returns null if no SsoCustomUserManualGroupHistory
		/// with the correct timestamp was found.
		/// </summary> 
		[DispId(50011)]
		[Description("Returns a SsoCustomUserManualGroupHistory by time stamp.Returns null if no SsoCustomUserManualGroupHistory with the correct timestamp was found.")]
		public SsoCustomUserManualGroupHistory ItemByTime(System.DateTime Index)
		{
			// Returns the first entry, in enumeration order, whose StampTime equals Index.
			return TimeStamp(Index);
		}
		private SsoCustomUserManualGroupHistory TimeStamp(System.DateTime TimeStamp)
		{
			SsoCustomUserManualGroupHistory myObject=null;

			SsoCustomUserManualGroupHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				myObject = enumerator.Current;
				// Equals is applied with no tolerance window, so only an exactly equal stamp time
				// matches.
				if (myObject != null)
					if (myObject.StampTime.Equals(TimeStamp))
						return myObject;
			}   					
			return null;
		}
		/// <summary> 
		/// Returns a SsoCustomUserManualGroupHistory by version. Returns null if no SsoCustomUserManualGroupHistory
		/// with the given version was found.
		/// </summary> 
		[DispId(50012)]
		[Description("Returns a SsoCustomUserManualGroupHistory by version. Returns null if no SsoCustomUserManualGroupHistory with the given version was found.")]
		public SsoCustomUserManualGroupHistory GetHistoryByVersion(int Version)
		{
			SsoCustomUserManualGroupHistory myObject=null;

			SsoCustomUserManualGroupHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				myObject = enumerator.Current;
				// This is a linear scan that returns the first entry with that version, or null
				// when no entry has it.
				if (myObject.StampVersion == Version)
					return myObject;
			}   					
			return null;
		}
		protected internal SsoCustomUserManualGroupHistory CreateMember(DataRow dr)
		{
			// The new history object shares the collection's Root and parent. It receives the row
			// through RefreshStamp before it is returned and then keyed by StampVersion in
			// AddMemberToCollection.
			SsoCustomUserManualGroupHistory  myObject = new SsoCustomUserManualGroupHistory (m_Root, m_Parent);
			if(myObject != null)
				myObject.RefreshStamp(dr);
			return myObject;
		}
/// <summary>
/// A typed wrapper over the base dictionary enumerator. It forwards MoveNext and Reset unchanged
/// and only adds the cast in Current.
/// </summary>
public class SsoCustomUserManualGroupHistoriesEnumerator
{
IEnumerator baseEnumerator;

public SsoCustomUserManualGroupHistoriesEnumerator(IEnumerator baseEnum)
{
this.baseEnumerator = baseEnum;
}

public bool MoveNext()
{
return baseEnumerator.MoveNext();
}

public SsoCustomUserManualGroupHistory Current
{
get
{
Object o = baseEnumerator.Current;
// Each entry is a DictionaryEntry whose Value is the history object. Reading Current before
// MoveNext, or after MoveNext has returned false, throws from the base enumerator.
return ((SsoCustomUserManualGroupHistory)((System.Collections.DictionaryEntry)o).Value);
}
}

public void Reset()
{
this.baseEnumerator.Reset();
}
}
}
	#endregion

	#region Comments
	// ProjectRolePermissionHistory containing one ProjectRolePermission snapshot.
	#endregion 

	#region Class ProjectRolePermissionHistory

	/// <summary>
	/// ProjectRolePermissionHistory containing an old version of ProjectRolePermission 
	/// </summary> 
	[ComVisible(true)]
	[Description("ProjectRolePermissionHistory containing an old version of ProjectRolePermission ")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("a54edae5-d014-43fd-8f9e-ac42d6c35fe7")]
	public class ProjectRolePermissionHistory : HistoryBase
	{
		// Private data members
		private Guid m_ID;
		/// <summary>
		/// Only RefreshMember sets these fields; until it runs they keep the default Guid value.
		/// </summary>
		private Guid m_IDRole;
		private Guid m_IDPermission;

		
		/// <summary>
		/// Both arguments go straight to HistoryBase, and no field is filled here.
		/// </summary>
		internal ProjectRolePermissionHistory(Root root, DataObjectBase Parent):base(root, Parent)
		{
		}
		
		
		
		/// <summary>
		/// Reads the three ID columns through DWConvertion.ToGuid. A column missing from the row
		/// makes the DataRow indexer throw ArgumentException.
		/// </summary>
		internal override void RefreshMember(DataRow dr)   
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			m_IDPermission = DWConvertion.ToGuid(dr["IDPermission"]);
		}
		
		

		/// <summary>
		/// The DispId values set the dispatch ids that COM clients use for these properties.
		/// Changing one changes the id by which the property is reached.
		/// </summary>
		[Description("ID of the object")]
		[DispId(100)]
		public string ID
		{
			get
			{
				try
				{
					// Calls GetMembers before reading when Loaded is false. Any exception from
					// that call or from the read is wrapped in COMTreeException.
					if (Loaded == false)
						GetMembers();
					// Guid.ToString gives the lowercase hyphenated form, not the upper-case text
					// used when history rows are selected.
					return m_ID.ToString();
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[Description("Referenced ID of the application or model role")]
		[DispId(110)]
		public string IDRole
		{
			get
			{
				try
				{
					if (Loaded == false)
						GetMembers();
					return m_IDRole.ToString();
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[Description("Referenced ID of the permission")]
		[DispId(120)]
		public string IDPermission
		{
			get
			{
				try
				{
					if (Loaded == false)
						GetMembers();
					return m_IDPermission.ToString();
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
	}
	#endregion

	#region Comments
	// ProjectRoleHistory containing one ProjectRole snapshot.
	#endregion 

	#region Class ProjectRoleHistory

	/// <summary>
	/// ProjectRoleHistory containing an old version of ProjectRole 
	/// </summary> 
	[ComVisible(true)]
	[Description("ProjectRoleHistory containing an old version of ProjectRole ")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("c264ac5a-fbdb-4fd4-89b4-6311754240e1")]
	public class ProjectRoleHistory : HistoryBase
	{
		// Private data members
		private Guid m_ID;
		private Guid m_IDProjectOrModel;
		private string m_Name;
		private string m_Description;
		/// <summary>
		/// Starts as a DoubleValue built from DoubleValue.DefaultValue. RefreshMember either
		/// assigns the column value to it or calls SetNull on it.
		/// </summary>
		private DoubleValue m_ChildOrder = new DoubleValue(DoubleValue.DefaultValue, false);

		
		internal ProjectRoleHistory(Root root, DataObjectBase Parent):base(root, Parent)
		{
		}
		
		
		
		internal override void RefreshMember(DataRow dr)   
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			// Name is cast without a DBNull check, so a database null in this column throws
			// InvalidCastException. Description and ChildOrder instead map DBNull to their null
			// states.
			m_Name = (string)dr["Name"];
			if(!(dr["Description"] is System.DBNull))
				m_Description = (string)dr["Description"];
			else
				m_Description = null;
			// A database null puts ChildOrder into its null state through SetNull rather than
			// leaving an earlier value in place.
			if(!(dr["ChildOrder"] is System.DBNull))
			{
				// Unboxing with (Double) needs the column to hold a double. A float or decimal
				// value throws InvalidCastException.
				m_ChildOrder.Value =(Double)dr["ChildOrder"];
			}
			else
			{
				m_ChildOrder.SetNull();
			}
		}
		
		

		[Description("ID of the object")]
		[DispId(100)]
		public string ID
		{
			get
			{
				try
				{
					if (Loaded == false)
						GetMembers();
					return m_ID.ToString();
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[Description("Referenced ID of either project or any model")]
		[DispId(110)]
		public string IDProjectOrModel
		{
			get
			{
				try
				{
					if (Loaded == false)
						GetMembers();
					return m_IDProjectOrModel.ToString();
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[Description("Unique name of the role within the parent")]
		[DispId(120)]
		public string Name
		{
			get
			{
				try
				{
					if (Loaded == false)
						GetMembers();
					return m_Name;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[Description("Description of the role")]
		[DispId(130)]
		public string Description
		{
			get
			{
				try
				{
					if (Loaded == false)
						GetMembers();
					// Null when the row's Description column was DBNull.
					return m_Description;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}

		[Description("ChildOrder for the ranking of roles in case of preferred role")]
		[DispId(140)]
		public DoubleValue ChildOrder
		{
			get
			{
				try
				{
					if (Loaded == false)
						GetMembers();
					// Whether the getter ran GetMembers or not, it returns whatever the field
					// holds at this moment.
					return m_ChildOrder;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
	}
	#endregion

	#region Comments
	// For objectdatatype Permission
	#endregion 

	#region Class PermissionHistories

	/// <summary>
	/// The history collection object for data type Permission
	/// </summary>
	[ComVisible(true)]
	[Description("The history collection object for data type Permission")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("6f1be737-53b7-4e38-84e7-a5720117d3cf")]
	public class PermissionHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// Same self-reference pattern: members go in through IDictionary.Add and are found through
		/// IDictionary.Contains.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		
		/// <summary>
		/// The collection starts unbound, so Init with a non-null parent is needed before it can
		/// load.
		/// </summary>
		internal PermissionHistories(Root root)
		{
			m_diction = this;
			m_Root = root;
		}

		/// <summary> 
		/// Tests if the member with the long/Key key is contained in this collection. 
		/// </summary> 
		[DispId(50000)]
		[Description("Tests if the member with the long/Key key is contained in this collection.")]
		public bool Contains(long key)
		{
			// The range is checked before the cast. A key such as 4294967297 lies above
			// int.MaxValue and returns false, instead of being cast down to 1 and matching version
			// 1.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// This method is empty and does nothing. It prevents from being executed.
		/// </summary>
		[Description("This method is empty and does nothing. It prevents from being executed.")]
		[DispId(50001)]
		public new void Clear()
		{
			
		}

		/// <summary>
		/// Init the collection with the object related to the parent only
		/// </summary>
		/// <param name="Parent"></param>
		[DispId(50002)]
		[Description("Init the collection with the object related to the parent only")]
		public void Init(DataObjectBase Parent)
		{
			try
			{
				if(Parent != null)
					m_Parent = Parent;
				InitializeCollection();
			}
			catch (Exception ex)
			{
				throw new COMTreeException(ex);
			}
			return;
		}
		
		protected virtual bool InitializeCollection()
		{
			// An empty collection reloads on every Init, and a filled one never reloads.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}


		
		
		private void GetMembers()
		{
			try
			{
				// The object type and upper-cased identification both come from the parent, so
				// m_Parent must already be set.
				System.Data.DataTable myTable = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				PermissionHistory myObject;
				foreach (DataRow dr in myTable.Rows)
				{
					myObject = CreateMember(dr);
					if (myObject != null)
					{
						AddMemberToCollection(myObject); //add a new object
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
			return;
		}
		internal void AddMemberToCollection(PermissionHistory Obj)
		{
			// The key comes from each PermissionHistory's StampVersion. A repeated version throws
			// during the load and leaves the earlier members in place.
			m_diction.Add(Obj.StampVersion ,Obj);
		}


		/// <summary> 
		/// Returns a PermissionHistory by index. Returns null if no PermissionHistory
		/// with the given index was found.
		/// </summary> 
		[Description("Returns a PermissionHistory by index. Returns null if no PermissionHistory with the given index was found.")]
		[DispId(50010)]
		public PermissionHistory Item(int index)
		{
			// Position-based access that counts from 0. A negative index or one equal to Count or
			// higher walks every entry and returns null.
			int i = -1;
			PermissionHistory myObject=null;

			PermissionHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				i++;
				myObject = enumerator.Current;
				if (i == index)
					return myObject;
			}   					
			return null;
		}

		//Custom Enumerator
		private PermissionHistoriesEnumerator GetEnumerator() 
		{
			// Built on DictionaryBase.GetEnumerator, so it enumerates the same entries that
			// IDictionary holds.
			return new PermissionHistoriesEnumerator(base.GetEnumerator());
		}
		/// <summary> 
		/// Returns a PermissionHistory by time stamp.Returns null if no PermissionHistory
		/// with the correct timestamp was found.
		/// </summary> 
		[DispId(50011)]
		[Description("Returns a PermissionHistory by time stamp.Returns null if no PermissionHistory with the correct timestamp was found.")]
		public PermissionHistory ItemByTime(System.DateTime Index)
		{
			return TimeStamp(Index);
		}
		private PermissionHistory TimeStamp(System.DateTime TimeStamp)
		{
			PermissionHistory myObject=null;

			PermissionHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				myObject = enumerator.Current;
				// A null value is skipped rather than compared, and the first equal StampTime
				// wins.
				if (myObject != null)
					if (myObject.StampTime.Equals(TimeStamp))
						return myObject;
			}   					
			return null;
		}
		/// <summary> 
		/// Returns a PermissionHistory by version. Returns null if no PermissionHistory
		/// with the given version was found.
		/// </summary> 
		[DispId(50012)]
		[Description("Returns a PermissionHistory by version. Returns null if no PermissionHistory with the given version was found.")]
		public PermissionHistory GetHistoryByVersion(int Version)
		{
			PermissionHistory myObject=null;

			PermissionHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				myObject = enumerator.Current;
				// The value is read without a null check before StampVersion is compared. Entries
				// added through AddMemberToCollection are never null, because that method reads
				// StampVersion first.
				if (myObject.StampVersion == Version)
					return myObject;
			}   					
			return null;
		}
		protected internal PermissionHistory CreateMember(DataRow dr)
		{
			// Stamp data comes from the row given to RefreshStamp, and the PermissionHistory
			// shares the collection's Root and parent.
			PermissionHistory  myObject = new PermissionHistory (m_Root, m_Parent);
			if(myObject != null)
				myObject.RefreshStamp(dr);
			return myObject;
		}
public class PermissionHistoriesEnumerator
{
IEnumerator baseEnumerator;

public PermissionHistoriesEnumerator(IEnumerator baseEnum)
{
this.baseEnumerator = baseEnum;
}

public bool MoveNext()
{
return baseEnumerator.MoveNext();
}

public PermissionHistory Current
{
get
{
Object o = baseEnumerator.Current;
// Casts DictionaryEntry.Value to PermissionHistory; an entry of any other type would throw
// InvalidCastException here.
return ((PermissionHistory)((System.Collections.DictionaryEntry)o).Value);
}
}

public void Reset()
{
this.baseEnumerator.Reset();
}
}
}
	#endregion
}
