/*
 * Keeps the version history of one parent data object as a hashtable keyed by stamp version. Init
 * records the root and parent and fills the collection from the database only when it is empty.
 * Each selected row is turned into a history object by the root's factory and stamped from that
 * row. Every lookup by position, time or version is a linear scan through the typed enumerator.
 */
#region Using directives

using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;

#endregion

namespace AlnoLix.Tree
{
	/// <summary>
	///	IMPORTANT!! 
	/// </summary>
	/// <remarks>
	///	DO NOT MODIFY THIS FILE - IT IS AUTO-GENERATED.<br></br>
	///	ALL MANUAL CHANGES WILL BE LOST!
	/// </remarks> 
	public class SsoGlobalPropertyValueHistories : DictionaryBase
	{
		IDictionary m_diction = null;
		Root m_Root = null;
		DataObjectBase m_Parent = null;

		internal SsoGlobalPropertyValueHistories() : base()
		{
			// Inserts made through this IDictionary view pass through DictionaryBase's validation
			// and insert hooks.
			m_diction = this;
		}

		/// <summary>
		///  key is a version stamp
		/// </summary>
		/// <param name="key"></param>
		/// <returns></returns>
		public bool Contains(long key)
		{
			// Keys outside the int range return false before the cast, so a value such as
			// 4294967297 cannot wrap to 1 and match version 1.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
			
		public void Clear()
		{
		}

		/// <summary>
		/// This must be called before lookups; GetMembers reads the parent's type and ID, so the
		/// first call needs a non-null Parent, while a later null keeps the stored one.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if(Parent != null)
				m_Parent = Parent;
			InitializeCollection();
		}

		/// <summary>
		/// init the Collection
		/// </summary>
		/// <returns></returns>
		protected virtual bool InitializeCollection()
		{
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			else
			{
				return false;
			}
		}

		/// <summary>
		/// Fills the collection
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// History rows are selected by the parent's object type and its Guid rendered as
				// upper-case text.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				SsoGlobalPropertyValueHistory Obj;
				foreach(DataRow dr in dt.Rows)
				{
					Obj = CreateMember(dr);
					if (Obj != null)
						AddMemberToCollection(Obj);
				}
			}
			catch( Exception ex)
			{
				throw ex;
			}
		}
		internal void AddMemberToCollection(SsoGlobalPropertyValueHistory Obj)
		{
			// Two records with the same StampVersion make this Add throw, which GetMembers passes
			// on to the caller.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		public SsoGlobalPropertyValueHistory this[int index]
		{
			get
			{
				// Counting starts at -1 so the first element is index 0; order is the hashtable's,
				// and an index out of range yields null.
				int i = -1;
				SsoGlobalPropertyValueHistory retval = null;
				SsoGlobalPropertyValueHistoriesEnumerator enu = GetEnumerator();
				while(enu.MoveNext())
				{
					i++;
					retval = enu.Current;
					if (i == index)
						return retval;
				}
				return null;
			}
		}
		private SsoGlobalPropertyValueHistoriesEnumerator GetEnumerator()
		{
			return new SsoGlobalPropertyValueHistoriesEnumerator(base.GetEnumerator());
		}


		public SsoGlobalPropertyValueHistory this[DateTime Index]
		{
			get { return TimeStamp(Index); }
		}
		private SsoGlobalPropertyValueHistory TimeStamp(DateTime TimeStamp)
		{
			SsoGlobalPropertyValueHistory retval = null;
			SsoGlobalPropertyValueHistoriesEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				retval = enu.Current;
				if (retval != null)
				{
					// The match needs exact DateTime equality down to the tick, and the first hit
					// in enumeration order is returned.
					if (retval.StampTime.Equals(TimeStamp))
						return retval;
				}
			}
			return null;
		}
		public SsoGlobalPropertyValueHistory GetHistoryByVersion( int Version)
		{
			SsoGlobalPropertyValueHistory retval = null;
			SsoGlobalPropertyValueHistoriesEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				retval = enu.Current;
				if (retval.StampVersion == Version)
					return retval;
			}
			return null;
		}
		protected internal SsoGlobalPropertyValueHistory CreateMember(DataRow dr)
		{
			SsoGlobalPropertyValueHistory newObj = m_Root.Factory.CreateSsoGlobalPropertyValueHistory(m_Root, m_Parent );
			if (newObj != null)
				newObj.RefreshStamp(dr);
			return newObj;
		}

		/// <summary>
		///	Custom enumerator class for SsoGlobalPropertyValueHistories.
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
				return baseEnumerator.MoveNext();
			}

			public SsoGlobalPropertyValueHistory Current
			{
				get
				{
					object current = baseEnumerator.Current;
					
					DictionaryEntry entry = (DictionaryEntry)current;
					return (SsoGlobalPropertyValueHistory)entry.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	} // end of class SsoGlobalPropertyValueHistories

}	//	End of namespace
