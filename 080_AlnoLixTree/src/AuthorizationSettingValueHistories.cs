namespace AlnoLix.Tree
{
	#region Using

    using System;
    using System.Collections;
    using System.Data;
    using AlnoLix.Tools;
    using AlnoLix.ServerAPI;

    #endregion
	
	/// <summary>
	/// Provides access to collection of AuthorizationSettingValueHistory entries.
	/// </summary>
	/// <remarks>
	/// <para>
	/// This collection contains objects of class AuthorizationSettingValueHistory. This class represents objects refreshed from the database and containing historical values recently refreshed from the database.
	/// </para>
	/// </remarks>        
	public class AuthorizationSettingValueHistories : System.Collections.DictionaryBase 
	{

		#region "Private members"

		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		#endregion

		#region "Constructor"

		/// <summary>
		/// contructor to initialize new instance
		/// </summary>
		internal AuthorizationSettingValueHistories():base()
		{
			// m_diction is this instance seen as IDictionary, so entries go into the
			// DictionaryBase store.
			m_diction = this;
		}	

		#endregion

		#region "Public methods"
		/// <summary>
		/// Keys are the StampVersion values added in AddMemberToCollection.
		/// </summary>
		public bool Contains(System.Int64 key)
		{
			return m_diction.Contains(key);
		}
		
		/// <summary>
		/// This Clear hides DictionaryBase.Clear and removes nothing.
		/// </summary>
		public void Clear()
		{
		
		}

		#endregion

		#region "internal methods"

		/// <summary>
		/// Initializes collection with values.
		/// </summary>
		/// <remarks>
		/// <para>
		/// Internal method for application use.
		/// </para>
		/// </remarks>
        public void Init(Root root, DataObjectBase Parent)
		{
            m_Root = root;
            // A null Parent keeps any earlier parent; GetMembers needs a parent set.
            if (Parent != null)
            {
                m_Parent = Parent;
            }
			InitializeCollection ();
		}


		protected virtual bool InitializeCollection ()
		{	
			// Rows are loaded only while the collection is empty, so a second Init does not
			// reload.
			if (Count == 0)
			{
				GetMembers ();
				return true;
			}
			return false;
		}


		private void GetMembers ()
		{
			try
			{
                // History rows are chosen by the parent's object type and its upper-case ID
                // string.
                System.Data.DataTable table = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                AuthorizationSettingValueHistory member;

				foreach (DataRow dr in table.Rows)
				{
					member = CreateMember (dr);
					if (member != null)
						AddMemberToCollection (member);
				}

			}
			catch (Exception ex)
			{
				throw ex;
			}
		}


		/// <param name="Obj"></param>
		internal void AddMemberToCollection (AuthorizationSettingValueHistory Obj)
		{
			// Add throws on a duplicate StampVersion, so each version appears once.
			m_diction.Add (Obj.StampVersion, Obj);
		}


		#endregion

		#region "Properties"

		/// <summary>
		/// Gets value AuthorizationSettingValueHistory from the index.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The record is refreshed from the database and represents AuthorizationSettingValueHistory object state from recent history.
		/// </para>
		/// </remarks>
		public AuthorizationSettingValueHistory this [int index]
		{
			get 
			{
				// Position follows hashtable order, which is not guaranteed to match version
				// order.
				int		i = -1;
				
				AuthorizationSettingValueHistory retVal = null;
				AuthorizationSettingValueHistoriesEnumerator Enum = GetEnumerator ();
				while (Enum.MoveNext ())
				{
					i++;
					retVal = Enum.Current;
					if(i == index) return retVal;
				}
				return null;
			}
		}


		/// <returns></returns>
        private AuthorizationSettingValueHistoriesEnumerator GetEnumerator()
		{
            return new AuthorizationSettingValueHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Gets value AuthorizationSettingValueHistory from the index.
		/// </summary>
		/// <remarks>
		/// <para>
		/// The record is refreshed from the database and represents AuthorizationSettingValueHistory object state re-entered exactly at the provided time.
		/// </para>
		/// </remarks>
		public AuthorizationSettingValueHistory this [DateTime Index]
		{
			get 
			{
				return TimeStamp (Index);
			}
		}


		/// <param name="TimeStamp"></param>
		/// <returns></returns>
		private AuthorizationSettingValueHistory TimeStamp (DateTime TimeStamp)
		{
			AuthorizationSettingValueHistory retVal = null;
			AuthorizationSettingValueHistoriesEnumerator Enum = GetEnumerator ();
			while (Enum.MoveNext ())
			{
				retVal = Enum.Current;
				if (retVal != null)
				{
					// Matching uses exact DateTime equality, down to the tick.
					if(retVal.StampTime.Equals(TimeStamp))			
					return retVal;
				}
			}
			return null;
		}

		/// <summary>
		/// Get a specified historical version
		/// </summary>
		/// <param name="Version"></param>
		/// <returns></returns>
		public AuthorizationSettingValueHistory	GetHistoryByVersion (int Version)
		{
			AuthorizationSettingValueHistory retVal = null;
			AuthorizationSettingValueHistoriesEnumerator Enum = GetEnumerator ();
			while (Enum.MoveNext ())
			{
				retVal = Enum.Current;
				// Linear scan over all loaded versions; null if none matches.
				if (retVal.StampVersion == Version)
				{
					return retVal;
				}
			}
			return null;
		}
        #endregion


		#region "Factory methods"

		/// <param name="dr"></param>
		protected internal AuthorizationSettingValueHistory CreateMember(DataRow dr)
		{
            // Only the stamp is read from the row; members load later through the history object.
            AuthorizationSettingValueHistory retVal = m_Root.Factory.CreateAuthorizationSettingValueHistory(m_Root, m_Parent);
			if (retVal != null)
				retVal.RefreshStamp(dr);
			return retVal;
		}

		#endregion

		#region "AuthorizationSettingValueHistoriesEnumerator class implementation"

		/// <summary>
		/// IEnumerator implementation for AuthorizationSettingValueHistories collection.
		/// </summary>
		/// <remarks>
		/// Shortcut to retrieving values from the collection.
		/// </remarks>
		public class AuthorizationSettingValueHistoriesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			/// <param name="baseEnum"></param>
			public AuthorizationSettingValueHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <returns></returns>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public AuthorizationSettingValueHistory Current
			{
				get
				{
					object item = baseEnumerator.Current;
					return (AuthorizationSettingValueHistory) ((System.Collections.DictionaryEntry) item).Value;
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
