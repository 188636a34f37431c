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
    /// The history collection object for data type SsoGlobalPropertyValue
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("fe6c33e5-8230-453f-b396-56c6975a9a9c")]
	[Description("The history collection object for data type SsoGlobalPropertyValue")]
	[ComVisible(true)]
	public class SsoGlobalPropertyValueHistories : DictionaryBase
	{
		/// <summary>
		/// This is the instance itself seen as IDictionary, keyed by StampVersion.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		internal SsoGlobalPropertyValueHistories(Root root): base()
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
		/// Current unwraps the DictionaryEntry and returns the history value.
		/// </summary>
		public class SsoGlobalPropertyValueHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public SsoGlobalPropertyValueHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public SsoGlobalPropertyValueHistory Current
			{
				get
				{
					object o = baseEnumerator.Current;
					return (SsoGlobalPropertyValueHistory) ((DictionaryEntry)o).Value;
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
				// A null argument leaves the earlier parent in place, so Init needs a parent on
				// its first call.
				if (Parent!= null) {m_Parent = Parent;}
				InitializeCollection();
			}
			catch (Exception ex)
			{
                throw new COMTreeException(ex);
            }
		}

		protected virtual bool InitializeCollection()
		{
			// Loading happens only for an empty collection, so repeated Init calls do not reload
			// or switch parent.
			if (this.Count == 0){GetMembers();return true;}
			return false;
		}

		private void GetMembers()
		{
			try 
			{
				// The history lookup uses the parent's object type and its upper-cased
				// identification string.
				DataTable HistoryIDs = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				SsoGlobalPropertyValueHistory NewMember;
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

		internal void AddMemberToCollection(SsoGlobalPropertyValueHistory Obj)
		{
			// A repeated StampVersion makes Add throw and ends the load part way through.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Returns a SsoGlobalPropertyValueHistory by index. Returns null if no SsoGlobalPropertyValueHistory with the given index was found.
		/// </summary>
		[DispId(50010)]
		[Description("Returns a SsoGlobalPropertyValueHistory by index. Returns null if no SsoGlobalPropertyValueHistory with the given index was found.")]
		public SsoGlobalPropertyValueHistory Item(int index)
		{
			// Positions are zero based in hash table enumeration order, which is not version
			// order. Out-of-range indexes give null.
			int count = -1;
			SsoGlobalPropertyValueHistory NewMember = null;
			SsoGlobalPropertyValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				count ++;
				NewMember = enumerator.Current;
				if (count ==index) {return NewMember;}
			}
			return null;
		}

		private SsoGlobalPropertyValueHistoriesEnumerator GetEnumerator()
		{
			return new SsoGlobalPropertyValueHistoriesEnumerator(base.GetEnumerator());			
		}

		/// <summary>
		/// Returns a SsoGlobalPropertyValueHistory by time stamp.Returns null if no SsoGlobalPropertyValueHistory with the correct timestamp was found.
		/// </summary>
		[DispId(50011)]
		[Description("Returns a SsoGlobalPropertyValueHistory by time stamp.Returns null if no SsoGlobalPropertyValueHistory with the correct timestamp was found.")]
		public SsoGlobalPropertyValueHistory ItemByTime(DateTime Index)
		{
			return this.TimeStamp(Index);
		}

		private SsoGlobalPropertyValueHistory TimeStamp(DateTime TimeStamp)
		{
			SsoGlobalPropertyValueHistory NewMember = null;
			SsoGlobalPropertyValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				NewMember = enumerator.Current;
				// Matching is exact DateTime equality, so the value must equal the stored stamp
				// time exactly.
				if (NewMember!=null) {if (NewMember.StampTime.Equals(TimeStamp)) return NewMember;}
			}
			return null;
		}

		/// <summary>
		/// Returns a SsoGlobalPropertyValueHistory by version. Returns null if no SsoGlobalPropertyValueHistory with the given version was found.
		/// </summary>
		[DispId(50012)]
		[Description("Returns a SsoGlobalPropertyValueHistory by version. Returns null if no SsoGlobalPropertyValueHistory with the given version was found.")]
		public SsoGlobalPropertyValueHistory GetHistoryByVersion(int Version)
		{
			SsoGlobalPropertyValueHistory NewMember = null;
			SsoGlobalPropertyValueHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				NewMember = enumerator.Current;
				// The first member with the given version in enumeration order is returned.
				if (NewMember.StampVersion == Version) return NewMember;
			}
			return null;
		}

		internal protected SsoGlobalPropertyValueHistory CreateMember(DataRow dr)
		{
			SsoGlobalPropertyValueHistory obj = new SsoGlobalPropertyValueHistory(m_Root, m_Parent);
			if (obj!=null) 
			{
				// The stamp fields are filled from the history row.
				obj.RefreshStamp(dr);
			}
			return obj;
		}
	}

}
