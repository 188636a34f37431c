using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree{ 
	///<summary>
	///A collection of ModelRuleParameterHistory objects, using the DictionaryBase
	///</summary>
	public class ModelRuleParameterHistories:System.Collections.DictionaryBase
	{
		#region Private members
		private System.Collections.IDictionary m_diction;
		private Root m_Root; //Current Implementation
		private DataObjectBase m_Parent; //Parent of this collection.
		
		internal ModelRuleParameterHistories()
		{
			// Items are stored keyed by StampVersion, so two rows with the same version make Add
			// throw and abort loading.
			m_diction = this;
		}

		#endregion		
		#region members
		public bool Contains(long key){return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);}
		/// <summary>
		/// Intentionally does nothing, hiding the base Clear, so loaded history stays in place.
		/// </summary>
		public void Clear()
		{
		}
		
		///<summary>
		///initializes this collection and GetMembers()
		///</summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if(Parent != null) { m_Parent = Parent;}
			this.InitializeCollection();
		}
		
		/// <summary>
		/// implements loading mechanism
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Loading happens only when empty; calling Init again on a filled collection does not
			// reload it.
			if(this.Count == 0)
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
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ModelRuleParameterHistory item; 
				foreach(DataRow dr in dt.Rows)
				{
					item = CreateMember(dr);
					if(item  != null) {	AddMemberToCollection(item); }
				}
			}
			catch(Exception e)
			{
				throw e;
			}
		}
		///<summary>
		///</summary>
		internal void AddMemberToCollection(ModelRuleParameterHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		///<summary>
		///<p>The indexers...<br> 
		///Returns the <see cref="ModelRuleParameterHistory"/> key for the index clousure. </p>
		///</summary>
		/// returns a ModelRuleParameterHistory with specified Index
		public ModelRuleParameterHistory this[int index]
		{
			get
			{

				int i = -1;
				ModelRuleParameterHistory member = null;							
				ModelRuleParameterHistoriesEnumerator enu = GetEnumerator();
				while (enu.MoveNext())
				{
					i++;
					member = enu.Current;
					if (i == index) { return member;	}
				}

				// A negative or too large index returns null instead of throwing.
				return null;
			}
		}

		private ModelRuleParameterHistoriesEnumerator GetEnumerator() 
		{ 
			return new ModelRuleParameterHistoriesEnumerator(base.GetEnumerator()); 
		}
		public class ModelRuleParameterHistoriesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			public ModelRuleParameterHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ModelRuleParameterHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ModelRuleParameterHistory)((System.Collections.DictionaryEntry)obj).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		
		}
		
		// Time Cube Wise Implementation: 
		///<summary>
		///<p>The indexers... <br> 
		///Returns the <see cref="ModelRuleParameterHistory"/> key for the TimeStamp clousure. </p>
		///</summary>
		/// returns the ModelRuleParameterHistory for the indicated TimeStamp
		public ModelRuleParameterHistory this[DateTime Index]
		{
			get{ return TimeStamp(Index);}
		}
		///<summary>
		///</summary>
		/// returns a ModelRuleParameterHistory with specified TimeStamp
		private ModelRuleParameterHistory TimeStamp(DateTime TimeStamp)
		{
		    ModelRuleParameterHistory member = null;						
			ModelRuleParameterHistoriesEnumerator enu	=	GetEnumerator();
			while (enu.MoveNext())
			{
				member = enu.Current;
				if(member != null){
				// Matching uses exact DateTime equality, so a timestamp that differs even in ticks
				// finds nothing.
				if(member.StampTime.Equals(TimeStamp)) { return member; }}
				}
			return null;
		}

		///<summary>
		///<p>The indexers... <br> 
		///Returns the <see cref="ModelRuleParameterHistory"/> key for the Version clousure. </p>
		///</summary>
		/// returns the ModelRuleParameterHistory for the indicated Version
		public ModelRuleParameterHistory GetHistoryByVersion(int Version)
		{
		    ModelRuleParameterHistory member = null;						
			ModelRuleParameterHistoriesEnumerator enu	=	GetEnumerator();
			while (enu.MoveNext())
			{
				member = enu.Current;
                // A null entry in the collection would throw here, unlike the timestamp lookup
                // above.
                if (member.StampVersion == Version) { return member;}
			}
		
			return null;
		}
		
		///<summary>
		///Returns a history member for the respective <see cref="DataRow"/> 
		///</summary>
		protected internal ModelRuleParameterHistory CreateMember(DataRow dr)
		{
			ModelRuleParameterHistory item;
			item = m_Root.Factory.CreateModelRuleParameterHistory(m_Root, m_Parent);
			if(item != null){ item.RefreshStamp(dr);}
			return item;
		}
		#endregion
	}
}
