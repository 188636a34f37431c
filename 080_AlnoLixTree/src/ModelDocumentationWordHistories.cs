using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of History orm objects for 'ModelDocumentationWordHistory'
	/// </summary>
	public class ModelDocumentationWordHistories: System.Collections.DictionaryBase
	{
		#region Member Variables
		/// <summary>
		/// Points to this object, so history entries live in the inherited DictionaryBase table,
		/// keyed by StampVersion.
		/// </summary>
		private System.Collections.IDictionary m_diction;

		private Root m_Root;
		private DataObjectBase m_Parent;
		#endregion

		#region Constructors
		internal ModelDocumentationWordHistories()
		{
			//Inherited member, a Hashtable
			m_diction = this;
		}
		#endregion

		#region Public Methods

		/// <summary> Determines whether the collection contains a history with specified version </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}


		/// <summary> This methods is never used on History Collections </summary>
		public void Clear(){ }


		/// <summary> Initializing the colleciton</summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			this.m_Root = root;
			if(Parent != null)
				this.m_Parent = Parent;

			InitializeCollection();
		}
		#endregion

		#region Implementation
		/// <summary> Only fills up the history collection if it's empty. </summary>
		///<returns>True if members are queried from database, false if collection is already filled up</returns>
		protected virtual bool InitializeCollection()
		{
			// Loads only once; a history that is really empty in the database is queried again on
			// every Init.
			if(Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		/// <summary> Performs a select * for the dependent object from database</summary>
		private void GetMembers() 
		{ 
			try
			{
				// Reads only history IDs and stamps for the parent's upper-case ID; each member
				// gets only its stamp data here.
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs( 
					this.m_Parent.ObjectType(),
					m_Parent.Identification().ToString().ToUpper());

				foreach(DataRow dr in dt.Rows)
				{
					ModelDocumentationWordHistory member = CreateMember(dr);
					if(member != null) AddMemberToCollection(member);
				}
			}

			catch(Exception e) { throw e; }
		}

		/// <summary> Generates the private object list </summary>
		internal void AddMemberToCollection(ModelDocumentationWordHistory Obj)
		{
			// Keyed by StampVersion, so two rows with the same version make Add throw and abort
			// the load.
			m_diction.Add (Obj.StampVersion, Obj); 
		}
		#endregion

		#region Access by index
		/// <summary> Access by integer > 0, SLOW! </summary>
		///<returns>A History Object type of ModelDocumentationWordHistory </returns>
		public ModelDocumentationWordHistory this[int index]
		{
			get
			{
				// Walks the entries in hash-table order, which need not match version order;
				// returns null out of range.
				int driver=-1;

				foreach(ModelDocumentationWordHistory obj in m_diction.Values)
				{
					driver++;
					if(driver == index) return obj;
				}
				return null;
			}
		}
		#endregion

		#region Enumerator
		/// <summary> Returns an custom enumerator of the history collection </summary>
		///<returns>A custom history enumerator</returns>
		private ModelDocumentationWordHistoriesEnumerator GetEnumerator()
		{
			return new ModelDocumentationWordHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary> Returns if history exists for a defined timestamp </summary>
		///<returns>A History Object type of ModelDocumentationWordHistory</returns>
		public ModelDocumentationWordHistory this[System.DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		private ModelDocumentationWordHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelDocumentationWordHistory obj = null;

			foreach(ModelDocumentationWordHistory i in m_diction.Values)
			{
				if( (obj = i) != null)
				{
					// Needs an exact DateTime match, including ticks and Kind.
					if(obj.StampTime.Equals(TimeStamp)) return obj;
				}
			}
			return null;
		}

		/// <summary> Answers a Historic Object based on a version identification </summary>
		///<returns>A History Object type of ModelDocumentationWordHistory</returns>
		public ModelDocumentationWordHistory GetHistoryByVersion(int Version)
		{
			// Linear scan; the key-based Contains(long) is the quicker check.
			foreach(ModelDocumentationWordHistory obj in m_diction.Values)
			{
				if(obj.StampVersion == Version) return obj;
			}
			return null;
		}

		
		/// <summary>
		/// This datareader-dependent method is used to generate the collection
		/// </summary>
		///<returns>A History Object type of ModelDocumentationWordHistory</returns>
		protected internal ModelDocumentationWordHistory CreateMember(System.Data.DataRow dr)
		{
			ModelDocumentationWordHistory obj = m_Root.Factory.CreateModelDocumentationWordHistory( m_Root, m_Parent );

			if(obj != null)
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}

		/// <summary>
		/// Custom enumerator based on the Enumerator in the inherited dictionarybase
		/// </summary>
		public class ModelDocumentationWordHistoriesEnumerator 
		{	System.Collections.IEnumerator baseEnumerator;
			public ModelDocumentationWordHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary> releases the underlying .net enumerator </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			/// <summary> Returns next history object in the enumerated collection </summary>
			///<returns> Next history object of type ModelDocumentationWordHistory </returns>
			public ModelDocumentationWordHistory Current
			{
				get
				{
					object temp	= baseEnumerator.Current;
					return (ModelDocumentationWordHistory) ((DictionaryEntry) temp).Value;
				}
			}

			/// <summary> resets the underlying .net enumerator </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}
		#endregion
	}
}
