/*
 * Keeps the recorded history versions of one parent object in a DictionaryBase table keyed by
 * StampVersion. Init stores the parent and triggers a one-time load. GetMembers fetches the
 * history rows for the parent's type and identification, builds a member from each row via
 * CreateMember, and adds it with AddMemberToCollection. Item, ItemByTime and GetHistoryByVersion
 * scan the table through the typed enumerator, and Contains checks the key directly. The empty
 * Clear means loaded members stay for the life of the instance.
 */
using System;
using System.Collections;
using AlnoLix.Tools.Log;
using System.Data;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.ComponentModel;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Replication;
using FendeZo;

namespace FendeZo
{
    /// <summary>
    /// The history collection object for data type SsoManualGroupPropertyValue
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("92060294-15df-4fc6-bd3e-0a5133ae8769")]
	[Description("The history collection object for data type SsoManualGroupPropertyValue")]
	[ComVisible(true)]
	public class SsoManualGroupPropertyValueHistories : DictionaryBase
	{
		/// <summary>
		/// Interface-typed reference to this object, needed because DictionaryBase exposes Add and
		/// Contains only through explicit IDictionary implementations.
		/// </summary>
		private IDictionary m_diction;
		/// <summary>
		/// Gives GetMembers its database access and is handed on to each created history object.
		/// </summary>
		private Root m_Root;
		/// <summary>
		/// Assigned only by Init when a non-null parent is passed. It must be set before the first
		/// load, since GetMembers reads it.
		/// </summary>
		private DataObjectBase m_Parent;

		internal SsoManualGroupPropertyValueHistories(Root root): base()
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
			// Rejects values that do not fit an int before casting. For example, -2147483649
			// returns false instead of wrapping to 2147483647.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// This method is empty and does nothing. It prevents from being executed.
		/// </summary>
		[DispId(50001)]
		[Description("This method is empty and does nothing. It prevents from being executed.")]
		public void Clear()
		{
		}

		/// <summary>
		/// Turns the DictionaryEntry items of the base enumerator into typed history objects; the
		/// hashtable's usual rule applies that adding members invalidates it.
		/// </summary>
		public class SsoManualGroupPropertyValueHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public SsoManualGroupPropertyValueHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public SsoManualGroupPropertyValueHistory Current
			{
				get
				{
					object o = baseEnumerator.Current;
					// Value holds the member, while Key holds the StampVersion it was added under.
					return (SsoManualGroupPropertyValueHistory) ((DictionaryEntry)o).Value;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// Init the collection with the object related to the parent only
		/// </summary>
		[DispId(50002)]
		[Description("Init the collection with the object related to the parent only")]
		public void Init(DataObjectBase Parent)
		{
			try
			{
				if (Parent!= null) {m_Parent = Parent;}
				// A null parent keeps the one stored earlier. Any failure here or in the load
				// reaches the caller as COMTreeException.
				InitializeCollection();
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
		}

		protected virtual bool InitializeCollection()
		{
			// The load runs only on an empty table, so repeated Init calls do not reload or
			// replace members.
			if (this.Count == 0){GetMembers();return true;}
			return false;
		}

		private void GetMembers()
		{
			try 
			{
				// The identification text is upper-cased for the query. With no rows, the
				// collection stays empty.
				DataTable HistoryIDs = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				SsoManualGroupPropertyValueHistory NewMember;
				foreach (DataRow histEntry in HistoryIDs.Rows ) 
				{
					NewMember = CreateMember(histEntry);
					if (NewMember!=null) { AddMemberToCollection(NewMember); }
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}

		internal void AddMemberToCollection(SsoManualGroupPropertyValueHistory Obj)
		{
			// A second row with the same StampVersion makes Hashtable.Add throw ArgumentException,
			// ending the load with earlier rows already added.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Returns a SsoManualGroupPropertyValueHistory by index. Returns null if no SsoManualGroupPropertyValueHistory with the given index was found.
		/// </summary>
		[DispId(50010)]
		[Description("Returns a SsoManualGroupPropertyValueHistory by index. Returns null if no SsoManualGroupPropertyValueHistory with the given index was found.")]
		public SsoManualGroupPropertyValueHistory Item(int index)
		{
			// Position counter starting at -1, so index 0 is the first enumerated member. An index
			// below 0 or at least Count returns null. The order is that of the hashtable, not of
			// versions.
			int count = -1;
			SsoManualGroupPropertyValueHistory NewMember = null;
			SsoManualGroupPropertyValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				count ++;
				NewMember = enumerator.Current;
				if (count ==index) {return NewMember;}
			}
			return null;
		}

		private SsoManualGroupPropertyValueHistoriesEnumerator GetEnumerator()
		{
			// A new enumerator per call keeps each lookup independent.
			return new SsoManualGroupPropertyValueHistoriesEnumerator(base.GetEnumerator());			
		}

		/// <summary>
		/// Returns a SsoManualGroupPropertyValueHistory by time stamp.Returns null if no SsoManualGroupPropertyValueHistory with the correct timestamp was found.
		/// </summary>
		[DispId(50011)]
		[Description("Returns a SsoManualGroupPropertyValueHistory by time stamp.Returns null if no SsoManualGroupPropertyValueHistory with the correct timestamp was found.")]
		public SsoManualGroupPropertyValueHistory ItemByTime(DateTime Index)
		{
			return this.TimeStamp(Index);
		}

		private SsoManualGroupPropertyValueHistory TimeStamp(DateTime TimeStamp)
		{
			SsoManualGroupPropertyValueHistory NewMember = null;
			SsoManualGroupPropertyValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				NewMember = enumerator.Current;
				// Requires an exact tick match on StampTime (Kind is ignored by DateTime.Equals).
				// The first member found in enumeration order is returned.
				if (NewMember!=null) {if (NewMember.StampTime.Equals(TimeStamp)) return NewMember;}
			}
			return null;
		}

		/// <summary>
		/// Returns a SsoManualGroupPropertyValueHistory by version. Returns null if no SsoManualGroupPropertyValueHistory with the given version was found.
		/// </summary>
		[DispId(50012)]
		[Description("Returns a SsoManualGroupPropertyValueHistory by version. Returns null if no SsoManualGroupPropertyValueHistory with the given version was found.")]
		public SsoManualGroupPropertyValueHistory GetHistoryByVersion(int Version)
		{
			SsoManualGroupPropertyValueHistory NewMember = null;
			SsoManualGroupPropertyValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				NewMember = enumerator.Current;
				// Linear search returning the first member with the requested StampVersion.
				if (NewMember.StampVersion == Version) return NewMember;
			}
			return null;
		}

		internal protected SsoManualGroupPropertyValueHistory CreateMember(DataRow dr)
		{
			// The new history object gets the collection's root and parent, and RefreshStamp loads
			// its stamp fields from the row.
			SsoManualGroupPropertyValueHistory obj = new SsoManualGroupPropertyValueHistory(m_Root, m_Parent);
			if (obj!=null) 
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}
	}
}
