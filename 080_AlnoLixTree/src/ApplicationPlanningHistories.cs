/*
 * Keeps the history snapshots of one parent object in a DictionaryBase keyed by each snapshot's
 * StampVersion. Init stores the root and parent and loads snapshots only while the dictionary is
 * empty. The root's data layer returns the history rows for the parent's object type and
 * upper-case identification, and each row becomes an ApplicationPlanningHistory through the
 * factory and RefreshStamp. Lookups by position, time stamp and version all walk the typed
 * enumerator in dictionary order.
 */
using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Historie
	/// </summary>
    public class ApplicationPlanningHistories : DictionaryBase
	{
		// m_diction variables
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		#region Constructor

		internal ApplicationPlanningHistories()
		{
            // m_diction points at this instance, so Add and Contains go through the DictionaryBase
            // IDictionary implementation.
            this.m_diction = this;
		}
		#endregion //constructur

        public bool Contains (long key) 
        { 
            return this.m_diction.Contains(key); 
        }

        public void Clear()
        {
        }

        /// <summary>
		/// method Init
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			// A null Parent leaves any earlier parent in place. The first Init needs a parent,
			// because GetMembers reads its object type and identification.
			this.m_Root = root;
			if (Parent != null)
			    this.m_Parent = Parent;

			this.InitializeCollection();
		}

		/// <summary>
		/// method InitializeCollection
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Loading happens only once: a later Init on a filled collection returns false and
			// does not reload.
			if (this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// method GetMembers
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// The parent's identification is passed in upper case, and each returned row
				// yields one snapshot; a null from CreateMember is skipped.
				DataTable dt = this.m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());

				// Objekte erzeugen
				ApplicationPlanningHistory temp;
				foreach(DataRow dr in dt.Rows)
				{
					temp = this.CreateMember(dr);
					if (temp != null)
					{
						this.AddMemberToCollection(temp);
					}
				}
			}
			catch ( Exception exc)
			{
				throw exc;
			}
		}

		/// <summary>
		/// Member dem Enumerator zufuegen
		/// </summary>
		internal void AddMemberToCollection(ApplicationPlanningHistory Obj)
		{
            // Snapshots are keyed by StampVersion. Two rows with the same version make
            // DictionaryBase throw ArgumentException, which GetMembers passes on.
            this.m_diction.Add(Obj.StampVersion,Obj);
		}
		#region Indexers
		/// <summary>
		/// Indexer
		/// </summary>
		public ApplicationPlanningHistory  this[int index]
		{
			// Position follows the enumeration order of the underlying Hashtable, not version
			// order. A negative or too large index yields null.
			get 
			{
				int i = -1; // index
				ApplicationPlanningHistory temp = null;
				
				// Enumerieren bis index-tes Element erreicht
				ApplicationPlanningHistoriesEnumerator enumerator = this.GetEnumerator();
				while (enumerator.MoveNext()) 
				{
					i++;
					temp = enumerator.Current;

					if (i==index)
						return temp;
				}

				return null;
			}
		}

		private ApplicationPlanningHistoriesEnumerator GetEnumerator()
		{
			return new ApplicationPlanningHistoriesEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Indexer (nach Zeitpunkt)
		/// </summary>
		public ApplicationPlanningHistory  this[DateTime Index]
		{
			get 
			{
				// Returns the first snapshot whose StampTime equals the given time exactly, or
				// null if none does.
				return this.TimeStamp(Index); 
			}
		}
		#endregion //Indexers

		/// <summary>
		/// method TimeStamp
		/// </summary>
		private ApplicationPlanningHistory TimeStamp(DateTime TimeStamp)
		{
			ApplicationPlanningHistory tmpObj = null;

			//  Ergebnis liefern
			ApplicationPlanningHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				tmpObj = enumerator.Current;
				if (tmpObj != null)
				{
					if (tmpObj.StampTime.Equals(TimeStamp))
						return tmpObj;
				}
			}

			return null;
		}

		/// <summary>
		/// method GetHistoryByVersion
		/// </summary>
		public ApplicationPlanningHistory GetHistoryByVersion(int Version)
		{
			ApplicationPlanningHistory tmpObj = null;
			
			//  Ergebnis liefern
			ApplicationPlanningHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext()) 
			{
				tmpObj = enumerator.Current;
				// Returns the first snapshot whose StampVersion equals the given version, or null
				// after a full walk.
				if (tmpObj.StampVersion == Version)
					return tmpObj;
			}

			return null;
		}

		protected internal ApplicationPlanningHistory CreateMember(DataRow dr)
		{
		    // Erzeugen
			ApplicationPlanningHistory myObj = this.m_Root.Factory.CreateApplicationPlanningHistory(this.m_Root, this.m_Parent);
			if (myObj != null)
			{
				// The stamp data is read here, before AddMemberToCollection keys the snapshot by
				// StampVersion.
				myObj.RefreshStamp(dr);
			}

			return myObj;
		}

		/// <summary>
		/// Typed enumerator of the histories
		/// </summary>
		public class ApplicationPlanningHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			public ApplicationPlanningHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ApplicationPlanningHistory Current
			{
				get
				{
					return (ApplicationPlanningHistory)((DictionaryEntry)baseEnumerator.Current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}

}
