/*
 * Holds the stored versions of one parent object as SsoProviderHistory entries in a
 * DictionaryBase, keyed by their int StampVersion. Init stores the root and parent and then loads
 * the collection only if it is still empty. Loading asks the root's data layer for history rows by
 * parent type and upper-cased parent ID, and builds each entry through the factory and
 * RefreshStamp. Entries can be found by position, by exact stamp time or by version; each of these
 * lookups scans the entries in enumeration order.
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
    #region SsoProviderHistories
    public class SsoProviderHistories : System.Collections.DictionaryBase
    {
        #region Class members
        /// <summary>
        /// m_diction points at this instance, so adds and lookups go through DictionaryBase's own
        /// IDictionary implementation.
        /// </summary>
        private System.Collections.IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
        #endregion

        #region Constructors and Destructors

        internal SsoProviderHistories()
        {
            m_diction = this;
        }

        /// <summary>
        /// Keys are int stamp versions, so a long key is looked up as the matching int key.
        /// </summary>
        public bool Contains(long key)
        {
            // Out-of-range values are rejected before the cast, so the cast cannot wrap. For
            // example, 5L checks int key 5, while 2147483648L returns false.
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
            // A null Parent keeps any earlier parent, but loading then needs m_Parent to be set.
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
            // A populated collection is not reloaded, and the method returns false. The method
            // returns true after loading into an empty collection, even if no rows came back.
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
                // The parent's identification is passed as upper-case text.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                SsoProviderHistory t;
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
        internal void AddMemberToCollection( SsoProviderHistory Obj)
        {

            // Entries are keyed by StampVersion, so two rows with the same version make Add throw
            // an ArgumentException.
            m_diction.Add(Obj.StampVersion, Obj);

        }


        public SsoProviderHistory  this[int index]
        {
            get
            {
                // The position is counted along the dictionary's enumeration, not by version;
                // starting at -1 makes the first entry position 0.
                int count = -1 ;
                SsoProviderHistory o = null;
                SsoProviderHistoriesEnumerator e = GetEnumerator();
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

        private SsoProviderHistoriesEnumerator GetEnumerator()
        {
            return new SsoProviderHistoriesEnumerator(base.GetEnumerator());
        }




        public SsoProviderHistory  this[System.DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }

        private SsoProviderHistory TimeStamp(System.DateTime TimeStamp)
        {
            SsoProviderHistory o = null;
            SsoProviderHistoriesEnumerator e = GetEnumerator();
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
        /// Gets the ssoProviderHistory matching the specified Version.
        /// </summary>
        /// <param name="Version">the ssoProviderHistory version indicator</param>
        public SsoProviderHistory GetHistoryByVersion(int Version)
        {
            SsoProviderHistory o = null;
            SsoProviderHistoriesEnumerator e = GetEnumerator();
            while (e.MoveNext())
            {
                o = e.Current;
                // This is a linear scan over the entries for the first one with the given version.
                if (o.StampVersion==Version)
                {
                    return o ;
                }
            }
            return null;
        }

        protected internal SsoProviderHistory  CreateMember(System.Data.DataRow dr)
        {
            SsoProviderHistory obj = null;
            // A null factory result is not filled, and it is skipped by GetMembers.
            obj = m_Root.Factory.CreateSsoProviderHistory(m_Root, m_Parent);

            if (obj != null)
                obj.RefreshStamp (dr);

            return obj;
        }
        #endregion
        #region "Enumerator"
        public class SsoProviderHistoriesEnumerator
        {
            IEnumerator baseEnumerator;

            public SsoProviderHistoriesEnumerator(IEnumerator baseEnum)
            {

                this.baseEnumerator = baseEnum;

            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public SsoProviderHistory  Current
            {

                get
                {
                    object current = this.baseEnumerator.Current;
                    // DictionaryBase yields DictionaryEntry items; Value is the history entry.
                    return (SsoProviderHistory)((System.Collections.DictionaryEntry)current).Value;
                }
            }



            public void Reset()
            {

                this.baseEnumerator.Reset();
            }

        }
        #endregion
    }
    #endregion //SsoProviderHistories


}
