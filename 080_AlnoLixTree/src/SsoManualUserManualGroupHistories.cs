/*
 * Collects the historic versions of a single parent object, keyed by stamp version. Init stores
 * the root and parent. While the collection is empty, GetMembers selects the history IDs for that
 * parent's type and ID and builds one member per row through CreateMember. The int indexer, the
 * DateTime indexer and GetHistoryByVersion each scan the stored members one by one.
 */
using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	public class SsoManualUserManualGroupHistories : DictionaryBase
	{
		#region Collection components

		 private IDictionary m_diction;
		 private Root m_Root;
		 private DataObjectBase m_Parent;
		
		#region Constructor with instance
		
		internal SsoManualUserManualGroupHistories()
		{
			 // Assigning this lets AddMemberToCollection and Contains use the explicit IDictionary
			 // members of DictionaryBase.
			 m_diction = this;
		}
		#endregion
		
		#region Element Methods
		public bool Contains(long key)
		{
			 // Keys beyond the int range return false instead of being truncated by the cast; for
			 // example, 2147483648 would otherwise become int.MinValue.
			 return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		public void Clear()
		{
		}
		#endregion

		#region Init
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null)
			{
				 m_Parent = Parent;
			}
			InitializeCollection();
		}
		#endregion
		
		#region Initializecollection
		/// <summary>
		/// Returns true when it loaded members and false when entries were already present, in
		/// which case nothing is fetched again.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			if (this.Count == 0)
			{
				   GetMembers();
				   return true;
			}
			return false;
		}
		#endregion

		#region GetMembers
		/// <summary>
		/// The catch rethrows, so any failure of the select or of member creation reaches the
		/// caller of Init.
		/// </summary>
		private void GetMembers()
		{
			try 
			{
				DataTable tab = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType() , m_Parent.Identification().ToString().ToUpper());
				SsoManualUserManualGroupHistory obj = null;
				foreach (DataRow dr in tab.Rows)
				{
					obj = CreateMember(dr);
					// Rows for which the factory yields no member are skipped.
					if (obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch(Exception error) 
			{
				throw error;
			}
		}

		#endregion

		#region AddMemberToCollection
		internal void AddMemberToCollection(SsoManualUserManualGroupHistory Obj)
		{
			 // A duplicate StampVersion makes the hashtable's Add throw ArgumentException.
			 m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion

		#region indexer int
		public SsoManualUserManualGroupHistory this[int index]
		{
			get
			{
				int i = -1;
				SsoManualUserManualGroupHistory obj = null;
				SsoManualUserManualGroupHistoriesEnumerator enumer = this.GetEnumerator();
				while( enumer.MoveNext() )
				{
					i++;
					obj = enumer.Current;
					if (i == index)
					{
						return obj;
					}
				}
				return null;
			}    
		}
		#endregion

		#region Enumerator
		private new SsoManualUserManualGroupHistoriesEnumerator GetEnumerator()
		{
			return new SsoManualUserManualGroupHistoriesEnumerator(base.GetEnumerator());
		}

		public class SsoManualUserManualGroupHistoriesEnumerator
		{     
			private IEnumerator baseEnumerator;

			public SsoManualUserManualGroupHistoriesEnumerator(IEnumerator baseEnum)
			{            
			   baseEnumerator = baseEnum;
			}     

			public bool MoveNext()
			{
			   return baseEnumerator.MoveNext();
			}     

			public SsoManualUserManualGroupHistory Current
			{
				get
				{
				   object obj = baseEnumerator.Current;
				   return (SsoManualUserManualGroupHistory) ((DictionaryEntry)obj).Value;
				}
			}     

			public void Reset()
			{
			   baseEnumerator.Reset();
			}
		 }
		 #endregion

		#region DateTime
		public SsoManualUserManualGroupHistory this[DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}
		#endregion


		#region private method TimeStamp
		/// <summary>
		/// Returns the first member whose StampTime equals the argument to the tick. Members are
		/// visited in hashtable order, so if two share a time, either may be returned.
		/// </summary>
		private SsoManualUserManualGroupHistory TimeStamp(DateTime TimeStamp)
		{
			SsoManualUserManualGroupHistory obj = null;
			SsoManualUserManualGroupHistoriesEnumerator enumer = GetEnumerator();
			while(enumer.MoveNext())
			{
				obj = enumer.Current;
				if (obj != null)
				{
					if (obj.StampTime.Equals(TimeStamp))
					{
						return obj;
					}
				}
			}
			return null;
		}
		#endregion

		#region GetHistoryByVersion
		/// <summary>
		/// Compares StampVersion on each member rather than using the key lookup, and returns null
		/// when no member has that version.
		/// </summary>
		public SsoManualUserManualGroupHistory GetHistoryByVersion(int Version)
		{
			SsoManualUserManualGroupHistory rtn_obj = null;
			SsoManualUserManualGroupHistoriesEnumerator enumer = GetEnumerator();
			while(enumer.MoveNext())
			{
				rtn_obj = enumer.Current;
				if(rtn_obj.StampVersion == Version)
				{
					return rtn_obj;
				}
			}
			return null;
		}
		#endregion

		#region CreateMember
		protected internal SsoManualUserManualGroupHistory CreateMember(DataRow dr)
		{
			// The factory receives the root and parent stored by Init, and RefreshStamp fills the
			// member from the row.
			SsoManualUserManualGroupHistory o = m_Root.Factory.CreateSsoManualUserManualGroupHistory(m_Root, m_Parent);
			if (o != null)
			{
				o.RefreshStamp(dr);
			}
			return o;
		}
		#endregion


		#endregion
	}
}
