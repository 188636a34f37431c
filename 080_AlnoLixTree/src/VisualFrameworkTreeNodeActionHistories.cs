/*
 * Gathers the stored history versions of one parent object under their stamp versions and serves
 * lookups by position, stamp time or version. Init stores the root and the parent. If the
 * collection holds nothing yet, GetMembers then reads the parent's history ids from the root's
 * data layer and builds one member per row through the factory. The collection stores members in
 * itself, since m_diction is this DictionaryBase with its inner hashtable, so enumeration follows
 * hash order. Each lookup is a linear walk over that order.
 */
#region

using System;
using System.Collections;
using System.Data;

using AlnoLix.ServerAPI.Database;

using AlnoLix.Tools.Log;

#endregion

namespace AlnoLix.Tree
{
    /// <summary/>
    public class VisualFrameworkTreeNodeActionHistories  : DictionaryBase
    {
        System.Collections.IDictionary m_diction;
        /// <summary>
        /// Only Init assigns the root and the parent, and both must be set before GetMembers or
        /// CreateMember runs.
        /// </summary>
        Root m_Root;
        DataObjectBase m_Parent;

        internal VisualFrameworkTreeNodeActionHistories()
        {
            // Storing this in m_diction makes adds go through the IDictionary interface of
            // DictionaryBase into its hashtable.
            m_diction = this;
        }

        /// <summary/>
        public bool Contains(long key)
        {
            // Keys are int stamp versions, so a long key is looked up as the matching int key.
            return (key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key));
        }

        /// <summary/>
        public new void Clear()
        {

        }

        /// <summary/>
        public void Init(Root root,DataObjectBase Parent)
        {
            // Each call replaces the root, but a null Parent keeps the parent from an earlier
            // call.
            m_Root = root;
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }

        /// <summary/>
        protected virtual bool InitializeCollection()
        {
            // A load happens only on an empty collection, so repeating Init on a filled one has no
            // effect; the result says whether members were loaded.
            if (this.Count == 0)
            {
                GetMembers();
                return true;
            }
            else
            {
                return false;
            }
        }

        private void GetMembers()
        {
            try
            {
                // Rows are selected by the parent's object type and the upper-case string of its
                // id, which needs m_Parent to be set.
                DataTable data = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());

                VisualFrameworkTreeNodeActionHistory member;

                foreach (DataRow dr in data.Rows)
                {
                    member = CreateMember(dr);

                    if (member != null)
                    {
                        AddMemberToCollection(member);
                    }
                }
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        internal void AddMemberToCollection(VisualFrameworkTreeNodeActionHistory Obj)
        {
            // The stamp version is the hashtable key, so a duplicate version throws
            // ArgumentException and aborts the load.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary/>
        public VisualFrameworkTreeNodeActionHistory this[int index]
        {
            get
            {
                // The index is counted along hashtable order, so index 1 is the second member
                // yielded; indexes below zero or beyond the count return null.
                int count = -1;
                VisualFrameworkTreeNodeActionHistory member = null;

                VisualFrameworkTreeNodeActionHistoriesEnumerator enumerator = GetEnumerator();

                while (enumerator.MoveNext())
                {
                    count++;
                    member = enumerator.Current;

                    if (count == index)
                    {
                        return (member);
                    }
                }


                return null;
            }
        }

        /// <summary/>
        private VisualFrameworkTreeNodeActionHistoriesEnumerator GetEnumerator()
        {
            return new VisualFrameworkTreeNodeActionHistoriesEnumerator(base.GetEnumerator());
        }

        /// <summary/>
        public VisualFrameworkTreeNodeActionHistory this[DateTime Index]
        {
            get
            {
                return (TimeStamp(Index));
            }
        }

        private VisualFrameworkTreeNodeActionHistory TimeStamp(DateTime TimeStamp)
        {
            VisualFrameworkTreeNodeActionHistory member = null;

            VisualFrameworkTreeNodeActionHistoriesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                if (member != null)
                {
                    // Only a stamp time equal to the argument to the tick matches, and the first
                    // such member is returned.
                    if (member.StampTime.Equals(TimeStamp))
                    {
                        return (member);
                    }
                }
            }

            return null;
        }

        public VisualFrameworkTreeNodeActionHistory GetHistoryByVersion(int Version)
        {
            VisualFrameworkTreeNodeActionHistory member = null;

            VisualFrameworkTreeNodeActionHistoriesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                // Compares each member's StampVersion with the requested version and returns null
                // when none is equal.
                if (member.StampVersion == Version)
                {
                    return (member);
                }
            }

            return null;
        }

        protected internal VisualFrameworkTreeNodeActionHistory CreateMember(DataRow dr)
        {
            // The factory receives the root and the parent, and RefreshStamp fills the member's
            // stamp from the row; a null from the factory is returned unchanged, and GetMembers
            // skips it.
            VisualFrameworkTreeNodeActionHistory member = m_Root.Factory.CreateVisualFrameworkTreeNodeActionHistory(m_Root,m_Parent);

            if (member != null)
            {
                member.RefreshStamp(dr);
            }

            return member;
        }

        /// <summary/>
        public class VisualFrameworkTreeNodeActionHistoriesEnumerator
        {
            IEnumerator baseEnumerator;

            /// <summary/>
            public VisualFrameworkTreeNodeActionHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary/>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary/>
            public VisualFrameworkTreeNodeActionHistory Current
            {
                get
                {
                    var current = baseEnumerator.Current;
                    // Each hashtable item is a DictionaryEntry, and its Value holds the history
                    // member.
                    return (VisualFrameworkTreeNodeActionHistory)((DictionaryEntry)current).Value;
                }
            }

            /// <summary/>
            public void Reset()
            {
                baseEnumerator.Reset();
            }


        }


      }
    }
