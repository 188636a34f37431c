/*
 * Gathers the saved earlier versions of one parent data object into a dictionary keyed by each
 * version's StampVersion. The Root is supplied by the internal constructor, but nothing is loaded
 * until Init gives a parent. Init then asks Root.Data.SelectHistoryIDs for the parent's type and
 * upper-case ID and turns each returned row into an SsoCustomUserPropertyValueHistory. Callers
 * then pick entries by position, by exact time stamp or by version, each through a linear walk of
 * the typed enumerator.
 */
using System; 
using System.Runtime.InteropServices;
using System.EnterpriseServices;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.DirectoryServices;
using System.ComponentModel;
using AlnoLix.Tools;
using AlnoLix.ServerAPI;

namespace FendeZo
{
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[Guid("484ee56b-2b67-48f6-9463-d414af938450"),
	Description("The history collection object for data type SsoCustomUserPropertyValue")]
	public class SsoCustomUserPropertyValueHistories : 
				System.Collections.DictionaryBase 
	{
      #region Internal Variables
      /// <summary>
      /// The same object as this, seen through IDictionary so entries can be added and tested
      /// without extra casts.
      /// </summary>
      private System.Collections.IDictionary m_diction;
      private Root m_Root;
      /// <summary>
      /// Supplies both the ObjectType and the ID for the history query, and is passed to each
      /// created history entry.
      /// </summary>
      private DataObjectBase m_Parent;
      #endregion Internal Variables 
       
      #region Internal Constructors
      internal SsoCustomUserPropertyValueHistories(Root root)   {
			m_diction = this;
	        m_Root = root;
	  }
      #endregion Internal Constructors
      
      #region Public Methods
      [Description("Tests if the member with the long/Key key is contained in this collection."),
      DispId(50000)]
      public bool Contains(long key) {
      		// A boxed long never equals a boxed int key, so the key is range-checked and narrowed
      		// to int before the lookup. For example, 5L looks up 5, while 3000000000 returns false
      		// without any lookup.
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
			// A null Parent keeps the earlier parent; on a fresh collection m_Parent stays null
			// and the load fails, reaching the caller as COMTreeException.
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
         
			
			// Loads only while the dictionary is empty, so a second Init on a filled instance does
			// not reload, even with a different parent.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

      protected internal SsoCustomUserPropertyValueHistory CreateMember(System.Data.DataRow dr) {
          SsoCustomUserPropertyValueHistory Obj = new SsoCustomUserPropertyValueHistory(m_Root, m_Parent);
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
				// Queries history rows by the parent's object type and upper-case ID. Each row
				// becomes an entry keyed by StampVersion, and a repeated version makes
				// Hashtable.Add throw ArgumentException.
				System.Data.DataTable iddTable =  m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (System.Data.DataRow dr in iddTable.Rows)
				{
					SsoCustomUserPropertyValueHistory Obj = CreateMember(dr);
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
      internal void AddMemberToCollection(SsoCustomUserPropertyValueHistory Obj) {
          m_diction.Add(Obj.StampVersion, Obj);
      }
      #endregion
    
      #region Items collection method & Operator
      [Description("Returns a SsoCustomUserPropertyValueHistory by index. Returns null if no SsoCustomUserPropertyValueHistory with the given index was found."), 
      DispId(50010)]
      public SsoCustomUserPropertyValueHistory Item(int index) {
          // Position follows the hashtable's enumeration order, not version order. Index 0 returns
          // the first entry enumerated; a negative index or one at or past Count returns null.
          int i = -1;
          SsoCustomUserPropertyValueHistory Obj = null;
          SsoCustomUserPropertyValueHistoriesEnumerator iEnum = this.GetEnumerator();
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
	  
	  private SsoCustomUserPropertyValueHistoriesEnumerator GetEnumerator()
		{
			return new SsoCustomUserPropertyValueHistoriesEnumerator(base.GetEnumerator());
		
		}

	  public class SsoCustomUserPropertyValueHistoriesEnumerator
		{
        
			private System.Collections.IEnumerator baseEnumerator;  
			public SsoCustomUserPropertyValueHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
		
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoCustomUserPropertyValueHistory Current
			{
				get { 
					System.Object Obj = baseEnumerator.Current;
					// Each underlying item is a DictionaryEntry, and its Value is the history
					// object stored by AddMemberToCollection.
					return (SsoCustomUserPropertyValueHistory)((System.Collections.DictionaryEntry) Obj).Value;
				}
			}
        
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		
		[Description("Returns a SsoCustomUserPropertyValueHistory by time stamp.Returns null if no SsoCustomUserPropertyValueHistory with the correct timestamp was found."),
		DispId(50011)]		
		public SsoCustomUserPropertyValueHistory ItemByTime(System.DateTime Index) {
        return TimeStamp(Index);
		}

		private SsoCustomUserPropertyValueHistory TimeStamp(System.DateTime TimeStamp)
		{
			SsoCustomUserPropertyValueHistory ssoCustomUserPropertyValueHistory = null;
			
			SsoCustomUserPropertyValueHistoriesEnumerator iEnum = GetEnumerator();
			while(iEnum.MoveNext())
			{         
				ssoCustomUserPropertyValueHistory = iEnum.Current;
				if(ssoCustomUserPropertyValueHistory != null)
				{
					// DateTime.Equals compares ticks, so the stamp must match exactly to the tick;
					// the first match in enumeration order is returned.
					if(ssoCustomUserPropertyValueHistory.StampTime.Equals(TimeStamp))
					{
						return ssoCustomUserPropertyValueHistory;
					}
				}
			}
			return null; 
		}
		[Description("Returns a SsoCustomUserPropertyValueHistory by version. Returns null if no SsoCustomUserPropertyValueHistory with the given version was found."), 
		DispId(50012)]
		public SsoCustomUserPropertyValueHistory GetHistoryByVersion(int Version)
		{
			SsoCustomUserPropertyValueHistory ssoCustomUserPropertyValueHistory = null;
			
			SsoCustomUserPropertyValueHistoriesEnumerator iEnum = GetEnumerator();
			while(iEnum.MoveNext())
			{         
				ssoCustomUserPropertyValueHistory = iEnum.Current;
				// Scans the entries in order and compares each entry's StampVersion, which is also
				// its dictionary key, with Version.
				if(ssoCustomUserPropertyValueHistory.StampVersion == Version)
				{
					return ssoCustomUserPropertyValueHistory;
				}
			}
			return null;
		}
	}
}
