using System;
using System.Collections;
using System.ComponentModel;
using System.Data;
using System.Runtime.InteropServices;
using System.Linq;

namespace FendeZo
{
	/// <summary>
	/// The history collection object for data type SsoManualUser
	/// </summary>
	[Guid("b790b93d-4ab0-46e1-9e99-ccdff7773bec"), ClassInterface(ClassInterfaceType.AutoDual), Description("The history collection object for data type SsoManualUser")]
    [ComVisible(true)]
    public class SsoManualUserHistories : DictionaryBase {

		#region Private members

		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;
		#endregion

		#region Constructors

		internal SsoManualUserHistories(Root root) {
			// Keeps the base class IDictionary view so Add and Contains go through the keyed
			// dictionary.
			m_diction = this;
			m_Root = root;
		}
		#endregion

		#region public members
		/// <summary>
		/// Tests if the member with the long/Key key is contained in this collection.
		/// </summary>
		[DispId(50000), Description("Tests if the member with the long/Key key is contained in this collection.")]
		public bool Contains(long key) {
			// Keys are int stamp versions, so a long key is looked up as the matching int key.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

        /// <summary>
        /// This method is empty and does nothing. It prevents from being executed.
        /// </summary>
        [DispId(50001), Description("This method is empty and does nothing. It prevents from being executed.")]
        public new void Clear()
        {
        }

		/// <summary>
		/// Init the collection with the object related to the parent only
		/// </summary>
		[DispId(50002), Description("Init the collection with the object related to the parent only")]
		 public void Init(DataObjectBase Parent) {
			try {
				// A null Parent keeps the previous parent, so Init(null) reloads for the same
				// object.
				if (Parent != null) m_Parent = Parent;
				InitializeCollection();
			} catch (Exception ex) {throw new COMTreeException(ex);}
		}

		/// <summary>
		/// Virtual function to initialize the collection if not empty
		/// </summary>
		/// <returns></returns>
		protected virtual bool InitializeCollection() {
			// Loads only into an empty collection; since Clear does nothing, a second Init never
			// reloads or duplicates entries.
			if (this.Count == 0) {
				GetMembers();
				return true;
			}
			return false;
		}
		/// <summary>
		/// Initialize the collection with members from the DB.
		/// </summary>
		private void GetMembers() {
			try {
			    // The parent identification is upper-cased to match the stored key format used by
			    // SelectHistoryIDs.
			    DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows) {
					SsoManualUserHistory obj = CreateMember(dr);
					if (obj != null) AddMemberToCollection(obj);
				}
			} catch (Exception ex) { throw ex; }
		}

		/// <summary>
		/// Add a passed object to the Members collection
		/// </summary>
		/// <param name="Obj">Object to add to the collection</param>
		internal void AddMemberToCollection(SsoManualUserHistory Obj) {
			// Keyed by StampVersion, so two history rows with the same version make Add throw.
			this.m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Returns a SsoManualUserHistory by index.
		/// Returns null if no SsoManualUserHistory with the given index was found.
		/// </summary>
		[DispId(50010), Description("Returns a SsoManualUserHistory by index. Returns null if no SsoManualUserHistory with the given index was found.")]
		public SsoManualUserHistory Item(int index) {
			// Walks the dictionary in enumeration order, so an index is positional, not a version;
			// negative or too large indexes return null.
			int curr = -1;
			SsoManualUserHistory obj = null;
			
			foreach (SsoManualUserHistory current in m_diction.Values) {
				curr++;
				obj = current;
				if (curr == index) return obj;
			}
			return null;
		}
		#endregion

		#region IEnumerable Members

		private SsoManualUserHistoriesEnumerator GetEnumerator() {
			return new SsoManualUserHistoriesEnumerator(base.GetEnumerator());
		}
		#endregion
		
		/// <summary>
		/// Returns a SsoManualUserHistory by time stamp.
		/// Returns null if no SsoManualUserHistory with the correct timestamp was found.
		/// </summary>
		[DispId(50011), Description("Returns a SsoManualUserHistory by time stamp.Returns null if no SsoManualUserHistory with the correct timestamp was found.")]
		 public SsoManualUserHistory ItemByTime(DateTime Index) {
			return TimeStamp(Index);
		}
		
		SsoManualUserHistory TimeStamp(DateTime TimeStamp) {
			SsoManualUserHistory obj = null;
			// StampTime must equal the argument exactly, including fractional seconds, to match.
			foreach (SsoManualUserHistory current in m_diction.Values) {
				obj = current;
				if (obj != null) {
					if (obj.StampTime.Equals(TimeStamp)) return obj;
				}
			}
			return null;
		}
		/// <summary>
		/// Returns a SsoManualUserHistory by version.
		/// Returns null if no SsoManualUserHistory with the given version was found.
		/// </summary>
		[DispId(50012), Description("Returns a SsoManualUserHistory by version. Returns null if no SsoManualUserHistory with the given version was found.")]
		public SsoManualUserHistory GetHistoryByVersion(int Version) {
			SsoManualUserHistory obj = null;
			foreach (SsoManualUserHistory current in m_diction.Values) {
				obj = current;
				if (obj.StampVersion == Version) return obj;
			}
			return null;
		}
		/// <summary>
		/// Create a new copy of the member to collection object without adding to the collection.
		/// </summary>
		/// <param name="dr"></param>
		/// <returns></returns>
		protected internal SsoManualUserHistory CreateMember(DataRow dr) {
			// Only the stamp is filled here; member values load lazily when a history property is
			// read.
			SsoManualUserHistory obj = new SsoManualUserHistory(m_Root, m_Parent);
			if (obj != null) obj.RefreshStamp(dr);
			return obj;
		}		
		
		/// <summary>
		/// Strong Typed Enumerator for the collection
		/// </summary>
		public class SsoManualUserHistoriesEnumerator {
			private IEnumerator baseEnumerator;
			
			/// <summary>
			/// Constructor of the enumerator
			/// </summary>
			public SsoManualUserHistoriesEnumerator(IEnumerator baseEnum) {
				baseEnumerator = baseEnum;
			}
			public bool MoveNext() {
				return baseEnumerator.MoveNext();
			}
			public SsoManualUserHistory Current {
				get {
					object curr = baseEnumerator.Current;
					// Unwraps the DictionaryEntry so callers get the history object instead of the
					// key/value pair.
					return (SsoManualUserHistory)((DictionaryEntry)curr).Value;
				}
			}
			public void Reset() {
				baseEnumerator.Reset();
			}
		}
	}
}
