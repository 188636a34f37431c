/*
 * Two classes wrap read-only change history for a menu action. VisualFrameworkMenuActionHistory
 * holds three GUIDs copied from a history row. Each of its getters calls the base GetMembers while
 * Loaded is false. VisualFrameworkMenuActionHistories keeps these entries in its own
 * DictionaryBase store, keyed by StampVersion. Init must come first: it stores the root and
 * parent, then fills the collection once through GetMembers, which asks Root.Data.SelectHistoryIDs
 * for the parent's rows and builds one entry per row via the factory. Lookups by position,
 * timestamp or version walk the stored values linearly and return null when nothing matches.
 */
#region

using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;

#endregion

namespace AlnoLix.Tree
{
	/// <summary>
	/// AlnoLix - VisualFrameworkMenuActionHistory
	/// </summary>
	public class VisualFrameworkMenuActionHistory : HistoryBase
	{
		#region code behind this class
		// instance variables
		private Guid m_ID = Guid.Empty;
		private Guid m_IDVisualFrameworkAction = Guid.Empty;
		private Guid m_IDVisualFrameworkMenu = Guid.Empty;

		// constructors
		internal VisualFrameworkMenuActionHistory(DataObjectBase Parent) : base(Parent) {}


		// contains the business rules and not needed for each member
		internal override void RefreshMember(DataRow dr)
		{
			// Each column is read by name, so the row must carry ID, IDVisualFrameworkAction and
			// IDVisualFrameworkMenu. A missing column makes the DataRow indexer throw
			// ArgumentException.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDVisualFrameworkAction = DWConvertion.ToGuid(dr["IDVisualFrameworkAction"]);
			m_IDVisualFrameworkMenu = DWConvertion.ToGuid(dr["IDVisualFrameworkMenu"]);
		}

		// ID
		public Guid ID
		{
			// While Loaded is false the base GetMembers runs before the field is returned, so the
			// row can be loaded on first read. The other two getters follow the same pattern.
			get { if (!Loaded) { GetMembers(); } return m_ID;} 			
		}
		// IDVisualFrameworkAction
		public Guid IDVisualFrameworkAction
		{
			get { if (!Loaded) { GetMembers(); } return m_IDVisualFrameworkAction;} 			
		}
		// IDVisualFrameworkMenu
		public Guid IDVisualFrameworkMenu
		{
			get { if (!Loaded) { GetMembers(); } return m_IDVisualFrameworkMenu;} 			
		}
		#endregion
	}

	/// <summary>
	/// Summary description for VisualFrameworkMenuActionHistories.
	/// </summary>
	public class VisualFrameworkMenuActionHistories : DictionaryBase
	{
		#region code behind this class
		/// <summary>
		/// Points at this same instance seen as IDictionary, so Add, Contains and Values go through
		/// DictionaryBase's IDictionary members and share the one inner store that Count and
		/// base.GetEnumerator see.
		/// </summary>
		private IDictionary m_diction; 
		private Root m_Root = null; 
		private DataObjectBase m_Parent = null; 

		internal VisualFrameworkMenuActionHistories() { m_diction = this;}

		/// <summary>
		/// Keys in the store are the StampVersion values added by AddMemberToCollection, so the
		/// lookup matches against those.
		/// </summary>
		public bool Contains(Int64 key)  { return m_diction.Contains(key);}
		/// <summary>
		/// in der Unterklasse erstellen 
		/// </summary>
		public new void Clear()
		{
		}
		// die Init - Methode in der Kollektionklasse ueberschreiben 
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent keeps any parent stored by an earlier Init instead of clearing it.
			if (Parent != null) m_Parent = Parent;
			InitializeCollection();
		} 
		protected virtual bool InitializeCollection()
		{
			// Filling happens only while Count is zero, so a second Init on a filled collection
			// adds nothing. The return value is true only when a load was attempted.
			if (Count == 0) 
			{ 
				this.GetMembers();
				return true;
			}
			return false;
		}
		// Daten holen 
		private void GetMembers()
		{ // muss private sein
			try
			{
				// Needs Init to have set m_Root and m_Parent. Rows are selected by the parent's
				// ObjectType and its identification as upper-case text.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				VisualFrameworkMenuActionHistory action;
				foreach (DataRow dr in dt.Rows)
				{
					action = CreateMember(dr);
					// A null from the factory skips that row instead of adding an empty entry.
					if (action != null) AddMemberToCollection(action); 
				}//foreach
			}
			catch(Exception e)
			{
				// Any failure from the query or from building a member ends the load and reaches
				// the caller of Init.
				throw e;
			}
		}
		internal void AddMemberToCollection(VisualFrameworkMenuActionHistory Obj)
		{
			// Keyed by StampVersion. IDictionary.Add throws ArgumentException on a duplicate key,
			// so two rows with the same version stop the load at the second one.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		// Index
		public VisualFrameworkMenuActionHistory this[int index]
		{
			get 
			{
				int i = -1; VisualFrameworkMenuActionHistory ret = null;
				// Enumeration goes through the stored values, so index is the position
				// in dictionary order, not by version.
				foreach (VisualFrameworkMenuActionHistory Obj in m_diction.Values) 
				{
					i++;
					ret = Obj;
					if (i == index)
					{
						return ret;
					}
				}
				// Reached when index is negative or not less than Count.
				return null;
			}
		}
		// Enumerator
		private VisualFrameworkMenuActionHistoriesEnumerator GetEnumerator() 
		{
			// DictionaryBase yields DictionaryEntry items; the wrapper unwraps them to history
			// entries.
			return new VisualFrameworkMenuActionHistoriesEnumerator(base.GetEnumerator());
		}

		// Index
		public VisualFrameworkMenuActionHistory this[DateTime Index] { get { return TimeStamp(Index);}}
		private VisualFrameworkMenuActionHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkMenuActionHistory ret = null;
			VisualFrameworkMenuActionHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				ret = enumerator.Current;
				if (ret != null)
				{
					// DateTime.Equals compares ticks, so only an exact match is found; a time that
					// differs by one tick returns null.
					if (ret.StampTime.Equals(TimeStamp)) return ret;
				}
			}
			return null;
		}
		public VisualFrameworkMenuActionHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkMenuActionHistory ret = null;
			VisualFrameworkMenuActionHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				ret = enumerator.Current;
				// Returns the first entry in dictionary order whose StampVersion equals Version.
				if (ret.StampVersion == Version) return ret;
			}
			return null;
		}
		protected internal VisualFrameworkMenuActionHistory CreateMember(DataRow dr)
		{ 
			// RefreshStamp gets the row before the object goes back to GetMembers, which then keys
			// it by StampVersion. A null from the factory is passed back unchanged.
			VisualFrameworkMenuActionHistory Obj = m_Root.Factory.CreateVisualFrameworkMenuActionHistory(m_Root, m_Parent);
			if (Obj != null)
			{
				Obj.RefreshStamp(dr);
			}
			return Obj;
		}

		// custom Enumerator
		public class VisualFrameworkMenuActionHistoriesEnumerator
		{
			 // this REFERENCE which was returned from the base class
			private IEnumerator baseEnumerator;
		
			public VisualFrameworkMenuActionHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			public bool MoveNext() { return this.baseEnumerator.MoveNext();}
			// hier wir das BO zurueckgegeben	
			public VisualFrameworkMenuActionHistory Current
			{
				get
				{	
					object current = this.baseEnumerator.Current;
					// Calling Current before MoveNext or after the last entry lets the underlying
					// enumerator throw InvalidOperationException.
					return (VisualFrameworkMenuActionHistory)  ((DictionaryEntry)current).Value;
				}
			}
			public void Reset() { this.baseEnumerator.Reset();}
		}
		// end custom Enumerator
		#endregion
	}
}
