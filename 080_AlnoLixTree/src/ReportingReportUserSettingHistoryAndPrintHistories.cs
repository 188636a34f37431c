using System;
using System.Data;
using System.Collections;

using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	//*************** ReportingReportUserSettingHistory ******************
	
	/// <summary>
	/// This class holds one version of a ReportingReportUserSetting.
	/// </summary>
	public class ReportingReportUserSettingHistory : HistoryBase
	{
		/*---------------------------- ATTRIBUTE MEMBERS-------------------*/
		private Guid m_ID; 
		private Guid m_IDFolderReport; 
		private Guid m_IDAuthorizationUser; 
		private Guid m_IDSetting; 
		private string m_Value; 
		
		/*-----------------------CONSTRUCTORS--------------------------------*/
		internal ReportingReportUserSettingHistory(DataObjectBase Parent)
			: base(Parent)			
		{	
		}
		
		/*---------------------STORED PROPERTIES-----------------------*/

		internal override void RefreshMember(DataRow dr) 
		{ 
			m_ID = DWConvertion.ToGuid(dr["ID"]); 
			m_IDFolderReport = DWConvertion.ToGuid(dr["IDFolderReport"]); 
			
			// IDAuthorizationUser may be DBNull in the row. It is stored as Guid.Empty, so callers
			// test for Guid.Empty, not null.
			if(dr["IDAuthorizationUser"] is DBNull) 
			{ 
				m_IDAuthorizationUser = Guid.Empty;
			} 
			else 
			{ 
				m_IDAuthorizationUser = DWConvertion.ToGuid(dr["IDAuthorizationUser"]); 
			} 
			m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]); 
			
			// A DBNull Value becomes null rather than an empty string, so a missing value and an
			// empty value stay distinct.
			if(dr["Value"] is DBNull) 
			{ 
				m_Value = null;
			} 
			else 
			{ 
				m_Value = (string) dr["Value"]; 
			} 
 
		}

			/*---------------------PUBLIC PROPERTIES-----------------------*/
		/// <summary>
		/// Gets the ID property.
		/// </summary> 
		public Guid ID 		
		{ 
			get														
			{															
				// Each getter loads the members on first access while Loaded is false. Later reads
				// return the stored fields.
				if (!this.Loaded) 
				{ 
					this.GetMembers(); 
				} 
				return m_ID;										
			} 
		} 
		/// <summary>
		/// Gets the IDFolderReport property.
		/// </summary> 
		public Guid IDFolderReport 		
		{ 
			get														
			{															
				if (!this.Loaded) 
				{ 
					this.GetMembers(); 
				} 
				return m_IDFolderReport;										
			} 
		} 
		/// <summary>
		/// Gets the IDAuthorizationUser property.
		/// </summary> 
		public Guid IDAuthorizationUser 		
		{ 
			get														
			{															
				if (!this.Loaded) 
				{ 
					this.GetMembers(); 
				} 
				return m_IDAuthorizationUser;										
			} 
		} 
		/// <summary>
		/// Gets the IDSetting property.
		/// </summary> 
		public Guid IDSetting 		
		{ 
			get														
			{															
				if (!this.Loaded) 
				{ 
					this.GetMembers(); 
				} 
				return m_IDSetting;										
			} 
		} 
		/// <summary>
		/// Gets the Value property.
		/// </summary> 
		public string Value 		
		{ 
			get														
			{															
				if (!this.Loaded) 
				{ 
					this.GetMembers(); 
				} 
				return m_Value;										
			} 
		} 
	}
	//*********************** ReportingReportPrintHistories ***************************
	
	/// <summary>
	/// This class is a collection for ReportingReportPrint history objects.
	/// </summary>	
	public class ReportingReportPrintHistories : DictionaryBase
	{			
		private IDictionary m_diction;

		private Root m_Root;
		private DataObjectBase m_Parent;



		internal ReportingReportPrintHistories()
		{
			m_diction=this;
		}

		/// <summary>
		/// Checks whether a version is contained in the collection.
		/// </summary>
		/// <param name="key">Version number</param>
		/// <returns>True or false</returns> 
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>This method has no effect.</summary>			
		public void Clear()
		{
		}

		/// <summary>
		/// Initializes the collection with Root object reference and a parent reference
		/// </summary>
		/// <param name="root">Root object reference</param>
		/// <param name="Parent">Parent object reference or null</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;

			// A null Parent keeps the parent from an earlier Init. If none was ever set,
			// GetMembers fails on m_Parent.
			if (Parent != null)
				m_Parent = Parent;

			InitializeCollection();
		}

		/// <summary>Checks if the collection has data members and loads the collection with data members. Protected.</summary>		
		protected virtual bool InitializeCollection()
		{
			// Members are loaded only while the collection is empty, so repeated Init calls
			// neither reload nor duplicate entries.
			if (Count == 0)
			{
				GetMembers();				
				return true;
			}

			return false;			
		}
		
		/// <summary>Loads the actual data collection members.</summary>
		private void GetMembers()
		{
			try
			{
				// The history rows are selected by the parent's object type and its ID as
				// upper-case text.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{					
					// The factory may return null. Such a row is skipped rather than added.
					ReportingReportPrintHistory obj = CreateMember(dr);
					if (obj != null)
						AddMemberToCollection(obj);
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		/// <summary>Adds the object to the collection.</summary>
		/// <param name="Obj">An object reference.</param>		
		internal void AddMemberToCollection(ReportingReportPrintHistory Obj)
		{						
			// Members are keyed by StampVersion. IDictionary.Add throws ArgumentException when two
			// rows carry the same version.
			m_diction.Add(Obj.StampVersion, Obj);			
		}

		/// <summary>Gets a member by an index.</summary>
		/// <param name="index">Index of the member (starts with 0).</param>
		/// <returns>A ReportingReportPrint reference.</returns>
		public ReportingReportPrintHistory this[int index]
		{
			get
			{
				// The position follows the enumeration order of the underlying hashtable, not
				// version or time order. Each call walks from the start. An index that is negative
				// or past the end returns null.
				int i=-1;
				ReportingReportPrintHistory ret=null;
				ReportingReportPrintHistoriesEnumerator enumerator=GetEnumerator();
				while(enumerator.MoveNext())	
				{
					i++;
					ret=enumerator.Current;
					if (i==index) 
						return ret;
				}
				return null;
			}
		}
		
		private ReportingReportPrintHistoriesEnumerator GetEnumerator()
		{
			return new ReportingReportPrintHistoriesEnumerator(base.GetEnumerator());
		}
		/// <summary>Gets a member by a timestamp.</summary>
		/// <param name="Index">Timestamp.</param>
		/// <returns>A ReportingReportPrint reference.</returns>
		public ReportingReportPrintHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		/// <summary>Gets a ReportingReportPrint reference by a timestamp.</summary>
		/// <param name="TimeStamp">Timestamp</param>
		/// <returns>A ReportingReportPrint reference.</returns>
		ReportingReportPrintHistory TimeStamp(DateTime TimeStamp)
		{
			ReportingReportPrintHistory ret=null;
			ReportingReportPrintHistoriesEnumerator enumerator=GetEnumerator();
			while(enumerator.MoveNext())	
			{
				ret=enumerator.Current;
				
				if (ret!=null)
				{
					// The match is exact DateTime equality down to the tick. A timestamp that
					// differs by any fraction finds nothing and returns null.
					if (ret.StampTime.Equals(TimeStamp))
					{
						return ret;
					}
				}
			}
			return null;	
		}				

		/// <summary>Gets a ReportingReportPrint reference by a version number.</summary>
		/// <param name="Version">Version</param>
		/// <returns>A ReportingReportPrint reference.</returns>
		public ReportingReportPrintHistory GetHistoryByVersion(int Version)
		{
			ReportingReportPrintHistory ret=null;
			ReportingReportPrintHistoriesEnumerator enumerator=GetEnumerator();
			while(enumerator.MoveNext())
			{
				ret=enumerator.Current;
				// The first entry whose StampVersion equals Version is returned. Null means no
				// such version is loaded.
				if (ret.StampVersion==Version)
				{
					return ret;
				}
			}
			return null;	
		}


		/// <summary>Creates a new object instance. Protected</summary>
		/// <param name="dr">DataRow with data. Can be null, then all properties are default.</param>
		/// <returns>A reference of the DataObject</returns>
		protected internal ReportingReportPrintHistory CreateMember(DataRow dr)
		{
			ReportingReportPrintHistory mb = m_Root.Factory.CreateReportingReportPrintHistory(m_Root, m_Parent);
			if (mb != null)
				mb.RefreshStamp(dr);
			
			return mb;
		}

		
		/// <summary>
		/// This class wraps around the base dictionary enumerator and extends
		/// it by accessing the items what themselves are enumerators for example.
		/// </summary>
		public class ReportingReportPrintHistoriesEnumerator 
		{
			private IEnumerator baseEnumerator;

			/// <summary>This class wraps around the base dictionary enumerator and extends
			/// it by accessing the items what themselves are enumerators for example.
			/// </summary>
			/// <param name="baseEnum">Enumerator instance.</param>
			public ReportingReportPrintHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator=baseEnum;
			}

			/// <summary>Instantiate and move to the next object in collection.</summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary>Gets access to the current object in the list.</summary>
			public ReportingReportPrintHistory Current
			{
				get
				{
					object current=baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry items. The key is the version and
					// the value is the history object.
					return (ReportingReportPrintHistory) ((DictionaryEntry) current).Value; 
				}
			}

			/// <summary>Reinitialize the dictionary enumerator.</summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
