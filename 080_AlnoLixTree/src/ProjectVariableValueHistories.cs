/*
 * Reads the stored history rows of one parent object and keeps one ProjectVariableValueHistory per
 * row in a dictionary keyed by its StampVersion. Init records the root and parent and triggers the
 * load only when nothing is held yet, so repeated Init calls do not reload. Lookups by position,
 * by exact stamp time or by version all scan the values linearly. m_diction refers to this same
 * instance through IDictionary, so it shares the DictionaryBase storage.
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
	/// This object represents a collection of ProjectVariableValueHistory objects.
	/// </summary>

	public class ProjectVariableValueHistories : DictionaryBase
	{

		private IDictionary m_diction; 
		private Root m_Root;
		private DataObjectBase m_Parent;

        internal ProjectVariableValueHistories()
		{
            m_diction = this;
        }  



		/// <summary>
		/// Keys are ints, so a long that does not fit in an int is reported absent rather than
		/// cast; for example -2147483649 gives false.
		/// </summary>
		public bool Contains( long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		/// <summary>
		/// This hides the base method and leaves the stored entries in place.
		/// </summary>
		public void Clear()
		{
            //do not call base.Clear() !!!	
		}

        /// <summary>
        /// Passing null for Parent leaves the parent from a previous call unchanged.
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
        /// The query uses the parent's object type and its upper-cased identification string. A
        /// duplicate StampVersion among the rows throws from Add.
        /// </summary>
        private void GetMembers() 
		{
			try
			{
			
				System.Data.DataTable ids = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
		
				ProjectVariableValueHistory Obj;			
			
				foreach (System.Data.DataRow dr in ids.Rows)
				{
					Obj = this.CreateMember(dr);
					if (Obj != null) { this.AddMemberToCollection(Obj); } 
				}

			}catch(Exception exc) {throw exc;}


        }

		internal void AddMemberToCollection(ProjectVariableValueHistory Obj)
        {
			m_diction.Add( Obj.StampVersion, Obj);
		}  

		/// <summary>
		/// Position follows the store's enumeration order, which need not match version order.
		/// Returns null when no value has that position.
		/// </summary>
		public ProjectVariableValueHistory this[int index]
		{ 
		    get
		    {
				int i = -1; ProjectVariableValueHistory item = null;
				 
				foreach(ProjectVariableValueHistory item_foreach in m_diction.Values) { 
					i++;
					item = item_foreach; if (i == index) return item; }
				
		        return null;
		    }
	    }

		private ProjectVariableValueHistoriesEnumerator GetEnumerator()
        {
        	return new ProjectVariableValueHistoriesEnumerator(base.GetEnumerator());
        }
        
        public ProjectVariableValueHistory this[DateTime Index]
		{ 
		    get
		    {
		        return TimeStamp(Index);
		    }
	    }

        /// <summary>
        /// Returns the first entry whose StampTime equals the argument exactly, otherwise null.
        /// </summary>
        private ProjectVariableValueHistory TimeStamp(DateTime TimeStamp)
        {
			ProjectVariableValueHistory Obj = null;

			foreach( ProjectVariableValueHistory item_foreach in m_diction.Values)
			{
				Obj = item_foreach;
				if (Obj!=null)
				{
					if (Obj.StampTime.Equals(TimeStamp)) {	return Obj; }
				}
			}

            return null;
        }  
        
        public ProjectVariableValueHistory GetHistoryByVersion(int Version)
        {
			ProjectVariableValueHistory Obj = null;

			foreach( ProjectVariableValueHistory item_foreach in m_diction.Values)
			{
				Obj = item_foreach;
				if (Obj.StampVersion==Version) {return Obj;}
			}

            return null;
        }
		
        /// <summary>
        /// Each entry gets the root and parent from Init and is then stamped from its row.
        /// </summary>
        protected internal ProjectVariableValueHistory CreateMember(System.Data.DataRow dr)
        {
			ProjectVariableValueHistory Obj = m_Root.Factory.CreateProjectVariableValueHistory(m_Root, m_Parent);
			if (Obj!=null)
			{
				Obj.RefreshStamp(dr);
			}
			return Obj;
        } 


        /// <summary>
        /// Exposes the dictionary values typed, by unwrapping DictionaryEntry.Value from the base
        /// enumerator.
        /// </summary>
        public class ProjectVariableValueHistoriesEnumerator
        {
			IEnumerator baseEnumerator;
			
			public ProjectVariableValueHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
        		return baseEnumerator.MoveNext();
			}
			
			public ProjectVariableValueHistory Current
			{ 
				get{ return ((ProjectVariableValueHistory)(((DictionaryEntry)(baseEnumerator.Current)).Value)); }
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
        }
		
		

    }
}
