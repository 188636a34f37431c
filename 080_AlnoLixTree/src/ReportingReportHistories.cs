/*
 * Collects the saved history versions of one parent object. Init stores Root and the parent, and
 * loading happens only while the collection is empty. Rows from SelectHistoryIDs for the parent's
 * object type and upper-cased GUID become ReportingReportHistory objects from Root's factory, are
 * filled by RefreshStamp and are keyed by StampVersion. Position, time stamp and version lookups
 * each scan the typed enumerator from the start.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
	public class ReportingReportHistories
		: DictionaryBase
	{
		internal ReportingReportHistories()
			: base()
		{
			// The dictionary field is this instance itself, so all adds and lookups use
			// DictionaryBase's IDictionary members.
			m_diction = this;
		}

		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		public bool Contains(long key)
		{
			// Keys are int versions, so longs outside int range are rejected before the cast
			// instead of wrapping.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// Does nothing; entries stay loaded.
		/// </summary>
		public void Clear() { }

		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent leaves the previously stored parent in place.
			if (Parent != null)
				m_Parent = Parent;

			InitializeCollection();
		}

		virtual protected bool InitializeCollection()
		{
			// If the query returned no rows, the collection stays empty and the next Init queries
			// again.
			if (Count == 0)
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
				DataTable tbl = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				ReportingReportHistory obj;
				foreach (DataRow dr in tbl.Rows)
				{
					obj = CreateMember(dr);
					if (obj != null)
						AddMemberToCollection(obj);
				}
			}
			catch (Exception e)
			{
				throw e;
			}

		}

		internal void AddMemberToCollection(ReportingReportHistory Obj)
		{
			// A duplicate StampVersion makes DictionaryBase.Add throw.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		public ReportingReportHistory this[int index]
		{
			get
			{
				// Indices count from 0 in hashtable enumeration order, not version order; past the
				// end returns null.
				int key = -1;
				ReportingReportHistory obj = null;

				ReportingReportHistoriesEnumerator enumerator = GetEnumerator();
				while (enumerator.MoveNext())
				{
					key++;
					obj = enumerator.Current;
					if (key == index)
						return obj;
				}
				return null;
			}
		}

		#region Inner type : ReportingReportHistoriesEnumerator
		/// <summary>
		/// Casts each DictionaryEntry value to a typed history so callers never see the raw
		/// entries.
		/// </summary>
		public class ReportingReportHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public ReportingReportHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingReportHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ReportingReportHistory)((DictionaryEntry)obj).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion

		private ReportingReportHistoriesEnumerator GetEnumerator()
		{
			return new ReportingReportHistoriesEnumerator(base.GetEnumerator());
		}

		public ReportingReportHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		private ReportingReportHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingReportHistory h = null;
			ReportingReportHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				h = enumerator.Current;
				// Requires StampTime to equal the argument exactly; null when none does.
				if (h != null)
					if (h.StampTime.Equals(TimeStamp))
						return h;
			}
			return null;
		}


		// find the history with this Version
		public ReportingReportHistory GetHistoryByVersion(int Version)
		{
			ReportingReportHistory h = null;
			ReportingReportHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				h = enumerator.Current;
				// Returns the first entry with that version, else null.
				if (h.StampVersion == Version)
					return h;
			}
			return null;
		}

		#region abstract implementaions

		protected internal ReportingReportHistory CreateMember(DataRow dr)
		{
			// Null from the factory is passed back, and GetMembers then skips it.
			ReportingReportHistory obj = m_Root.Factory.CreateReportingReportHistory(m_Root, m_Parent);

			if (obj != null)
				obj.RefreshStamp(dr);

			return obj;
		}

		#endregion
	}
}
