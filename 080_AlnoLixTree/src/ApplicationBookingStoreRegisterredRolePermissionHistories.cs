using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.LogAPI;



namespace AlnoLix.Tree
{
    /// <summary>
    /// ApplicationBookingStoreRegisterredRolePermissionHistories class
    /// </summary>
    public class ApplicationBookingStoreRegisterredRolePermissionHistories : DictionaryBase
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

		internal ApplicationBookingStoreRegisterredRolePermissionHistories()
		{
			m_diction = this;
		}

	#endregion



        /// <summary>
        /// A null Parent keeps an earlier one. With no parent at all, the load fails on the null
        /// parent.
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

        /// <summary>
        /// Returns true only when a load was attempted, which happens only while the collection is
        /// empty.
        /// </summary>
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
                // The query gets the parent's type name and its id as upper-case Guid text.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                ApplicationBookingStoreRegisterredRolePermissionHistory obj;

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
                // Rethrowing with throw e loses the original stack trace.
                throw e;
            }
        }



        /// <summary>
        /// This method adds a member to the collection.
        /// </summary>
        /// <param name="Obj">Member object.</param>
        internal void AddMemberToCollection(ApplicationBookingStoreRegisterredRolePermissionHistory Obj)
        {
            // Duplicate StampVersion values make Hashtable.Add throw.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }



        public class ApplicationBookingStoreRegisterredRolePermissionHistoriesEnumerator {
    #region members

		private System.Collections.IEnumerator baseEnumerator;

	#endregion

			public ApplicationBookingStoreRegisterredRolePermissionHistoriesEnumerator (System.Collections.IEnumerator baseEnum)
		{
			this.baseEnumerator = baseEnum;
		}

		public bool MoveNext ()
		{
			return this.baseEnumerator.MoveNext ();
		}
		public ApplicationBookingStoreRegisterredRolePermissionHistory Current
		{
			get
			{
				object obj = baseEnumerator.Current;
				return (ApplicationBookingStoreRegisterredRolePermissionHistory)((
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
        protected internal ApplicationBookingStoreRegisterredRolePermissionHistory CreateMember(DataRow dr)
        {
           // The member is built through the root factory, and only its stamp is refreshed from
           // the row.
           ApplicationBookingStoreRegisterredRolePermissionHistory obj = m_Root.Factory.CreateApplicationBookingStoreRegisterredRolePermissionHistory(m_Root, m_Parent);
            if (obj != null)
            {
                obj.RefreshStamp(dr);
            }
            return obj;
        }

    /// <summary>
	/// This indexer property supports the access to the objects in the collection through their index, meaning that the first member added has the index 0, the second 1, etc.
    /// </summary>
        public ApplicationBookingStoreRegisterredRolePermissionHistory this[int index] {
            // Hash table order decides the position, so it need not match version or insertion
            // order. Out of range returns null.
            get {
                int count = -1; // count will start at 0 when the loop below starts.
                ApplicationBookingStoreRegisterredRolePermissionHistory current = null;
                ApplicationBookingStoreRegisterredRolePermissionHistories.ApplicationBookingStoreRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator ();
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

		private ApplicationBookingStoreRegisterredRolePermissionHistories.ApplicationBookingStoreRegisterredRolePermissionHistoriesEnumerator GetEnumerator ()
		{
			return new ApplicationBookingStoreRegisterredRolePermissionHistories.ApplicationBookingStoreRegisterredRolePermissionHistoriesEnumerator (base.GetEnumerator ());
		}

	/// <summary>
	/// This indexer property supports the access to the History of an object.
	/// </summary>
    /// <param name="Index">StampTime</param>
		public ApplicationBookingStoreRegisterredRolePermissionHistory this[DateTime Index]
		{
			get
			{
			return (TimeStamp(Index));
			}
		}
		/// <summary>Finds the HistoryObject from the StampTime. (-list TimeStamp)</summary>
		/// <param name="TimeStamp">StampTime</param>

		private ApplicationBookingStoreRegisterredRolePermissionHistory TimeStamp(DateTime TimeStamp)
		{

			ApplicationBookingStoreRegisterredRolePermissionHistory current = null;
			ApplicationBookingStoreRegisterredRolePermissionHistories.ApplicationBookingStoreRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator ();
			while (enumerator.MoveNext ())
			{
			current = enumerator.Current;
			if (current != null)
				{
				// An exact tick match is needed. Nearby times do not match.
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
		public ApplicationBookingStoreRegisterredRolePermissionHistory GetHistoryByVersion (Int32 Version)
		{
			ApplicationBookingStoreRegisterredRolePermissionHistory current = null;
			ApplicationBookingStoreRegisterredRolePermissionHistories.ApplicationBookingStoreRegisterredRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator ();
			while (enumerator.MoveNext ())
			{
			current = enumerator.Current;
			// No null check on current, unlike the time lookup.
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
        /// Intentionally does nothing here. Entries are cleared only if Clear is called through the
        /// base type.
        /// </summary>
        public new void Clear()
        {
        }
    }
}
