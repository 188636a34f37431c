using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.LogAPI;



namespace AlnoLix.Tree
{
    /// <summary>
    /// ApplicationBookingStoreRolePermissionHistories class
    /// </summary>
    public class ApplicationBookingStoreRolePermissionHistories : DictionaryBase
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

		internal ApplicationBookingStoreRolePermissionHistories()
		{
			m_diction = this;
		}

	#endregion



        /// <summary>
        /// A null Parent does not reset m_Parent. InitializeCollection then decides whether to
        /// load.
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
                // The parent id is sent in upper case. One history row becomes one member.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                ApplicationBookingStoreRolePermissionHistory obj;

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
                // The rethrow resets the exception's stack trace.
                throw e;
            }
        }



        /// <summary>
        /// This method adds a member to the collection.
        /// </summary>
        /// <param name="Obj">Member object.</param>
        internal void AddMemberToCollection(ApplicationBookingStoreRolePermissionHistory Obj)
        {
            // A duplicate version throws, and the rows before it stay loaded.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }



        public class ApplicationBookingStoreRolePermissionHistoriesEnumerator {
    #region members

		private System.Collections.IEnumerator baseEnumerator;

	#endregion

			public ApplicationBookingStoreRolePermissionHistoriesEnumerator (System.Collections.IEnumerator baseEnum)
		{
			this.baseEnumerator = baseEnum;
		}

		public bool MoveNext ()
		{
			return this.baseEnumerator.MoveNext ();
		}
		public ApplicationBookingStoreRolePermissionHistory Current
		{
			get
			{
				object obj = baseEnumerator.Current;
				return (ApplicationBookingStoreRolePermissionHistory)((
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
        protected internal ApplicationBookingStoreRolePermissionHistory CreateMember(DataRow dr)
        {
           ApplicationBookingStoreRolePermissionHistory obj = m_Root.Factory.CreateApplicationBookingStoreRolePermissionHistory(m_Root, m_Parent);
            if (obj != null)
            {
                obj.RefreshStamp(dr);
            }
            return obj;
        }

    /// <summary>
	/// This indexer property supports the access to the objects in the collection through their index, meaning that the first member added has the index 0, the second 1, etc.
    /// </summary>
        public ApplicationBookingStoreRolePermissionHistory this[int index] {
            // Position is the hash table enumeration order. An index out of range returns null.
            get {
                int count = -1; // count will start at 0 when the loop below starts.
                ApplicationBookingStoreRolePermissionHistory current = null;
                ApplicationBookingStoreRolePermissionHistories.ApplicationBookingStoreRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator ();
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

		private ApplicationBookingStoreRolePermissionHistories.ApplicationBookingStoreRolePermissionHistoriesEnumerator GetEnumerator ()
		{
			return new ApplicationBookingStoreRolePermissionHistories.ApplicationBookingStoreRolePermissionHistoriesEnumerator (base.GetEnumerator ());
		}

	/// <summary>
	/// This indexer property supports the access to the History of an object.
	/// </summary>
    /// <param name="Index">StampTime</param>
		public ApplicationBookingStoreRolePermissionHistory this[DateTime Index]
		{
			get
			{
			return (TimeStamp(Index));
			}
		}
		/// <summary>Finds the HistoryObject from the StampTime. (-list TimeStamp)</summary>
		/// <param name="TimeStamp">StampTime</param>

		private ApplicationBookingStoreRolePermissionHistory TimeStamp(DateTime TimeStamp)
		{

			ApplicationBookingStoreRolePermissionHistory current = null;
			ApplicationBookingStoreRolePermissionHistories.ApplicationBookingStoreRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator ();
			while (enumerator.MoveNext ())
			{
			current = enumerator.Current;
			if (current != null)
				{
				// The DateTime comparison is exact to the tick.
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
		public ApplicationBookingStoreRolePermissionHistory GetHistoryByVersion (Int32 Version)
		{
			ApplicationBookingStoreRolePermissionHistory current = null;
			ApplicationBookingStoreRolePermissionHistories.ApplicationBookingStoreRolePermissionHistoriesEnumerator enumerator = this.GetEnumerator ();
			while (enumerator.MoveNext ())
			{
			current = enumerator.Current;
			// current is used without a null check here.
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
        /// Does nothing on purpose through this type. The base Clear is reached only through a base
        /// reference.
        /// </summary>
        public new void Clear()
        {
        }
    }
}
