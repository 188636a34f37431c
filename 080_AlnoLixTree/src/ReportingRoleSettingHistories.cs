/*
 * Holds the ReportingRoleSettingHistory entries of one parent object, keyed by StampVersion. Init
 * stores the root and the parent, then loads only if the collection is empty. GetMembers asks
 * Root().Data.SelectHistoryIDs for the rows matching the parent's type and upper-cased ID, and
 * each row becomes an entry through the factory and RefreshStamp. Lookups by position, by
 * timestamp and by version all walk the dictionary enumerator from the start. Init has to run
 * before any lookup, because loading needs both m_Root and m_Parent.
 */
using System;
using System.Collections;
using AlnoLix.Tools;
using System.Data;

namespace AlnoLix.Tree
{
	public class ReportingRoleSettingHistories : System.Collections.DictionaryBase
	{

		#region construction
		/// <summary>
		/// This is this object viewed as IDictionary, which gives access to DictionaryBase's
		/// untyped Add and Contains.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root = null;
		private DataObjectBase m_Parent = null;
		
		internal ReportingRoleSettingHistories():base()
		{
			m_diction = this;
		}
		#endregion construction

		#region collection methods
		public bool Contains(Int64 key)
		{
			return m_diction.Contains(key);
		}
		public void Clear()
		{ }
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent keeps any earlier m_Parent, which GetMembers then uses.
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			// Loading happens only when the collection is empty, so calling Init again neither
			// reloads nor duplicates entries. The return value tells whether a load ran.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		#region Load Agent
		private void GetMembers()
		{
			try
			{
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				ReportingRoleSettingHistory obj;
				foreach (DataRow dr in dt.Rows)
				{
					obj = CreateMember(dr);
					// A row for which the factory returns null is skipped.
					if (obj != null)
					{
						this.AddMemberToCollection(obj);
					}
				}
			}
			catch (Exception e)
			{
				throw e;
			}
		}
		#endregion Load Agent

		internal void AddMemberToCollection(ReportingRoleSettingHistory Obj)
		{
			// IDictionary.Add throws ArgumentException on a duplicate key, so two rows with the
			// same StampVersion stop the load.
			this.m_diction.Add(Obj.StampVersion,Obj);
		}		
		/// <summary>
		/// Direct Object access via numeric index.
		/// </summary>
		/// <param name="index"></param>
		/// <returns></returns>
		public AlnoLix.Tree.ReportingRoleSettingHistory this[int index]
		{
			get
			{
				// Position follows the enumeration order of the underlying Hashtable, which is not
				// insertion or version order. An index past the end, or a negative one, returns
				// null.
				int i = -1;
				ReportingRoleSettingHistory obj = null;
				ReportingRoleSettingHistories.ReportingRoleSettingHistoriesEnumerator enu = this.GetEnumerator();
				while (enu.MoveNext())
				{
					i++;
					obj = enu.Current;
					if (i == index)
						return obj;
				}
				return null;
			}
		}
		/// <summary>
		/// Collection enumerator with KeyValue pairs (GUID/Object).
		/// </summary>
		/// <returns>ReportingRoleSettingHistory Enumerator</returns>
		private AlnoLix.Tree.ReportingRoleSettingHistories.ReportingRoleSettingHistoriesEnumerator GetEnumerator()
		{
			return new AlnoLix.Tree.ReportingRoleSettingHistories.ReportingRoleSettingHistoriesEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Object access via StampTime.
		/// </summary>
		/// <param name="Index"></param>
		/// <returns></returns>
		public AlnoLix.Tree.ReportingRoleSettingHistory this[System.DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}
		/// <summary>
		/// Timestamp identifies the indexer for <see cref="ReportingRoleSettingHistory"/> to access via <see cref="StampTime"/> a certain timestamp.
		/// </summary>
		/// <param name="TimeStamp"></param>
		/// <returns></returns>
		private AlnoLix.Tree.ReportingRoleSettingHistory TimeStamp(System.DateTime TimeStamp)
		{
			ReportingRoleSettingHistory ret = null;
			ReportingRoleSettingHistories.ReportingRoleSettingHistoriesEnumerator enu = this.GetEnumerator();
			while (enu.MoveNext())
			{
				ret = enu.Current;
				if (ret != null)
				{
					// This is an exact DateTime match, so the ticks must be equal. The first match
					// wins, and no match returns null.
					if (ret.StampTime.Equals(TimeStamp))
					{
						return ret;
					}
				}
			}
			return null;
		}
		/// <summary>
		/// Acessing a fairly unique history object by it's stamp version number.
		/// </summary>
		/// <param name="Version"></param>
		/// <returns></returns>
		public AlnoLix.Tree.ReportingRoleSettingHistory GetHistoryByVersion(int Version)
		{
			ReportingRoleSettingHistory ret = null;
			ReportingRoleSettingHistories.ReportingRoleSettingHistoriesEnumerator enu= this.GetEnumerator();
			while (enu.MoveNext())
			{
				ret = enu.Current;
				// This returns the first entry with that version, or null if there is none.
				if (ret.StampVersion == Version)
				{
					return ret;
				}
			}
			return null;
		}
		#endregion collection methods

		#region collection manager methods
		protected internal ReportingRoleSettingHistory CreateMember(DataRow dr)
		{
			ReportingRoleSettingHistory ret = m_Root.Factory.CreateReportingRoleSettingHistory(m_Root, m_Parent);
			if (ret != null)
			{
				// RefreshStamp fills the new history object's stamp data from the row.
				ret.RefreshStamp(dr);
			}
			return ret;
		}
		#endregion collection manager methods

		#region ReportingRoleSettingHistoriesEnumerator
		public class ReportingRoleSettingHistoriesEnumerator 
		{
		
			private System.Collections.IEnumerator baseEnumerator;
			
			public ReportingRoleSettingHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public AlnoLix.Tree.ReportingRoleSettingHistory Current
			{
				get
				{
					object current = baseEnumerator.Current;
					// Each enumerated item is a DictionaryEntry, and its Value is the history
					// object.
					return (AlnoLix.Tree.ReportingRoleSettingHistory) ((DictionaryEntry) current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion ReportingRoleSettingHistoriesEnumerator

	}
}
