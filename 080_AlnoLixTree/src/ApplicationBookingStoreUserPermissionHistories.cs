using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.LogAPI;



namespace AlnoLix.Tree
{
    /// <summary>
    /// ApplicationBookingStoreUserPermissionHistories class
    /// </summary>
    public class ApplicationBookingStoreUserPermissionHistories : DictionaryBase
        {
    #region MemberVariables

			private IDictionary m_diction = null;		//< internal hash table which holds the objects in the collection

            private Root m_Root = null;
            private DataObjectBase m_Parent = null;

    #endregion

    #region Constructors

		/// <summary>
		/// This constructor should never be used by the programmer.
		/// </summary>

		internal ApplicationBookingStoreUserPermissionHistories()
		{
			m_diction = this;
		}

	#endregion



        /// <summary>
        /// A null Parent keeps the earlier m_Parent. Loading happens only when the collection is
        /// empty.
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

        protected virtual bool InitializeCollection()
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
            // Fetch data from database
            try
            {
                // The parent id is passed to the history query as upper-case Guid text.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                ApplicationBookingStoreUserPermissionHistory obj;

                foreach (DataRow dr in dt.Rows)
                {
                    obj = CreateMember(dr);

                    if (obj != null)
                    {
                        AddMemberToCollection(obj);
                    }


                }

            }
            catch (Exception e)
            {
                // The rethrow resets the exception's stack trace to this line.
                throw e;
            }
        }



        /// <summary>
        /// This method adds a member to the collection.
        /// </summary>
        /// <param name="Obj">Member object.</param>
        internal void AddMemberToCollection(ApplicationBookingStoreUserPermissionHistory Obj)
        {
            // A duplicate StampVersion makes Add throw and ends GetMembers partway through.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }



        public class ApplicationBookingStoreUserPermissionHistoriesEnumerator {
    #region members

		private System.Collections.IEnumerator baseEnumerator;

	#endregion

			public ApplicationBookingStoreUserPermissionHistoriesEnumerator (System.Collections.IEnumerator baseEnum)
		{
			this.baseEnumerator = baseEnum;
		}

		public bool MoveNext ()
		{
			return this.baseEnumerator.MoveNext ();
		}
		public ApplicationBookingStoreUserPermissionHistory Current
		{
			get
			{
				object obj = baseEnumerator.Current;
				return (ApplicationBookingStoreUserPermissionHistory)((
					System.Collections.DictionaryEntry)obj).Value;
			}	
		}

		public void Reset ()
		{
			this.baseEnumerator.Reset ();
		}



	}



         /// <summary>
        /// CreateMember
        /// </summary>
        /// <param name="dr"></param>
        /// <returns></returns>
        protected internal ApplicationBookingStoreUserPermissionHistory CreateMember(DataRow dr)
        {
           // The factory gets the root and the parent. Only the stamp columns of the row are
           // applied.
           ApplicationBookingStoreUserPermissionHistory obj = m_Root.Factory.CreateApplicationBookingStoreUserPermissionHistory(m_Root, m_Parent);
            if (obj != null)
            {
                obj.RefreshStamp(dr);
            }
            return obj;
        }

    /// <summary>
	/// This indexer property supports the access to the objects in the collection through their index, meaning that the first member added has the index 0, the second 1, etc.
    /// </summary>
        public ApplicationBookingStoreUserPermissionHistory this[int index] {
            // The order is hash table enumeration order, not version order. An index out of range
            // returns null.
            get {
                int count = -1; // count will start at 0 when the loop below starts.
                ApplicationBookingStoreUserPermissionHistory current = null;
                ApplicationBookingStoreUserPermissionHistories.ApplicationBookingStoreUserPermissionHistoriesEnumerator enumerator = this.GetEnumerator ();
                while (enumerator.MoveNext ()) {
                    count++;
                    current = enumerator.Current;
                    if (count == index) {
                        return current;
                    }
                }
                return null;
            }
        }

	/// <summary>
	/// This method is used for enumerating all objects in the collection.
	/// </summary>
	/// <returns>An enumerator object.</returns>

		private ApplicationBookingStoreUserPermissionHistories.ApplicationBookingStoreUserPermissionHistoriesEnumerator GetEnumerator ()
		{
			return new ApplicationBookingStoreUserPermissionHistories.ApplicationBookingStoreUserPermissionHistoriesEnumerator (base.GetEnumerator ());
		}

	/// <summary>
	/// This indexer property supports the access to the History of an object.
	/// </summary>
    /// <param name="Index">StampTime</param>
		public ApplicationBookingStoreUserPermissionHistory this[DateTime Index]
		{
			get
			{
			return (TimeStamp(Index));
			}
		}
		/// <summary>Finds the HistoryObject from the StampTime. (-list TimeStamp)</summary>
		/// <param name="TimeStamp">StampTime</param>

		private ApplicationBookingStoreUserPermissionHistory TimeStamp(DateTime TimeStamp)
		{

			ApplicationBookingStoreUserPermissionHistory current = null;
			ApplicationBookingStoreUserPermissionHistories.ApplicationBookingStoreUserPermissionHistoriesEnumerator enumerator = this.GetEnumerator ();
			while (enumerator.MoveNext ())
			{
			current = enumerator.Current;
			if (current != null)
				{
				// Only an exact DateTime match counts. The first hit is returned.
				if (current.StampTime.Equals(TimeStamp))
					{
					return current;
					}
				}

			}
			return null;

		}

	/// <summary>Finds the HistoryObject from the StampVersion.</summary>
		/// <param name="Version">StampVersion</param>
		public ApplicationBookingStoreUserPermissionHistory GetHistoryByVersion (Int32 Version)
		{
			ApplicationBookingStoreUserPermissionHistory current = null;
			ApplicationBookingStoreUserPermissionHistories.ApplicationBookingStoreUserPermissionHistoriesEnumerator enumerator = this.GetEnumerator ();
			while (enumerator.MoveNext ())
			{
			current = enumerator.Current;
			// There is no null check on current here, unlike TimeStamp.
			if (current.StampVersion == Version)
				{
					return current;
				}
			}
			return null;
		}


        /// <summary>
        /// Keys are int stamp versions, so a long key is looked up as the matching int key.
        /// </summary>
        public bool Contains(long key)
        {
            return (key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key));
        }
        /// <summary>
        /// Hides the base Clear with a method that does nothing. A call through a DictionaryBase
        /// reference still clears the entries.
        /// </summary>
        public new void Clear()
        {
        }
    }
}
