/*
 * Dictionary of ApplicationBookingStoreRoleSettingHistory entries for one parent object, keyed by
 * each entry's int StampVersion. Init must run first: it stores the root and parent and, while the
 * dictionary is empty, loads the parent's history rows from the root's Data.SelectHistoryIDs using
 * the parent's object type and upper-case identification. Each row becomes an entry through the
 * root's factory and RefreshStamp. Lookup by position, exact stamp time or version walks the typed
 * enumerator linearly.
 */
using System;
using System.Data;
using System.Collections;
using System.Drawing; // For Icon
using AlnoLix;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Utils;
using AlnoLix.Exceptions;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.Validation;
using AlnoLix.ServerConnect;
using AlnoLix.SSOAuthentication.External;
using AlnoLix.Replication;
using Torvodex.Common.Tools;
using AlnoLix.Resource;
namespace AlnoLix.Tree
{
	/// <summary>
	/// This class has been automatically generated.
	/// </summary>
	public class ApplicationBookingStoreRoleSettingHistories: System.Collections.DictionaryBase
	{
		/// <summary>
		/// Refers to this instance itself, so adds and lookups run through DictionaryBase's
		/// IDictionary implementation.
		/// </summary>
		private System.Collections.IDictionary m_diction;
		
		private Root m_Root;

		private DataObjectBase m_Parent;

		internal ApplicationBookingStoreRoleSettingHistories() : base()
		{
			m_diction = this;
		}
		
		#region Collections support methods
		/// <summary>
		/// Keys are int stamp versions, so a long key is looked up as the matching int key.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		
		public void Clear()
		{
		}
		#endregion		
	
		#region Initialize collection
		/// <summary>
		/// Initialize the collection
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null parent leaves any previously stored parent in place.
			if(Parent!=null)m_Parent = Parent;
			
			InitializeCollection();
		}

		protected virtual bool InitializeCollection()
		{
			// Loading runs only on an empty dictionary, so a second Init on a filled one neither
			// reloads nor duplicates entries. The result tells whether a load happened.
			if(Count == 0)
			{
				GetMembers();
				return true;
			}
			else
				return false;
		}
		#endregion


		private void GetMembers()
		{
			try
			{						
				// Needs both root and parent set. Any failure in the query or in building entries
				// reaches the caller of Init.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				ApplicationBookingStoreRoleSettingHistory obj;
				foreach(DataRow dr in dt.Rows)
				{
					obj = CreateMember(dr);
					if(obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
					
			}
			catch(Exception e)
			{
				throw e;
			}
		}


		internal void AddMemberToCollection(ApplicationBookingStoreRoleSettingHistory Obj)
		{
			// StampVersion is the key, so a second entry with the same version makes Add throw
			// ArgumentException, which GetMembers passes on.
			m_diction.Add(Obj.StampVersion,Obj);
		}

		#region Indexer
		public ApplicationBookingStoreRoleSettingHistory this[int index]
		{
			get
			{
				// Positions follow the underlying hashtable's enumeration order, not version
				// order. An index out of range returns null.
				int count = -1 ; ApplicationBookingStoreRoleSettingHistory member= null;					
				ApplicationBookingStoreRoleSettingHistories.ApplicationBookingStoreRoleSettingHistoriesEnumerator Enumerator = GetEnumerator();
					while(Enumerator.MoveNext())
					{
						count++;
						member = Enumerator.Current;
						if(count == index) { return member ;}

					}
				return null;
			}
		}

		#endregion
	
		private ApplicationBookingStoreRoleSettingHistoriesEnumerator GetEnumerator()
		{
			return new ApplicationBookingStoreRoleSettingHistoriesEnumerator(base.GetEnumerator());
		}

		#region TimeStamp
		public ApplicationBookingStoreRoleSettingHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		/// <summary>
		/// Only exact DateTime equality with StampTime matches. The first match in enumeration
		/// order is returned, and null means none.
		/// </summary>
		private ApplicationBookingStoreRoleSettingHistory TimeStamp(DateTime TimeStamp)
		{
			ApplicationBookingStoreRoleSettingHistory res = null;
			ApplicationBookingStoreRoleSettingHistories.ApplicationBookingStoreRoleSettingHistoriesEnumerator Enumerator = GetEnumerator();

			while(Enumerator.MoveNext())
			{
				res = Enumerator.Current;
				if (res != null)
				{
					if (res.StampTime.Equals(TimeStamp))
					{
						return res;
					}
				}
			}
			return null;
		}

		#endregion

		/// <summary>
		/// Scans every entry and compares StampVersion, returning null when no entry carries the
		/// requested version.
		/// </summary>
		public ApplicationBookingStoreRoleSettingHistory GetHistoryByVersion(int Version)
		{
			ApplicationBookingStoreRoleSettingHistory res = null;
			ApplicationBookingStoreRoleSettingHistories.ApplicationBookingStoreRoleSettingHistoriesEnumerator Enumerator = GetEnumerator();
			while (Enumerator.MoveNext())
			{
				res = Enumerator.Current;
				if (res.StampVersion == Version)
				{
					return res;
				}
			}
			return null;
		}

		protected internal ApplicationBookingStoreRoleSettingHistory CreateMember(DataRow dr)
		{
			// The factory receives the root and parent, and the row supplies the stamp data. A
			// null from the factory is returned as is and skipped by GetMembers.
			ApplicationBookingStoreRoleSettingHistory obj = m_Root.Factory.CreateApplicationBookingStoreRoleSettingHistory(m_Root, m_Parent);
			if(obj != null)
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}
		#region Enumerator class	
		/// <summary>
		/// Enumerator class for ApplicationBookingStoreRoleSettingHistories
		/// </summary>

		public class ApplicationBookingStoreRoleSettingHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			public ApplicationBookingStoreRoleSettingHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ApplicationBookingStoreRoleSettingHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					DictionaryEntry entry = (DictionaryEntry)obj;
					return (ApplicationBookingStoreRoleSettingHistory)entry.Value;
				}
	
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion		
	}
}
