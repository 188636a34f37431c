/*
 * Holds the history versions of one parent object, keyed by stamp version, with lookups by
 * position, exact stamp time or version number. Init records the root and the parent, and only
 * when nothing is loaded yet does GetMembers query the parent's history ids and build one member
 * per row through the root's factory. m_diction refers to the DictionaryBase itself, so members
 * live in its inner hashtable, and every enumeration follows hash order rather than version order.
 * All lookups are linear walks over that enumeration.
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
    public class ReportingBookUserPermissionHistories  : DictionaryBase
    {
        System.Collections.IDictionary m_diction;
        /// <summary>
        /// Init sets these two fields; GetMembers and CreateMember read both.
        /// </summary>
        Root m_Root;
        DataObjectBase m_Parent;

        internal ReportingBookUserPermissionHistories()
        {
            // Pointing m_diction at this object routes every add through the IDictionary interface
            // of DictionaryBase.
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
            // The root is replaced on each call, while a null Parent leaves any earlier parent in
            // place.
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
            // Loading runs only when the collection is empty, so a later Init on a filled
            // collection loads nothing; true means a load ran.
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
                // The parent's object type and the upper-cased text of its id select the rows, so
                // m_Parent must be set by this point.
                DataTable data = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());

                ReportingBookUserPermissionHistory member;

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

        internal void AddMemberToCollection(ReportingBookUserPermissionHistory Obj)
        {
            // StampVersion is the key, so two members with the same version make the hashtable
            // throw ArgumentException and end the load.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary/>
        public ReportingBookUserPermissionHistory this[int index]
        {
            get
            {
                // Position counts along hashtable order: index 0 is the first member the
                // enumerator yields, and an index below zero or past the last member returns null.
                int count = -1;
                ReportingBookUserPermissionHistory member = null;

                ReportingBookUserPermissionHistoriesEnumerator enumerator = GetEnumerator();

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
        private ReportingBookUserPermissionHistoriesEnumerator GetEnumerator()
        {
            return new ReportingBookUserPermissionHistoriesEnumerator(base.GetEnumerator());
        }

        /// <summary/>
        public ReportingBookUserPermissionHistory this[DateTime Index]
        {
            get
            {
                return (TimeStamp(Index));
            }
        }

        private ReportingBookUserPermissionHistory TimeStamp(DateTime TimeStamp)
        {
            ReportingBookUserPermissionHistory member = null;

            ReportingBookUserPermissionHistoriesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                if (member != null)
                {
                    // The stamp time must equal the argument to the tick; the first matching
                    // member wins.
                    if (member.StampTime.Equals(TimeStamp))
                    {
                        return (member);
                    }
                }
            }

            return null;
        }

        public ReportingBookUserPermissionHistory GetHistoryByVersion(int Version)
        {
            ReportingBookUserPermissionHistory member = null;

            ReportingBookUserPermissionHistoriesEnumerator enumerator = GetEnumerator();

            while (enumerator.MoveNext())
            {
                member = enumerator.Current;

                // Each member's StampVersion is compared with the requested version; null comes
                // back if none matches.
                if (member.StampVersion == Version)
                {
                    return (member);
                }
            }

            return null;
        }

        protected internal ReportingBookUserPermissionHistory CreateMember(DataRow dr)
        {
            // The new member is built from the root and parent and gets its stamp from the row
            // through RefreshStamp; a null member is returned as is, and GetMembers skips it.
            ReportingBookUserPermissionHistory member = m_Root.Factory.CreateReportingBookUserPermissionHistory(m_Root,m_Parent);

            if (member != null)
            {
                member.RefreshStamp(dr);
            }

            return member;
        }

        /// <summary/>
        public class ReportingBookUserPermissionHistoriesEnumerator
        {
            IEnumerator baseEnumerator;

            /// <summary/>
            public ReportingBookUserPermissionHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary/>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary/>
            public ReportingBookUserPermissionHistory Current
            {
                get
                {
                    var current = baseEnumerator.Current;
                    // Hashtable items arrive as DictionaryEntry values, and Value holds the
                    // history member.
                    return (ReportingBookUserPermissionHistory)((DictionaryEntry)current).Value;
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
