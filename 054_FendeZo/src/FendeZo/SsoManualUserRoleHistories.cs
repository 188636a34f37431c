/*
 * Holds the version history of one parent object as SsoManualUserRoleHistory entries in a
 * DictionaryBase keyed by StampVersion. Init records the parent and, only while nothing is loaded
 * yet, creates one entry per row that Root.Data.SelectHistoryIDs returns for that parent's object
 * type and upper-cased identification. Callers then reach entries by zero-based position, by exact
 * stamp time or by version, each found by walking a typed wrapper around the dictionary
 * enumerator. The inherited Clear is hidden by an empty method when called through this type.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using System.Runtime.InteropServices;		
using AlnoLix.Tools.Log;			
using AlnoLix.ServerAPI.ServerAPIException;
  
namespace FendeZo
{
    /// <summary>
	/// The history collection object for data type SsoManualUserRole
	/// </summary>
    
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [Description("The history collection object for data type SsoManualUserRole")]
    [Guid("c3d7b902-7bc4-41d3-9e83-b2ecef1deba6")]
    [ComVisible(true)]


    public class SsoManualUserRoleHistories : System.Collections.DictionaryBase
    {
        /// <summary>
        /// Internal enumerator reflection for Generics
        /// </summary>
        public class SsoManualUserRoleHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public SsoManualUserRoleHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Each enumerated item is a DictionaryEntry, and Current returns only its Value cast
            /// to SsoManualUserRoleHistory.
            /// </summary>
            public SsoManualUserRoleHistory Current
            {
                get
                {
                    object res = baseEnumerator.Current;

                    DictionaryEntry entry = (DictionaryEntry)res;

                    return (SsoManualUserRoleHistory)entry.Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }

        /// <summary>
        /// The same instance seen as IDictionary, so additions run through DictionaryBase's
        /// IDictionary.Add and its OnValidate and OnInsert hooks.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        /// <summary>
        /// Assigned only in Init. The load in GetMembers and each created history depend on it, so
        /// a non-null parent must have been given at least once before loading.
        /// </summary>
        private DataObjectBase m_Parent;

        internal SsoManualUserRoleHistories(Root root)
            : base()
        {
            this.m_diction = this;
            this.m_Root = root;
        }

        /// <summary>
        /// Tests if the member with the long/Key key is contained in this collection.
        /// </summary>
        [DispId(50000), Description("Tests if the member with the long/Key key is contained in this collection.")]
        public bool Contains(long key)
        {
            // Only keys within the int range are looked up, as ints. For example, -3000000000
            // returns false at once rather than being truncated by the cast.
            return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
        }

        /// <summary>
        /// This method is empty and does nothing. It prevents from being executed.
        /// </summary>
        [DispId(50001), Description("This method is empty and does nothing. It prevents from being executed.")]
        public new void Clear()
        {
            // Prevents user to clear Historical Objects
        }

        /// <summary>
        /// Init the collection with the object related to the parent only
        /// </summary>
        [DispId(50002), Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // Passing null keeps whatever parent was set before, so the load still targets
                // that parent.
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
		    // A non-empty collection is never reloaded, which keeps repeated Init calls from
		    // adding duplicates. The return value is true only when a load was attempted.
		    if (this.Count == 0)
		    {
			    this.GetMembers();
			    return true;
		    }

		    return false;
	    }

	    private void GetMembers()
	    {
		    try
		    {
			    // Fetches history rows for the parent by its object type and its identification as
			    // an upper-case string. Each row becomes one added history entry.
			    DataTable table = this.m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(),this.m_Parent.Identification().ToString().ToUpper());
			    foreach (DataRow dr in table.Rows)
			    {
				    SsoManualUserRoleHistory newmember = this.CreateMember(dr);
				    if (newmember != null)
				    {
					    AddMemberToCollection(newmember);
				    }
			    }    
		    }
		    catch (Exception ex) 
		    {
			    throw ex;
		    }
	    }

        internal void AddMemberToCollection(SsoManualUserRoleHistory Obj)
        {
            // StampVersion is the dictionary key, so adding two entries with the same version
            // throws, since the hash table rejects duplicate keys.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Returns a SsoManualUserRoleHistory by index. Returns null if no SsoManualUserRoleHistory with the given index was found.
        /// </summary>
        [DispId(50010), Description("Returns a SsoManualUserRoleHistory by index. Returns null if no SsoManualUserRoleHistory with the given index was found.")]
        public SsoManualUserRoleHistory Item(int index)
        {
            // Counting starts before the first entry so the first visited one is position 0. Order
            // is the hash table's enumeration order, not version order, and an index past the end
            // returns null.
            int memindex = -1;
            SsoManualUserRoleHistory memb = null;

            SsoManualUserRoleHistoriesEnumerator enu = this.GetEnumerator();

            while (enu.MoveNext())
            {
                memindex++;
                memb = enu.Current;
                if (memindex == index) return memb;
            }

            return null;
        }

        /// <summary>
        /// Hides the base enumerator within this class so the scans get SsoManualUserRoleHistory
        /// objects directly.
        /// </summary>
        private new SsoManualUserRoleHistoriesEnumerator GetEnumerator()
        {
            return new SsoManualUserRoleHistoriesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Returns a SsoManualUserRoleHistory by time stamp.Returns null if no SsoManualUserRoleHistory with the correct timestamp was found.
        /// </summary>
        [DispId(50011), Description("Returns a SsoManualUserRoleHistory by time stamp.Returns null if no SsoManualUserRoleHistory with the correct timestamp was found.")]
        public SsoManualUserRoleHistory ItemByTime(DateTime Index)
        {
            return this.TimeStamp(Index);
        }

        private SsoManualUserRoleHistory TimeStamp(DateTime TimeStamp)
        {
            SsoManualUserRoleHistory memb = null;

            SsoManualUserRoleHistoriesEnumerator enu = this.GetEnumerator();

            while (enu.MoveNext())
            {
                memb = enu.Current;
                if (memb != null)
                {
                    // Matches only when the stamp time equals the argument to the tick, and null
                    // entries are passed over.
                    if (memb.StampTime.Equals(TimeStamp)) return memb;
                }
            }

            return null;
        }

        /// <summary>
        /// Returns a SsoManualUserRoleHistory by version. Returns null if no SsoManualUserRoleHistory with the given version was found.
        /// </summary>
        [DispId(50012), Description("Returns a SsoManualUserRoleHistory by version. Returns null if no SsoManualUserRoleHistory with the given version was found.")]
        public SsoManualUserRoleHistory GetHistoryByVersion(int Version)
        {
            SsoManualUserRoleHistory memb = null;

            SsoManualUserRoleHistoriesEnumerator enu = this.GetEnumerator();

            while (enu.MoveNext())
            {
                memb = enu.Current;
                // Walks the entries and returns the first whose StampVersion equals Version.
                if (memb.StampVersion == Version) return memb;
            }

            return null;
        }

        protected internal SsoManualUserRoleHistory CreateMember(DataRow dr)
        {
            // Each history shares this collection's root and parent, and RefreshStamp then loads
            // its values from the row.
            SsoManualUserRoleHistory newmemb =new SsoManualUserRoleHistory(this.m_Root, this.m_Parent);
            if (newmemb != null)
            {
                newmemb.RefreshStamp(dr);
            }
            return newmemb;
        }

    }
}
