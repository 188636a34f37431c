/*
 * Read-only collection of XMLTypeHistory entries for one parent object, built on DictionaryBase
 * and keyed by each entry's int StampVersion. Init sets the parent and, when the collection is
 * still empty, GetMembers asks Root.Data for the parent's history IDs. CreateMember then turns
 * each returned row into an entry. Lookups by position, time stamp and version walk the entries
 * through XMLTypeHistoriesEnumerator, which unwraps the DictionaryEntry values. Clear does
 * nothing, so loaded history stays in place.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;

namespace FendeZo
{

    [ComVisible(true),
		ClassInterface(ClassInterfaceType.AutoDual),
		Guid("258af29c-3efc-4de2-9ec8-67cd566e00e4"),
	Description("The history collection object for data type XMLType")]
    public class XMLTypeHistories : System.Collections.DictionaryBase
    {

        /// <summary>
        /// Points at this instance as IDictionary, which gives access to DictionaryBase's
        /// explicitly implemented Add and Contains.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

        // Internal Ctor.
        internal XMLTypeHistories(Root root)
        {
            m_diction = this;
            m_Root = root;
        }

        /// <summary>
        /// The range check prevents a false hit: 4294967301 (2^32 + 5) would wrap to 5 in an
        /// unchecked cast and match version 5, so out-of-range keys return false first.
        /// </summary>
        [ComVisibleAttribute(true)]
        [DispId(50000)]
        [Description("Tests if the member with the long/Key key is contained in this collection.")]
        public bool Contains(long key)
        {
            // Keys are int stamp versions, so a long key is looked up as the matching int key.
            return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
        }

        [ComVisibleAttribute(true)]
        [DispId(50001)]
        [Description("This method is empty and does nothing. It prevents from being executed.")]
        public void Clear()
        {
            // lock history does not allow changing history or refreshing history
        }

        [ComVisibleAttribute(true)]
        [DispId(50002)]
        [Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // A null Parent keeps the previous m_Parent. If none was set yet, GetMembers fails
                // on m_Parent and the error returns as COMTreeException.
                if (Parent != null)
                {
                    this.m_Parent = Parent;
                }
                this.InitializeCollection();
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        protected virtual bool InitializeCollection()
        {
            // Loads only when empty, so a second Init on a filled collection neither reloads nor
            // duplicates entries; the return value tells whether a load ran.
            if (this.Count == 0)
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
                // The parent is identified by its ObjectType and its Guid in uppercase.
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());                                

                foreach (DataRow dr in dt.Rows)
                {
                    XMLTypeHistory newOne = this.CreateMember(dr);
                    if (newOne != null)
                    {
                        this.AddMemberToCollection(newOne);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        internal void AddMemberToCollection(XMLTypeHistory Obj)
        {
            // A second row with the same StampVersion makes Add throw ArgumentException, which
            // stops GetMembers partway through.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }

        [ComVisibleAttribute(true)]
        [DispId(50010)]
        [Description("Returns a XMLTypeHistory by index. Returns null if no XMLTypeHistory with the given index was found.")]
        public XMLTypeHistory Item(int index)
        {
            Int32 Count = -1;
            XMLTypeHistory Result;

            XMLTypeHistories.XMLTypeHistoriesEnumerator Enumerator = this.GetEnumerator();
            while (Enumerator.MoveNext())
            {
                Count++;
                Result = Enumerator.Current;
                if (Count == index)
                {
                    return Result;
                }
            }
            return null;
        }

        private XMLTypeHistories.XMLTypeHistoriesEnumerator GetEnumerator()
        {
            return new XMLTypeHistories.XMLTypeHistoriesEnumerator(base.GetEnumerator());
        }

        [ComVisibleAttribute(true)]
        [DispId(50011)]
        [Description("Returns a XMLTypeHistory by time stamp.Returns null if no XMLTypeHistory with the correct timestamp was found.")]
        public XMLTypeHistory ItemByTime(DateTime Index)
        {
            return this.TimeStamp(Index);
        }

        /// <summary>
        /// Only an exact Equals match counts, and the first matching entry is returned.
        /// </summary>
        private XMLTypeHistory TimeStamp(DateTime TimeStamp)
        {
            XMLTypeHistory Result;
            XMLTypeHistories.XMLTypeHistoriesEnumerator Enumerator = this.GetEnumerator();
            while (Enumerator.MoveNext())
            {
                Result = Enumerator.Current;
                if (Result != null)
                {
                    if (Result.StampTime.Equals(TimeStamp))
                    {
                        return Result;
                    }
                }
            }
            return null;
        }

        [ComVisibleAttribute(true)]
        [DispId(50012)]
        [Description("Returns a XMLTypeHistory by version. Returns null if no XMLTypeHistory with the given version was found.")]
        public XMLTypeHistory GetHistoryByVersion(int Version)
        {
            XMLTypeHistory Result;
            XMLTypeHistories.XMLTypeHistoriesEnumerator Enumerator = this.GetEnumerator();
            while (Enumerator.MoveNext())
            {
                Result = Enumerator.Current;
                // Entries are never null here, because AddMemberToCollection reads StampVersion
                // from the object before adding it.
                if (Result.StampVersion == Version)
                {
                    return Result;
                }
            }
            return null;
        }

        //
        // protected internal
        //
        protected internal XMLTypeHistory CreateMember(DataRow dr)
        {
            // Only the stamp data from the ID row is applied here; the entry's other fields are
            // not filled by this class.
            XMLTypeHistory newHistory = new XMLTypeHistory(m_Root, m_Parent);
            if (newHistory != null)
            {
                newHistory.RefreshStamp(dr);
            }
            return newHistory;
        }

        public class XMLTypeHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public XMLTypeHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext() { return this.baseEnumerator.MoveNext(); }

            public XMLTypeHistory Current
            {
                get
                {
                    object item;
                    item = this.baseEnumerator.Current;
                    // DictionaryBase enumerates DictionaryEntry pairs, so the value is unwrapped
                    // before the cast to XMLTypeHistory.
                    return (XMLTypeHistory)((DictionaryEntry)item).Value;
                }
            }
            public void Reset() { this.baseEnumerator.Reset(); }
        }
    }
}
