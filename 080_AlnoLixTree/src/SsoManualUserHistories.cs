/*
 * Loads and holds the history entries of one parent object, stored in a DictionaryBase keyed by
 * each entry's StampVersion. Init stores the root and parent, then loads only when the collection
 * is empty. That load asks m_Root.Data for history rows by the parent's object type and
 * upper-cased identification, and each row becomes an entry through the root's factory and
 * RefreshStamp. Entries can then be found by enumeration position, exact StampTime or version.
 */
using System;
using System.Data;
using System.Collections;


namespace AlnoLix.Tree
{
	public class SsoManualUserHistories : System.Collections.DictionaryBase
	{
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
        internal SsoManualUserHistories()
        {
            // m_diction points at this instance's own IDictionary implementation, so Add and
            // Contains go through DictionaryBase's checked storage.
            m_diction = this;
        }
		public bool Contains(long key)
		{
			// The range check runs first, so a long outside the int range returns false instead of
			// being truncated by the cast.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		#region Initiator
		public void Clear()
		{
		}

		/// <summary>
		/// A null Parent keeps any earlier parent. Init must run before any load, since GetMembers
		/// needs m_Root and m_Parent.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if(Parent != null)
				m_Parent = Parent;
			InitializeCollection();
		}

		/// <summary>
		/// A second Init on a filled collection does not reload, and the return value tells whether
		/// a load happened.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if(this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			return false;
		}

		private void GetMembers()
		{
			try
			{
				DataTable dt = m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(),this.m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					SsoManualUserHistory hstry = CreateMember(dr);
					if (hstry != null)
						AddMemberToCollection(hstry);
				}
			}
			catch(Exception ex)
			{
				throw ex;
			}
		}

		internal void AddMemberToCollection(SsoManualUserHistory Obj)
		{
			// Keyed by StampVersion, so two rows with the same version make Add throw an
			// ArgumentException.
			m_diction.Add(Obj.StampVersion,Obj);
		}
		#endregion

		#region Collection indexer

		/// <summary>
		/// The position follows the dictionary's enumeration order, which is not guaranteed to be
		/// version order. Negative or too-large positions return null.
		/// </summary>
		public SsoManualUserHistory this[int index]
		{
			get
			{
				int i = -1;
                SsoManualUserHistory obj=null;
                SsoManualUserHistoriesEnumerator enu=GetEnumerator();
                while(enu.MoveNext())
				{
					i++;
                    obj=enu.Current;
					if(i == index)
						return obj;
				}
				return null;
				
			}
		}
		
		private SsoManualUserHistoriesEnumerator GetEnumerator()
		{
			return new SsoManualUserHistoriesEnumerator(base.GetEnumerator());
		} 

        #endregion
		
		#region Collection TimeStamp indexer
		
		public SsoManualUserHistory this[System.DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}
		
		
		/// <summary>
		/// Returns the first entry whose StampTime equals the argument exactly, and null when none
		/// does.
		/// </summary>
		private SsoManualUserHistory TimeStamp(System.DateTime TimeStamp)
		{
                SsoManualUserHistory dataObj = null;
                SsoManualUserHistoriesEnumerator iter = GetEnumerator();
			while(iter.MoveNext())
			{
                dataObj = iter.Current;
                if (dataObj != null)
				{
                    if(dataObj.StampTime.Equals(TimeStamp)) return dataObj;
				}
			}
			return null;
		}
		
		#endregion

		#region History Methods
		public SsoManualUserHistory GetHistoryByVersion(int Version)
		{
			SsoManualUserHistory dataObj=null;
			SsoManualUserHistoriesEnumerator iter = GetEnumerator();
			while(iter.MoveNext())
			{
				dataObj = iter.Current;
				if(dataObj.StampVersion == Version) return dataObj;
			}
			return null;
		}
		#endregion

		
		
		protected internal SsoManualUserHistory CreateMember(System.Data.DataRow dr)
		{
			// The factory receives the root and parent, and the row supplies only the stamp data
			// through RefreshStamp.
			SsoManualUserHistory obj = m_Root.Factory.CreateSsoManualUserHistory(this.m_Root, this.m_Parent);
			if(obj != null)
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}

		public class SsoManualUserHistoriesEnumerator
		{

			IEnumerator baseEnumerator;

			public SsoManualUserHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoManualUserHistory Current
			{
				get
				{
                    object current = baseEnumerator.Current;
                    return (SsoManualUserHistory)((DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
