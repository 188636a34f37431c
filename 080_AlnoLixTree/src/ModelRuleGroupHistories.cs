/*
 * Holds the history entries of one parent object in a dictionary keyed by each entry's
 * StampVersion. Init stores the root and parent and, only while the collection is still empty,
 * loads one entry per row from the data provider's history query for that parent. After loading,
 * entries can be found by position, by exact time stamp or by version number, and the nested
 * enumerator turns each dictionary entry into its history object.
 */
using System;
using System.Collections;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// <P>
	/// <span>
	/// Collection class for ModelRuleGroupHistory
	/// </span>
	/// </P>

	/// </summary>
	[Serializable]
	public class ModelRuleGroupHistories : DictionaryBase
	{

		#region Variables

		/// <summary>
		/// Points to this instance, so adds and lookups go through DictionaryBase's IDictionary
		/// implementation.
		/// </summary>
		private IDictionary m_diction;
		private AlnoLix.Tree.Root m_Root = null;
		private DataObjectBase m_Parent;

		#endregion
		#region Constructors and Initializers

		internal ModelRuleGroupHistories()
		{
			this.m_diction = this;
		}

		public bool Contains(long key)
		{
			// The range check comes before the cast: without it a key such as 4294967297 would be
			// truncated to 1 and could match the wrong version.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{
		}

		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null Parent leaves any earlier parent in place.
			if (Parent != null) m_Parent = Parent;
			this.InitializeCollection();
		}

		#endregion
		#region GetMemebers()

		protected virtual bool InitializeCollection()
		{

			// Loads only into an empty collection, so calling Init again does not add duplicate
			// entries.
			if (this.Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// Gets the members from the cache if they exist; if not it retrieves them form DB.
		/// </summary>
		private void GetMembers()
		{
			AlnoLix.ServerAPI.Data.DWDataProvider store = this.m_Root.Data;

			#region Create getter command

			try
			{
				// The parent's ID is passed as upper-case text along with its object type to
				// select the history rows.
				System.Data.DataTable dt = store.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());
				
				foreach (System.Data.DataRow dr in dt.Rows)
				{
					ModelRuleGroupHistory theObj = this.CreateMember(dr);
					if (theObj != null) 
					{
						this.AddMemberToCollection(theObj);
					}
                }

			}
			catch (Exception ex)
			{
				throw ex;
			}
			#endregion
		
		}

		internal void AddMemberToCollection(ModelRuleGroupHistory Obj)
		{
			// DictionaryBase.Add throws ArgumentException if a version is already present, so two
			// rows with the same StampVersion stop the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}
	
		#endregion
		#region Public Members

		public ModelRuleGroupHistory this[int index]
		{
			get 
			{
				int i = -1;
				ModelRuleGroupHistory obj = null;

				// Positions follow the hash table's enumeration order, not load order; a negative
				// or too large index returns null.
				ModelRuleGroupHistoriesEnumerator myEnum = this.GetEnumerator();
				while (myEnum.MoveNext())
				{
					i ++;
					obj = myEnum.Current;
					if (i == index) 
					{
						return obj;
					}
				}
				return null;
			}
		}

		private ModelRuleGroupHistoriesEnumerator GetEnumerator()
		{ 
			return new ModelRuleGroupHistoriesEnumerator(base.GetEnumerator()); 
		}

		public ModelRuleGroupHistory this[DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}

		private ModelRuleGroupHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelRuleGroupHistory theObj = null;
			ModelRuleGroupHistoriesEnumerator myEnum = this.GetEnumerator();
			while (myEnum.MoveNext())
			{
				theObj = myEnum.Current;
				if (theObj != null)
				{
					// Needs an exact DateTime match, and the first match found is returned.
					if (theObj.StampTime.Equals(TimeStamp)) return theObj;
				}
			}
			return null;
		}

		public ModelRuleGroupHistory GetHistoryByVersion(int Version)
		{
			ModelRuleGroupHistory theObj = null;
			ModelRuleGroupHistoriesEnumerator myEnum = this.GetEnumerator();
			while (myEnum.MoveNext())
			{
				theObj = myEnum.Current;
				// Scans every entry instead of using the version key; returns null when no entry
				// has that version.
				if (theObj.StampVersion == Version) return theObj;
			}
			return null;
		}
		#endregion
		#region Internal or any other Helper Methods

		protected internal ModelRuleGroupHistory CreateMember(System.Data.DataRow dr)
		{
			// The factory receives the root and the owning parent, and the new entry is then
			// filled from the row's stamp columns.
			ModelRuleGroupHistory theObj = this.m_Root.Factory.CreateModelRuleGroupHistory(this.m_Root, m_Parent);
			if (theObj != null) 
			{
				theObj.RefreshStamp(dr);
			}
			return theObj;
		}


		#endregion
		#region Sub Classes

		public class ModelRuleGroupHistoriesEnumerator
		{
			public ModelRuleGroupHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			public ModelRuleGroupHistory Current
			{
				get
				{
					object obj = this.baseEnumerator.Current;
					return (ModelRuleGroupHistory) ((System.Collections.DictionaryEntry) obj).Value;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}

			private System.Collections.IEnumerator baseEnumerator;
		}



		#endregion

	}
}
