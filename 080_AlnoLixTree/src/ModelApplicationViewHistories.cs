using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.MD;
using AlnoLix.ServerAPI.Database;
namespace AlnoLix.Tree{
	/// <summary>
	/// Collection of the history versions of a ModelApplicationView.
	/// </summary>
	public class ModelApplicationViewHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// Points at this instance, so m_diction and the base dictionary are the same store.
		/// </summary>
		private System.Collections.IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// Creates a new ModelApplicationViewHistories instance.
		/// </summary>
		internal ModelApplicationViewHistories()
		{	
			// Alias to the inherited dictionary, the store used by all members.
			m_diction=this;
		}
		/// <summary>
		/// Returns true if the key is in the collection.
		/// </summary>
		public bool Contains(System.Int64 key)
		{
			return m_diction.Contains(key);
		}
		/// <summary>
		/// Clears the collection.
		/// </summary>
		public void Clear(){}

		/// <summary>
		/// Initializes the collection with data from database.
		/// </summary>
		public void Init(Root root,DataObjectBase Parent)
		{
			m_Root=root;
			// A null Parent keeps any earlier parent; GetMembers then fails if none was ever set.
			if(Parent!= null) m_Parent=Parent;
			InitializeCollection();
		}
		/// <summary>
		/// Loads the members when the collection is empty.
		/// </summary>
		protected virtual bool InitializeCollection()
		{			
			// Loads only once; later Init calls on a filled collection do not reload.
			if(Count==0){
				GetMembers();
				return true;
			}
			return false;
		}
		/// <summary>
		/// Gets members from the database.
		/// </summary>	
		private void GetMembers()
		{
			try{
				DataTable dt=m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				ModelApplicationViewHistory obj=null;

				foreach(DataRow dr in dt.Rows)
				{
					obj= CreateMember(dr);
					if(obj!=null) AddMemberToCollection(obj);
				}
			}
			catch(System.Exception ex)
			{
				// Rethrowing this way resets the stack trace to this method.
				throw ex;
			}
		}
		/// <summary>
		/// Adds a single object to the collection.
		/// </summary>
		/// <param name="Obj">ModelApplicationViewHistory collection object</param>
		internal void AddMemberToCollection(ModelApplicationViewHistory Obj)
		{
			// Keyed by StampVersion, so two rows with the same version make Add throw.
			m_diction.Add(Obj.StampVersion,Obj);		
		}
		/// <summary>
		/// Gets the ModelApplicationViewHistory by index from the collection.
		/// </summary>
		public ModelApplicationViewHistory this[int index]
		{ // This Index is NOT an Index for collection 
			get
			{
				int i=-1;
				ModelApplicationViewHistory member=null;
				// Position follows hashtable enumeration, not version or time order.
				ModelApplicationViewHistoriesEnumerator enu =GetEnumerator();
				while(enu.MoveNext())
				{
					i++;
					member=enu.Current;
					if(i==index) return member;
				}
				return null;
			}
		}
		/// <summary>
		/// Returns the enumerator for ModelApplicationViewHistories
		/// </summary>
		private ModelApplicationViewHistoriesEnumerator GetEnumerator()
		{
			return new ModelApplicationViewHistoriesEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Gets the ModelApplicationViewHistory history by timestamp index from the collection.
		/// </summary>
		public ModelApplicationViewHistory this[System.DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}
		/// <summary>
		/// Gets the ModelApplicationViewHistory by TimeStamp from the collection.
		/// </summary>
		private ModelApplicationViewHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelApplicationViewHistory member=null;
			ModelApplicationViewHistoriesEnumerator enu =GetEnumerator();
			while(enu.MoveNext())
			{
				member=enu.Current;
				if(member!=null){
					// Needs an exact DateTime match, including sub-second parts.
					if(member.StampTime.Equals(TimeStamp))return member;
				}
			}
			return null;
		}

		/// <summary>
		/// Linear scan by version; returns null when the version is absent.
		/// </summary>
		public ModelApplicationViewHistory GetHistoryByVersion(int Version)
		{
			ModelApplicationViewHistory member=null;
			ModelApplicationViewHistoriesEnumerator enu =GetEnumerator();
			while(enu.MoveNext())
			{
				member=enu.Current;
				// No null check, unlike the TimeStamp lookup; AddMemberToCollection already
				// refuses null entries.
				if(member.StampVersion==Version)return member;
			}
			return null;
		}
		/// <summary>
		/// Creates a new ModelApplicationViewHistory instance.
		/// </summary>
		protected internal ModelApplicationViewHistory CreateMember(DataRow dr)
		{
			// Each history row gets a new object tied to the same root and parent.
			ModelApplicationViewHistory retObj=m_Root.Factory.CreateModelApplicationViewHistory(m_Root,m_Parent);
			if(retObj!=null)retObj.RefreshStamp(dr);
			return retObj;
		}
		/// <summary> 
		/// ModelApplicationViewHistories enumerator
		/// </summary>
		public class ModelApplicationViewHistoriesEnumerator 		
		{
			private System.Collections.IEnumerator baseEnumerator;

			public ModelApplicationViewHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator=baseEnum; 
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public ModelApplicationViewHistory Current
			{
				get
				{
				object obj=this.baseEnumerator.Current;				
				return (ModelApplicationViewHistory)((System.Collections.DictionaryEntry)obj).Value;
				}
			}
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
