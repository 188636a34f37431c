/*
 * Holds the version history of one parent object as SsoManualUserPropertyValueHistory entries in a
 * DictionaryBase keyed by StampVersion. Init sets the parent and, only while the collection is
 * empty, loads one entry per row that Root.Data.SelectHistoryIDs returns for the parent's type and
 * upper-cased identification. Entries are then found by zero-based position, by exact stamp time
 * or by version, each through a linear scan with a typed wrapper around the dictionary enumerator.
 * An empty Clear hides the inherited one for callers using this type.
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
	/// The history collection object for data type SsoManualUserPropertyValue
	/// </summary>
    [Guid("d37faf33-379a-42ce-a002-20d8dc6e51f3")]
    [Description("The history collection object for data type SsoManualUserPropertyValue")]
    [ClassInterface(ClassInterfaceType.AutoDual)]  
    [ComVisible(true)] 

    public class SsoManualUserPropertyValueHistories : System.Collections.DictionaryBase
	{
        /// <summary>
        /// Internal enumerator reflection for Generics
        /// </summary>
        public class SsoManualUserPropertyValueHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public SsoManualUserPropertyValueHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
    
    	    public bool MoveNext()
    	    {
    		    return this.baseEnumerator.MoveNext();
    	    }

            /// <summary>
            /// The base enumeration yields DictionaryEntry pairs, and only the Value, the history
            /// object, is handed out.
            /// </summary>
            public SsoManualUserPropertyValueHistory Current
    	    {
    		    get
    		    {
    			    object res = this.baseEnumerator.Current;

    			    DictionaryEntry entry = (DictionaryEntry)res;

                    return (SsoManualUserPropertyValueHistory)entry.Value;
    		    }
    	    }

    	    public void Reset()
    	    {
    		    this.baseEnumerator.Reset();
    	    }
        } 

		/// <summary>
		/// Refers to this instance through its IDictionary interface, so adds go through
		/// DictionaryBase's IDictionary.Add with its OnValidate and OnInsert hooks.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		/// <summary>
		/// Set only by Init. GetMembers and CreateMember read it, so Init must have received a
		/// non-null parent at least once before a load.
		/// </summary>
		private DataObjectBase m_Parent;

		internal SsoManualUserPropertyValueHistories(Root root) : base()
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
			// The key is looked up as an int after a range test. A long outside the int range,
			// such as 5000000000, answers false without a lookup instead of wrapping on the cast.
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
                // A null Parent keeps the previously set parent, so Init(null) loads for the
                // existing one.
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
		    // Loading happens only while the collection is empty, so repeated Init calls add
		    // nothing. The return value tells whether a load was attempted.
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
			    // Asks the data layer for the parent's history rows by object type and upper-cased
			    // identification string, then creates and adds one history entry per row.
			    DataTable table = this.m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(),this.m_Parent.Identification().ToString().ToUpper());
			    foreach (DataRow dr in table.Rows)
			    {
				    SsoManualUserPropertyValueHistory newmember = this.CreateMember(dr);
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

        internal void AddMemberToCollection(SsoManualUserPropertyValueHistory Obj) 
		{
			// Entries are keyed by StampVersion, and a second entry with the same version makes
			// Add throw because the underlying hash table allows no duplicate keys.
			this.m_diction.Add(Obj.StampVersion, Obj);
		}

        /// <summary>
        /// Returns a SsoManualUserPropertyValueHistory by index. Returns null if no SsoManualUserPropertyValueHistory with the given index was found.
        /// </summary>
        [DispId(50010), Description("Returns a SsoManualUserPropertyValueHistory by index. Returns null if no SsoManualUserPropertyValueHistory with the given index was found.")]
        public SsoManualUserPropertyValueHistory Item(int index)
		{
			// Positions count from 0 in the hash table's enumeration order, which need not follow
			// version order. An index at or beyond the count gives null.
			int memindex = -1;
            SsoManualUserPropertyValueHistory memb = null;

            SsoManualUserPropertyValueHistoriesEnumerator enu = this.GetEnumerator();

			while(enu.MoveNext())
			{
				memindex++;
				memb = enu.Current;
				if(memindex == index) return memb;
			}

			return null;
		}

        /// <summary>
        /// Hides the base GetEnumerator inside this class so the loops receive typed history
        /// objects instead of DictionaryEntry values.
        /// </summary>
        private new SsoManualUserPropertyValueHistoriesEnumerator GetEnumerator()
        {
            return new SsoManualUserPropertyValueHistoriesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Returns a SsoManualUserPropertyValueHistory by time stamp.Returns null if no SsoManualUserPropertyValueHistory with the correct timestamp was found.
        /// </summary>
        [DispId(50011), Description("Returns a SsoManualUserPropertyValueHistory by time stamp.Returns null if no SsoManualUserPropertyValueHistory with the correct timestamp was found.")]
        public SsoManualUserPropertyValueHistory ItemByTime(DateTime Index) 
		{
			return this.TimeStamp(Index);
		}

		private SsoManualUserPropertyValueHistory TimeStamp(DateTime TimeStamp)
		{
			SsoManualUserPropertyValueHistory memb = null;

            SsoManualUserPropertyValueHistoriesEnumerator enu = this.GetEnumerator();

			while(enu.MoveNext())
			{
				memb = enu.Current;
				if(memb != null)
				{
					// DateTime.Equals compares ticks exactly, so a time that differs by even one
					// tick finds nothing. Null entries are skipped.
					if(memb.StampTime.Equals(TimeStamp)) return memb;
				}
			}

			return null;
		}

        /// <summary>
        /// Returns a SsoManualUserPropertyValueHistory by version. Returns null if no SsoManualUserPropertyValueHistory with the given version was found.
        /// </summary>
        [DispId(50012), Description("Returns a SsoManualUserPropertyValueHistory by version. Returns null if no SsoManualUserPropertyValueHistory with the given version was found.")]
        public SsoManualUserPropertyValueHistory GetHistoryByVersion(int Version)
		{
			SsoManualUserPropertyValueHistory memb = null;

            SsoManualUserPropertyValueHistoriesEnumerator enu = this.GetEnumerator();

            while (enu.MoveNext())
			{
				memb = enu.Current;
				// Compares StampVersion entry by entry and returns the first match.
				if(memb.StampVersion == Version) return memb;
			}

			return null;
		}

        protected internal SsoManualUserPropertyValueHistory CreateMember(DataRow dr)
        {
            // The new history is tied to the shared root and the current parent, and RefreshStamp
            // fills it from the row.
            SsoManualUserPropertyValueHistory newmemb = new SsoManualUserPropertyValueHistory(this.m_Root, this.m_Parent);
			
			if (newmemb != null)
			{
                newmemb.RefreshStamp(dr);
			}

			return newmemb;
		}
	}
}
