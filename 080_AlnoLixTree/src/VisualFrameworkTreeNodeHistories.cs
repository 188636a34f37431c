/*
 * Holds the stored versions of one parent object as VisualFrameworkTreeNodeHistory entries in a
 * DictionaryBase, keyed by their int StampVersion. Init records the root and parent and triggers
 * loading only while the collection is empty. Loading requests history rows for the parent's type
 * and upper-cased ID from the root's data layer. Each row then becomes an entry through the
 * factory and RefreshStamp. Lookups by position, by stamp time or by version each walk the entries
 * in enumeration order and return null when nothing matches.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.Tools.Cryptographics;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    #region VisualFrameworkTreeNodeHistories
    public class VisualFrameworkTreeNodeHistories : System.Collections.DictionaryBase
    {
        #region Class members
        /// <summary>
        /// Set to this, so storage goes through DictionaryBase's IDictionary implementation.
        /// </summary>
        private System.Collections.IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
        #endregion

        #region Constructors and Destructors

        internal VisualFrameworkTreeNodeHistories()
        {
            m_diction = this;
        }

        /// <summary>
        /// Keys are int stamp versions, so a long key is looked up as the matching int key.
        /// </summary>
        public bool Contains(long key)
        {
            // The range check runs before the cast, so oversized values cannot wrap. For example,
            // 7L looks up key 7, and -2147483649L returns false.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }
        public void Clear()
        {

        }
        #endregion

        #region  Initializing
        /// <summary>
        /// Sets the Root and the Parent of the collection
        /// </summary>
        /// <param name="root">The root the collection belongs to</param>
        /// <param name="Parent">The parent the collection belongs to</param>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            // Passing null leaves the previous parent in place. Loading then uses whatever
            // m_Parent holds, which must not be null.
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }
        #endregion //Initializing


        #region Members

        /// <summary>
        /// Initializing the collection
        /// </summary>
        /// <returns>true if member is successfully getted</returns>
        protected virtual bool InitializeCollection()
        {
            // Returns true after loading into an empty collection, whatever the number of rows; it
            // returns false without reloading if entries already exist.
            if (Count == 0)
            {
                GetMembers();
                return true;
            }
            return false;
        }

        private void GetMembers()
        {
            try
            {
                // History rows are selected by the parent's object type and its identification as
                // upper-case text.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                VisualFrameworkTreeNodeHistory t;
                foreach (DataRow dr in dt.Rows)
                {
                    //Construct the display object depending on the classname
                    t = CreateMember(dr);
                    if (t != null)
                        AddMemberToCollection( t);
                }
            }
            catch (System.Exception exc)
            {
                throw exc;
            }
        }
        internal void AddMemberToCollection( VisualFrameworkTreeNodeHistory Obj)
        {

            // StampVersion is the key, so a repeated version throws an ArgumentException and ends
            // the load.
            m_diction.Add(Obj.StampVersion, Obj);

        }


        public VisualFrameworkTreeNodeHistory  this[int index]
        {
            get
            {
                // The index counts positions in the dictionary's enumeration order, starting from
                // 0; it does not select by version.
                int count = -1 ;
                VisualFrameworkTreeNodeHistory o = null;
                VisualFrameworkTreeNodeHistoriesEnumerator e = GetEnumerator();
                while (e.MoveNext())
                {
                    count++;
                    o = e.Current;
                    if (count == index)
                        return o;
                }
                return null;
            }
        }

        private VisualFrameworkTreeNodeHistoriesEnumerator GetEnumerator()
        {
            return new VisualFrameworkTreeNodeHistoriesEnumerator(base.GetEnumerator());
        }




        public VisualFrameworkTreeNodeHistory  this[System.DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }

        private VisualFrameworkTreeNodeHistory TimeStamp(System.DateTime TimeStamp)
        {
            VisualFrameworkTreeNodeHistory o = null;
            VisualFrameworkTreeNodeHistoriesEnumerator e = GetEnumerator();
            while (e.MoveNext())
            {
                o = e.Current;
                if (o!=null)
                    if(o.StampTime.Equals ( TimeStamp))
                    {
                        return o ;
                    }
            }
            return null;
        }
        /// <summary>
        /// Gets the VisualFrameworkTreeNodeHistory matching the specified Version.
        /// </summary>
        /// <param name="Version">the VisualFrameworkTreeNodeHistory version indicator</param>
        public VisualFrameworkTreeNodeHistory GetHistoryByVersion(int Version)
        {
            VisualFrameworkTreeNodeHistory o = null;
            VisualFrameworkTreeNodeHistoriesEnumerator e = GetEnumerator();
            while (e.MoveNext())
            {
                o = e.Current;
                // This is a sequential search by version, and it returns the first match.
                if (o.StampVersion==Version)
                {
                    return o ;
                }
            }
            return null;
        }

        protected internal VisualFrameworkTreeNodeHistory  CreateMember(System.Data.DataRow dr)
        {
            VisualFrameworkTreeNodeHistory obj = null;
            // The factory builds each entry for this root and parent; a null result is left
            // unfilled and is not added.
            obj = m_Root.Factory.CreateVisualFrameworkTreeNodeHistory(m_Root, m_Parent);

            if (obj != null)
                obj.RefreshStamp (dr);

            return obj;
        }
        #endregion
        #region "Enumerator"
        public class VisualFrameworkTreeNodeHistoriesEnumerator
        {
            IEnumerator baseEnumerator;

            public VisualFrameworkTreeNodeHistoriesEnumerator(IEnumerator baseEnum)
            {

                this.baseEnumerator = baseEnum;

            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public VisualFrameworkTreeNodeHistory  Current
            {

                get
                {
                    object current = this.baseEnumerator.Current;
                    // Each enumerated item is a DictionaryEntry; the cast takes its Value.
                    return (VisualFrameworkTreeNodeHistory)((System.Collections.DictionaryEntry)current).Value;
                }
            }



            public void Reset()
            {

                this.baseEnumerator.Reset();
            }

        }
        #endregion
    }
    #endregion //VisualFrameworkTreeNodeHistories


}
