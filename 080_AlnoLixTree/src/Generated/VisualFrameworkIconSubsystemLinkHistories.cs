namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.Collections;

	/// <summary>
	/// Holds the collection of historical data of an instance of class [ObjectType].
	/// </summary>
	public class VisualFrameworkIconSubsystemLinkHistories : DictionaryBase
	{
		/// <summary>
		/// Points at this instance, so dictionary calls go through DictionaryBase's own storage.
		/// </summary>
		private IDictionary m_diction;

		private Root m_Root;

		private DataObjectBase m_Parent;

		/// <summary>
		/// Initializes a new instance of the [ObjectType] class.
		/// </summary>
		internal VisualFrameworkIconSubsystemLinkHistories()
		{
			m_diction = this;
		}

		/// <summary>
		/// Determines whether a key exists or not
		/// </summary>
		public Boolean Contains(long key)
		{
			return m_diction.Contains(key);
		}

		/// <summary>
		/// Hides Clear method of DictionaryBase; the collection is kept as it is.
		/// </summary>
		public new void Clear()
		{
		}

		/// <summary>
		/// Initializes the collection.
		/// </summary>
		/// <param name="root">a reference to Root object.</param>
		/// <param name="Parent">the object that this collection will be a member of its historical data.</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			// A null parent keeps any earlier parent, but the load that follows needs one, so the
			// first Init must pass a parent.
			if ((Parent != null))
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}

		/// <summary>
		/// Initializes the collection by collection members.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Members are fetched only while the collection is empty, so repeated Init calls do
			// not reload.
			if ((Count == 0))
			{
				GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// Retrieves the members of collection from database.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// The parent ID is upper-cased to match the stored form used by the query.
				DataTable dt = m_Root.Data.SelectHistoryIDs( m_Parent.ObjectType() , m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					VisualFrameworkIconSubsystemLinkHistory obj = CreateMember(dr);
					if ((obj != null))
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch (Exception ex)
			{
				// The error is rethrown with throw ex, which resets the stack trace to this
				// method.
				throw ex;
			}
		}

		/// <summary>
		/// Adds historical data to dictionary. This method does not add the object to database.
		/// </summary>
		internal void AddMemberToCollection(VisualFrameworkIconSubsystemLinkHistory Obj)
		{
			// Histories are keyed by StampVersion, so two rows with the same version make Add
			// throw.
			this.m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Overloaded indexer
		/// </summary>
		public VisualFrameworkIconSubsystemLinkHistory this[int index]
		{
			get
			{
				#region "CodeBody"
				int i = -1;
				VisualFrameworkIconSubsystemLinkHistory current = null;
				// The position follows the dictionary's enumeration order, not version order.
				VisualFrameworkIconSubsystemLinkHistoriesEnumerator en = GetEnumerator();
				while (en.MoveNext())
				{
					i = (i + 1);
					current = en.Current;
					if ((i == index))
					{
						return current;
					}
				}
				return null;
				#endregion
			}
		}

		/// <summary>
		/// Returns an enumerator to enumerate instances of [ObjectType].
		/// </summary>
		private VisualFrameworkIconSubsystemLinkHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkIconSubsystemLinkHistoriesEnumerator( base.GetEnumerator());
		}

		/// <summary>
		/// Returns the historical data of an instance of DataObject.
		/// Overorders the x[ind : DateTime] indexer of the class
		/// </summary>
		public VisualFrameworkIconSubsystemLinkHistory this[DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}

		/// <summary>
		/// Determines if an object has a historical data at the given time, returns and instance of the historical data if exists.
		/// </summary>
		/// <param name="TimeStamp">a DateTime to identify the desired historical instance.</param>
		private VisualFrameworkIconSubsystemLinkHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkIconSubsystemLinkHistory obj = null;
			VisualFrameworkIconSubsystemLinkHistoriesEnumerator en = GetEnumerator();
			while (en.MoveNext())
			{
				obj = en.Current;
				// StampTime must equal the given time exactly, including ticks; there is no
				// nearest match.
				if (((obj != null) 
						&& ((obj.StampTime.Equals(TimeStamp) == true))))
				{
					return obj;
				}
			}
			return null;
		}

		/// <summary>
		/// Returns an instance of historical data by a version number.
		/// </summary>
		/// <param name="Version">version number of historical data intend to get.</param>
		public VisualFrameworkIconSubsystemLinkHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkIconSubsystemLinkHistory obj = null;
			VisualFrameworkIconSubsystemLinkHistoriesEnumerator en = GetEnumerator();
			while (en.MoveNext())
			{
				obj = en.Current;
				// The entries are scanned one by one instead of using the StampVersion key
				// directly.
				if ((obj.StampVersion == Version))
				{
					return obj;
				}
			}
			return null;
		}

		/// <summary>
		/// Creates a new instance of historical data and fills that from a datarow belongs to historical data of an instance of collection members.
		/// </summary>
		protected internal VisualFrameworkIconSubsystemLinkHistory CreateMember(DataRow dr)
		{
			VisualFrameworkIconSubsystemLinkHistory obj = this.m_Root.Factory.CreateVisualFrameworkIconSubsystemLinkHistory(this.m_Root, this.m_Parent);
			if ((obj != null))
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}

		/// <summary>
		/// This class exemerates the instances of class [ObjectType].
		/// </summary>
		public class VisualFrameworkIconSubsystemLinkHistoriesEnumerator
		{

			private IEnumerator baseEnumerator;

			public VisualFrameworkIconSubsystemLinkHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves to the next instance contained in collection.
			/// </summary>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Returns the current [ObjectType] instance of the collection.
			/// </summary>
			public VisualFrameworkIconSubsystemLinkHistory Current
			{
				get
				{
					object obj = this.baseEnumerator.Current;
					return (VisualFrameworkIconSubsystemLinkHistory)((DictionaryEntry)obj).Value;
				}
			}

			/// <summary>
			/// Resets the position of enumerator to the first instance.
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	} // end of VisualFrameworkIconSubsystemLinkHistories
} // end of package namespace
