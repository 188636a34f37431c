/*
 * Loads the change-history entries of one parent object into an in-memory dictionary keyed by
 * version number, and lets callers find an entry by position, exact time stamp or version. Init
 * must run first: it stores the root and parent that the load uses, and then fills the collection
 * through GetMembers only while it is empty. GetMembers asks the root's data layer for the
 * parent's history rows, builds one entry per row through the root's factory, and adds each entry
 * under its StampVersion. m_diction is the instance itself seen as IDictionary, so every read and
 * write goes to the DictionaryBase store.
 */
using System;
using System.Collections;

using AlnoLix.Tools;
using AlnoLix.Tools.Trees;

using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This object represents a collection of ProjectSharedStringHistory objects.
	/// </summary>

	public class ProjectSharedStringHistories : DictionaryBase
	{

		private IDictionary m_diction; 
		private Root m_Root;
		private DataObjectBase m_Parent;

        internal ProjectSharedStringHistories()
		{
            m_diction = this;
        }  



		/// <summary>
		/// Checks the range before narrowing, so a long outside int range answers false instead of
		/// wrapping; for example 4294967297 would cast to 1.
		/// </summary>
		public bool Contains( long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		/// <summary>
		/// This hides DictionaryBase.Clear and removes nothing, so entries survive a call made
		/// through this type.
		/// </summary>
		public void Clear()
		{
            //do not call base.Clear() !!!	
		}

        /// <summary>
        /// A null Parent keeps any parent set by an earlier call, so only the first non-null parent
        /// needs to be passed.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent) 
		{
			m_Root = root;
			if (Parent!=null) { m_Parent = Parent; }
			InitializeCollection();
        }
        
        protected virtual bool InitializeCollection() 
		{
			if ((Count == 0))	{ GetMembers(); return true; }
			return false;
        }
        
        /// <summary>
        /// A second row with the same StampVersion makes Add throw, which ends the load partway.
        /// </summary>
        private void GetMembers() 
		{
			try
			{
			
				System.Data.DataTable ids = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
		
				ProjectSharedStringHistory Obj;			
			
				foreach (System.Data.DataRow dr in ids.Rows)
				{
					Obj = this.CreateMember(dr);
					if (Obj != null) { this.AddMemberToCollection(Obj); } 
				}

			}catch(Exception exc) {throw exc;}


        }

		internal void AddMemberToCollection(ProjectSharedStringHistory Obj)
        {
			m_diction.Add( Obj.StampVersion, Obj);
		}  

		/// <summary>
		/// Walks Values in the store's enumeration order, not in version order; a negative or
		/// too-large index returns null.
		/// </summary>
		public ProjectSharedStringHistory this[int index]
		{ 
		    get
		    {
				int i = -1; ProjectSharedStringHistory item = null;
				 
				foreach(ProjectSharedStringHistory item_foreach in m_diction.Values) { 
					i++;
					item = item_foreach; if (i == index) return item; }
				
		        return null;
		    }
	    }

		private ProjectSharedStringHistoriesEnumerator GetEnumerator()
        {
        	return new ProjectSharedStringHistoriesEnumerator(base.GetEnumerator());
        }
        
        public ProjectSharedStringHistory this[DateTime Index]
		{ 
		    get
		    {
		        return TimeStamp(Index);
		    }
	    }

        /// <summary>
        /// Linear scan that returns the first entry whose time stamp is exactly equal, or null.
        /// </summary>
        private ProjectSharedStringHistory TimeStamp(DateTime TimeStamp)
        {
			ProjectSharedStringHistory Obj = null;

			foreach( ProjectSharedStringHistory item_foreach in m_diction.Values)
			{
				Obj = item_foreach;
				if (Obj!=null)
				{
					if (Obj.StampTime.Equals(TimeStamp)) {	return Obj; }
				}
			}

            return null;
        }  
        
        public ProjectSharedStringHistory GetHistoryByVersion(int Version)
        {
			ProjectSharedStringHistory Obj = null;

			foreach( ProjectSharedStringHistory item_foreach in m_diction.Values)
			{
				Obj = item_foreach;
				if (Obj.StampVersion==Version) {return Obj;}
			}

            return null;
        }
		
        /// <summary>
        /// A null from the factory is returned as is, and GetMembers then skips that row.
        /// </summary>
        protected internal ProjectSharedStringHistory CreateMember(System.Data.DataRow dr)
        {
			ProjectSharedStringHistory Obj = m_Root.Factory.CreateProjectSharedStringHistory(m_Root, m_Parent);
			if (Obj!=null)
			{
				Obj.RefreshStamp(dr);
			}
			return Obj;
        } 


        /// <summary>
        /// Typed wrapper whose Current takes the Value of each DictionaryEntry from the base
        /// enumerator.
        /// </summary>
        public class ProjectSharedStringHistoriesEnumerator
        {
			IEnumerator baseEnumerator;
			
			public ProjectSharedStringHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
        		return baseEnumerator.MoveNext();
			}
			
			public ProjectSharedStringHistory Current
			{ 
				get{ return ((ProjectSharedStringHistory)(((DictionaryEntry)(baseEnumerator.Current)).Value)); }
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
        }
		
		

    }
}
