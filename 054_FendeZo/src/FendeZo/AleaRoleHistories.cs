namespace FendeZo
{
    using AlnoLix.Tools;
    using System;
    using System.Data;

    using System.Runtime.InteropServices;
    using System.ComponentModel;
    using System.Diagnostics.CodeAnalysis;

    /// <summary>
    /// The history collection object for data type AleaRole
    /// </summary>
    [ClassInterface(ClassInterfaceType.AutoDual), Guid("d35914d6-536f-41cf-9640-47085d4d10a0"),
    Description("The history collection object for data type AleaRole"), ComVisible(true)]
    public class AleaRoleHistories : System.Collections.DictionaryBase
    {
        /// <summary>
        /// This holds the same instance viewed as IDictionary, so that entries go through
        /// DictionaryBase's explicit dictionary members.
        /// </summary>
        System.Collections.IDictionary m_diction;
        Root m_Root;
        DataObjectBase m_Parent;

        /// <summary>
        /// No parent is set here; Init has to provide one before the history can be loaded.
        /// </summary>
        internal AleaRoleHistories(Root root)
        {
            m_diction = this;
            m_Root = root;
        }

        /// <summary>
        /// Tests if the member with the long/Key key is contained in this collection.
        /// </summary>
        [DispId(50000), Description("Tests if the member with the long/Key key is contained in this collection.")]
        public bool Contains(long key)
        {
            // Keys are int stamp versions, so a long key is looked up as the matching int key.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }

        ///<summary>
        /// This method is empty and does nothing. It prevents from being executed.         
        ///</summary>
        [DispId(50001), Description("This method is empty and does nothing. It prevents from being executed.")]
        public void Clear()
        {
        }

        /// <summary>
        /// Init the collection with the object related to the parent only
        /// </summary>
        [DispId(50002), Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // A null Parent keeps the previous parent; if none was ever set, loading fails on
                // m_Parent.
                if (Parent != null)
                    m_Parent = Parent;
                InitializeCollection();
            }
            catch (Exception e)
            {
                throw new COMTreeException(e);
            }
        }

        /// <summary>
        /// Initializes the Collection.
        /// </summary>
        protected virtual bool InitializeCollection()
        {
            // Members load only when the collection is empty, so calling Init again does not
            // reload or add duplicates.
            if (Count == 0)
            {
                GetMembers();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Retrieves all members.   
        /// </summary>
        ///  <exception cref="DWException">DWException</exception>  
        private void GetMembers()
        {
            try
            {
                // All history rows are read for the parent's object type and its identification in
                // upper case.
                System.Data.DataTable DT = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),
                        m_Parent.Identification().ToString().ToUpper());
                AleaRoleHistory history;
                foreach (DataRow dr in DT.Rows)
                {
                    history = CreateMember(dr);
                    if (history != null)
                    {
                        AddMemberToCollection(history);
                    }
                }
            }
            catch (System.Exception e)
            {
                // Rethrowing with throw e resets the stack trace to this point.
                throw e;
            }
        }

        internal void AddMemberToCollection(AleaRoleHistory Obj)
        {
            // Entries are keyed by StampVersion; two rows with the same version make Add throw an
            // ArgumentException.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Returns a AleaRoleHistory by index. Returns null if no AleaRoleHistory with the given index was found.
        /// </summary>
        [DispId(50010), Description("Returns a AleaRoleHistory by index. Returns null if no AleaRoleHistory with the given index was found.")]
        public AleaRoleHistory Item(int index)
        {
            // The index is zero-based, counted over the dictionary's enumeration order, which is
            // not sorted by version; out of range, negative included, returns null.
            int i = -1;
            AleaRoleHistory history = null;
            AleaRoleHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                i++;
                history = enumerator.Current;
                if (i == index)
                {
                    return history;
                }
            }
            return null;
        }

        private AleaRoleHistoriesEnumerator GetEnumerator()
        {
            return new AleaRoleHistoriesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Returns a AleaRoleHistory by time stamp.Returns null if no AleaRoleHistory with the correct timestamp was found.
        /// </summary>
        [DispId(50011), Description("Returns a AleaRoleHistory by time stamp.Returns null if no AleaRoleHistory with the correct timestamp was found.")]
        public AleaRoleHistory ItemByTime(System.DateTime Index)
        {
            return TimeStamp(Index);
        }

        private AleaRoleHistory TimeStamp(System.DateTime TimeStamp)
        {
            AleaRoleHistory history = null;
            AleaRoleHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                history = enumerator.Current;
                if (history != null)
                {
                    // Note: Equals does compare the dates in ticks only, ToLongDateString looks only for the date,
                    // ToLongTimeString for the time.
                    if (history.StampTime.Equals(TimeStamp))
                    {
                        return history;
                    }
                }

            }
            return null;
        }

        /// <summary>
        /// Returns a AleaRoleHistory by version. Returns null if no AleaRoleHistory with the given version was found.
        /// </summary>
        [DispId(50012), Description("Returns a AleaRoleHistory by version. Returns null if no AleaRoleHistory with the given version was found.")]
        public AleaRoleHistory GetHistoryByVersion(int Version)
        {
            AleaRoleHistory history = null;
            AleaRoleHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                history = enumerator.Current;
                // A null entry would throw here, unlike in the time-stamp search, which skips null
                // entries.
                if (history.StampVersion == Version)
                {
          return history;
        }
      }
      return null;
    }

    protected internal AleaRoleHistory CreateMember(DataRow dr)
    {
      // The object is never null after new; the check below is always true.
      AleaRoleHistory obj = new AleaRoleHistory(m_Root, m_Parent);
      if (obj != null)
      {
        obj.RefreshStamp(dr);
      }
      return obj;
    }

    /// <summary>
    /// Unwraps each DictionaryEntry to its AleaRoleHistory value, so Current throws before the
    /// first MoveNext.
    /// </summary>
    public class AleaRoleHistoriesEnumerator
    {
      System.Collections.IEnumerator baseEnumerator;

      public AleaRoleHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
      {
        baseEnumerator = baseEnum;
      }

      public bool MoveNext()
      {
        return baseEnumerator.MoveNext();
      }

      public AleaRoleHistory Current
      {
        get
        {
          object obj = baseEnumerator.Current;
          return (AleaRoleHistory)((System.Collections.DictionaryEntry)obj).Value;
        }
      }

      public void Reset()
      {
        baseEnumerator.Reset();
      }
    }
  }
}
