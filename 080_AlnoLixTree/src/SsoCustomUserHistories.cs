/*
 * Loads the stored versions of one parent object into a dictionary keyed by stamp version. Init
 * must run first, because it stores the root and parent that GetMembers uses to select history IDs
 * and that CreateMember passes to the factory. Lookups by position, by timestamp and by version
 * each walk the dictionary in enumeration order.
 */
using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	public class SsoCustomUserHistories : DictionaryBase
	{
		#region Collection components

		 private IDictionary m_diction;
		 private Root m_Root;
		 private DataObjectBase m_Parent;
		
		#region Constructor with instance
		
		internal SsoCustomUserHistories()
		{
			 // m_diction points at this instance, so writes go through the IDictionary interface
			 // of DictionaryBase into its inner hashtable.
			 m_diction = this;
		}
		#endregion
		
		#region Element Methods
		public bool Contains(long key)
		{
			 // The range check keeps an out-of-range long from wrapping in the int cast:
			 // 4294967297 would become 1, but here it returns false.
			 return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		public void Clear()
		{
		}
		#endregion

		#region Init
		/// <summary>
		/// A null Parent leaves any earlier parent in place. Loading happens only while the
		/// collection is empty, so a second Init does not reload or duplicate entries.
		/// </summary>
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
		private void GetMembers()
		{
			try 
			{
				DataTable tab = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType() , m_Parent.Identification().ToString().ToUpper());
				SsoCustomUserHistory obj = null;
				foreach (DataRow dr in tab.Rows)
				{
					obj = CreateMember(dr);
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
		internal void AddMemberToCollection(SsoCustomUserHistory Obj)
		{
			 // Adding a second entry with an existing StampVersion throws ArgumentException from
			 // the hashtable, which GetMembers passes on to the caller.
			 m_diction.Add(Obj.StampVersion, Obj);
		}
		#endregion

		#region indexer int
		/// <summary>
		/// Position reflects hashtable enumeration order, which is tied neither to version nor to
		/// load order. A negative or too large index returns null.
		/// </summary>
		public SsoCustomUserHistory this[int index]
		{
			get
			{
				int i = -1;
				SsoCustomUserHistory obj = null;
				SsoCustomUserHistoriesEnumerator enumer = this.GetEnumerator();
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
		/// <summary>
		/// Because it is private, this typed enumerator is used only inside the class; outside code
		/// that enumerates gets the base DictionaryEntry enumerator.
		/// </summary>
		private new SsoCustomUserHistoriesEnumerator GetEnumerator()
		{
			return new SsoCustomUserHistoriesEnumerator(base.GetEnumerator());
		}

		public class SsoCustomUserHistoriesEnumerator
		{     
			private IEnumerator baseEnumerator;

			public SsoCustomUserHistoriesEnumerator(IEnumerator baseEnum)
			{            
			   baseEnumerator = baseEnum;
			}     

			public bool MoveNext()
			{
			   return baseEnumerator.MoveNext();
			}     

			public SsoCustomUserHistory Current
			{
				get
				{
				   object obj = baseEnumerator.Current;
				   return (SsoCustomUserHistory) ((DictionaryEntry)obj).Value;
				}
			}     

			public void Reset()
			{
			   baseEnumerator.Reset();
			}
		 }
		 #endregion

		#region DateTime
		public SsoCustomUserHistory this[DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}
		#endregion


		#region private method TimeStamp
		private SsoCustomUserHistory TimeStamp(DateTime TimeStamp)
		{
			SsoCustomUserHistory obj = null;
			SsoCustomUserHistoriesEnumerator enumer = GetEnumerator();
			while(enumer.MoveNext())
			{
				obj = enumer.Current;
				if (obj != null)
				{
					// Equals on DateTime compares ticks, so a timestamp has to match to the tick
					// to be found.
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
		public SsoCustomUserHistory GetHistoryByVersion(int Version)
		{
			SsoCustomUserHistory rtn_obj = null;
			SsoCustomUserHistoriesEnumerator enumer = GetEnumerator();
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
		protected internal SsoCustomUserHistory CreateMember(DataRow dr)
		{
			SsoCustomUserHistory o = m_Root.Factory.CreateSsoCustomUserHistory(m_Root, m_Parent);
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
