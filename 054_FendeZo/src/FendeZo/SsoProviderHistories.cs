/*
 * Keeps the earlier versions of one parent data object, loaded from history rows and keyed by
 * StampVersion. After internal construction with a Root, Init must supply the parent. This
 * triggers Root.Data.SelectHistoryIDs with the parent's object type and upper-case ID, and each
 * row is turned into an SsoProviderHistory stamped from that row. Entries are then found by
 * enumeration position, exact time stamp or version number.
 */
using System; 
using System.Runtime.InteropServices;
using System.EnterpriseServices;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.DirectoryServices; 
using AlnoLix.Tools;
using AlnoLix.ServerAPI;
using System.ComponentModel;

namespace FendeZo
{
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("33eaf7a4-e9a7-49a4-bba2-db4a746dfb1a"),
	Description("The history collection object for data type SsoProvider")]
	public class SsoProviderHistories : 
				System.Collections.DictionaryBase 
	{
      #region Internal Variables
      /// <summary>
      /// This collection cast to IDictionary, used for Add and Contains on the underlying
      /// hashtable.
      /// </summary>
      private System.Collections.IDictionary m_diction;
      private Root m_Root;
      /// <summary>
      /// Parent data object whose type and ID select the history rows; it is also handed to each
      /// new SsoProviderHistory.
      /// </summary>
      private DataObjectBase m_Parent;
      #endregion Internal Variables 
       
      #region Internal Constructors
      internal SsoProviderHistories(Root root)   {
			m_diction = this;
	        m_Root = root;
	  }
      #endregion Internal Constructors
      
      #region Public Methods
      [Description("Tests if the member with the long/Key key is contained in this collection."),
      DispId(50000)]
      public bool Contains(long key) {
      		// The long key is range-checked and then cast to int, since a boxed long would never
      		// equal a boxed int key; 7L finds key 7, and a value above int.MaxValue returns false
      		// at once.
      		return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
      }

	  [Description("This method is empty and does nothing. It prevents from being executed."),
      DispId(50001)]
      public void Clear() {}

	  [Description("Init the collection with the object related to the parent only"), 
	  DispId(50002)]
	  public void Init(DataObjectBase Parent) {
		try
		{
			// With a null argument the earlier parent stays; if none was set, the history query
			// fails and Init rethrows the error as COMTreeException.
			if (Parent != null)
				m_Parent = Parent;
			
			InitializeCollection();
		}catch(Exception exp)
		 {
			throw new COMTreeException(exp);
		 }
      }
      #endregion 
      
      #region Protected Methods
      /////////////////////////////////////////////////////////////////////////////
      protected virtual bool InitializeCollection() {
         
			
			// Members are fetched only for an empty dictionary, so repeat calls to Init on a
			// filled instance leave it unchanged.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

      protected internal SsoProviderHistory CreateMember(System.Data.DataRow dr) {
          SsoProviderHistory Obj = new SsoProviderHistory(m_Root, m_Parent);
          Obj.RefreshStamp(dr);
          return Obj;
      }
	  #endregion
      
      #region Private Methods
      /////////////////////////////////////////////////////////////////////////////
	  private void GetMembers()
      {
			try
			{
				// One entry is made per row returned for the parent's type and upper-case ID. Two
				// rows with the same StampVersion make Hashtable.Add throw ArgumentException, and
				// Init wraps it.
				System.Data.DataTable iddTable =  m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (System.Data.DataRow dr in iddTable.Rows)
				{
					SsoProviderHistory Obj = CreateMember(dr);
					if (Obj != null)
						AddMemberToCollection(Obj);
				}
			}catch(Exception exp)
			{
				throw exp;
			}
      }
      #endregion

      #region Private AddMemberToCollection
      internal void AddMemberToCollection(SsoProviderHistory Obj) {
          m_diction.Add(Obj.StampVersion, Obj);
      }
      #endregion
    
      #region Items collection method & Operator
      [Description("Returns a SsoProviderHistory by index. Returns null if no SsoProviderHistory with the given index was found."), 
      DispId(50010)]
      public SsoProviderHistory Item(int index) {
          // Counts entries in hashtable enumeration order, which need not match version order. An
          // index below 0 or not less than Count gives null.
          int i = -1;
          SsoProviderHistory Obj = null;
          SsoProviderHistoriesEnumerator iEnum = this.GetEnumerator();
          while (iEnum.MoveNext())
          {
    	      ++i;
    	      Obj = iEnum.Current;
    	      if (i == index)
    	      {
    	          return Obj;
    	      }
          }   
          return null;      
		}
      #endregion
	  
	  private SsoProviderHistoriesEnumerator GetEnumerator()
		{
			return new SsoProviderHistoriesEnumerator(base.GetEnumerator());
		
		}

	  public class SsoProviderHistoriesEnumerator
		{
        
			private System.Collections.IEnumerator baseEnumerator;  
			public SsoProviderHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
		
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoProviderHistory Current
			{
				get { 
					System.Object Obj = baseEnumerator.Current;
					// Unwraps the DictionaryEntry produced by the base enumerator and returns its
					// Value, the stored SsoProviderHistory.
					return (SsoProviderHistory)((System.Collections.DictionaryEntry) Obj).Value;
				}
			}
        
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		
		[Description("Returns a SsoProviderHistory by time stamp.Returns null if no SsoProviderHistory with the correct timestamp was found."),
		DispId(50011)]		
		public SsoProviderHistory ItemByTime(System.DateTime Index) {
        return TimeStamp(Index);
		}

		private SsoProviderHistory TimeStamp(System.DateTime TimeStamp)
		{
			SsoProviderHistory ssoProviderHistory = null;
			
			SsoProviderHistoriesEnumerator iEnum = GetEnumerator();
			while(iEnum.MoveNext())
			{         
				ssoProviderHistory = iEnum.Current;
				if(ssoProviderHistory != null)
				{
					// Matches only when the tick count of the stamp is equal, via DateTime.Equals;
					// the first such entry enumerated is returned.
					if(ssoProviderHistory.StampTime.Equals(TimeStamp))
					{
						return ssoProviderHistory;
					}
				}
			}
			return null; 
		}
		[Description("Returns a SsoProviderHistory by version. Returns null if no SsoProviderHistory with the given version was found."), 
		DispId(50012)]
		public SsoProviderHistory GetHistoryByVersion(int Version)
		{
			SsoProviderHistory ssoProviderHistory = null;
			
			SsoProviderHistoriesEnumerator iEnum = GetEnumerator();
			while(iEnum.MoveNext())
			{         
				ssoProviderHistory = iEnum.Current;
				// Linear scan that compares each StampVersion, the same value used as the
				// dictionary key, with Version.
				if(ssoProviderHistory.StampVersion == Version)
				{
					return ssoProviderHistory;
				}
			}
			return null;
		}
	}
}
