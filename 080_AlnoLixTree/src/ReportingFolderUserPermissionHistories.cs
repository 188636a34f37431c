/*
 * Loads and indexes the saved versions of one parent object's history. Init stores the Root and
 * parent, then InitializeCollection calls GetMembers only while the dictionary is empty, so a
 * second Init on a filled collection loads nothing. GetMembers asks the Root's data layer for
 * history rows matching the parent's object type and upper-cased GUID. It turns each row into a
 * history object through the factory and stores it under its StampVersion. Lookups by position,
 * time stamp or version each walk the same typed enumerator from the start.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
	public class ReportingFolderUserPermissionHistories
		: DictionaryBase
	{
		internal ReportingFolderUserPermissionHistories()
			: base()
		{
			// m_diction points at this instance, so adds and lookups go through DictionaryBase's
			// own IDictionary implementation.
			m_diction = this;
		}

		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		public bool Contains(long key)
		{
			// Keys are int stamp versions. A long outside the int range returns false before the
			// cast, e.g. 4294967297 would otherwise wrap to 1 and could match version 1.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// Does nothing; loaded entries stay in the dictionary.
		/// </summary>
		public void Clear() { }

		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent keeps the parent stored by an earlier Init instead of clearing it.
			if (Parent != null)
				m_Parent = Parent;

			InitializeCollection();
		}

		virtual protected bool InitializeCollection()
		{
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
				// Needs m_Root and m_Parent set by Init; the parent's GUID is upper-cased before
				// it is passed to the query.
				DataTable tbl = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

				ReportingFolderUserPermissionHistory obj;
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

		internal void AddMemberToCollection(ReportingFolderUserPermissionHistory Obj)
		{
			// DictionaryBase.Add throws if two rows carry the same StampVersion.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		public ReportingFolderUserPermissionHistory this[int index]
		{
			get
			{
				// Position follows the dictionary's enumeration order, which for DictionaryBase's
				// hashtable is not guaranteed to be version order; an index past the end returns
				// null.
				int key = -1;
				ReportingFolderUserPermissionHistory obj = null;

				ReportingFolderUserPermissionHistoriesEnumerator enumerator = GetEnumerator();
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

		#region Inner type : ReportingFolderUserPermissionHistoriesEnumerator
		/// <summary>
		/// Unwraps each DictionaryEntry so callers get typed history objects instead of key/value
		/// pairs.
		/// </summary>
		public class ReportingFolderUserPermissionHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public ReportingFolderUserPermissionHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingFolderUserPermissionHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ReportingFolderUserPermissionHistory)((DictionaryEntry)obj).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion

		private ReportingFolderUserPermissionHistoriesEnumerator GetEnumerator()
		{
			return new ReportingFolderUserPermissionHistoriesEnumerator(base.GetEnumerator());
		}

		public ReportingFolderUserPermissionHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		private ReportingFolderUserPermissionHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingFolderUserPermissionHistory h = null;
			ReportingFolderUserPermissionHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				h = enumerator.Current;
				// Only an exact StampTime match is returned; null when none matches.
				if (h != null)
					if (h.StampTime.Equals(TimeStamp))
						return h;
			}
			return null;
		}


		// find the history with this Version
		public ReportingFolderUserPermissionHistory GetHistoryByVersion(int Version)
		{
			ReportingFolderUserPermissionHistory h = null;
			ReportingFolderUserPermissionHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				h = enumerator.Current;
				// Returns the first entry whose StampVersion equals Version, else null.
				if (h.StampVersion == Version)
					return h;
			}
			return null;
		}

		#region abstract implementaions

		protected internal ReportingFolderUserPermissionHistory CreateMember(DataRow dr)
		{
			// The factory may return null. Only a non-null object gets its stamp fields from the
			// row, and GetMembers skips nulls.
			ReportingFolderUserPermissionHistory obj = m_Root.Factory.CreateReportingFolderUserPermissionHistory(m_Root, m_Parent);

			if (obj != null)
				obj.RefreshStamp(dr);

			return obj;
		}

		#endregion
	}
}
