using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerLibrary;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Implements a collection type for dynamic access to versioned object instances of type <see cref="ModelCubeStepHistory"/>.
	/// </summary>
	/// <remarks>This class provides dynamic methods to access versions of objects.</remarks>
	public class ModelCubeStepHistories : DictionaryBase
	{
		/// <summary>
		/// m_diction points at this object itself, so the IDictionary calls go to the
		/// DictionaryBase storage.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// ModelCubeStepHistories constructor sets its member values dependant on metadata expansion.
		/// </summary>
		/// <remarks>Instances of this class will be instantiated by metadata, thus is internal.</remarks>
		internal ModelCubeStepHistories() : base()
		{
			// Keys are StampVersion values, so two histories with the same version cannot both be
			// added.
			m_diction = this;
		}
		/// <summary>
		/// Checks if the collection contains a specific identity
		/// </summary>
		/// <param name="key">Identity to find in the collection</param>
		/// <returns>True if Identity is contained in the collection</returns>
		/// <remarks>Use this method to check if a given key is found in the collection</remarks>
		public bool Contains(System.Int64 key)
		{
			// Boxed Int64 keys match only Int64 keys, so an Int32 version stored by the Add below
			// would not be found here.
			return m_diction.Contains(key);
		}
		/// <summary>
		/// Clears the Trees dictionary.
		/// </summary>
		/// <remarks>Do not clear history objects, they are supposed to stay forever in the DTT database</remarks>
		public  void Clear()
		{
			// DO NOT CLEAR MEMBERS
		}
		/// <summary>
		/// Passes all needed parameters to read data of a DataSet into new Tree leaf instances and populates this Tree container.
		/// </summary>
		/// <param name="root">Root object of the tree holding the data access</param>
		/// <param name="Parent">Parent reference expected as a base type.</param>
		public void Init(Root root,DataObjectBase Parent)
		{
			m_Root = root;

			if(Parent != null)
				m_Parent = Parent;
			// Init loads only when the dictionary is empty, so a second call does not reload or
			// duplicate entries.
			InitializeCollection();
		}

		/// <summary>
		/// Initializes this Tree container.
		/// </summary>
		/// <remarks> This method only distributes in favour of subclasse's polymorphismn.</remarks>
		protected virtual bool InitializeCollection()
		{
			if(Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}
		/// <summary>
		/// Passes all needed parameters to read data of a DataSet into new Tree leaf instances and populates this Tree container.
		/// </summary>
		/// <remarks> Use this method to populate the tree data of ModelCubeStepHistories.</remarks>
		private  void GetMembers()
		{
			try
			{
				// The parent must be set and already have an ID, otherwise this call fails on
				// null.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dt.Rows)
				{
					ModelCubeStepHistory member = CreateMember(dr);
					if(member != null)
						AddMemberToCollection(member);
				}
			}
			catch(System.Exception e)
			{
				// Rethrowing this way resets the stack trace to this line.
				throw e;
			}
		}
		
		/// <summary>
		/// internal method to add objects to the <see cref="ModelCubeStepHistories"/> object
		/// </summary>
		/// <param name="Obj"> <see cref="ModelCubeStepHistory"/> object of type <see cref="IHistoryObject"/> </param>
		/// <remarks>Note: This method only modified internal data structure to store given data.</remarks>
		internal void AddMemberToCollection(ModelCubeStepHistory Obj )
		{
			// A repeated StampVersion throws ArgumentException and stops the loading of the
			// remaining rows.
			this.m_diction.Add(Obj.StampVersion,Obj);
		}

		/// <summary>
		/// Indexer for the <see cref="ModelCubeStepHistory"/> class by providing the datasets array position in the set, independant from sort order.
		/// </summary>
		/// <remarks>
		/// <para><b>IMPORTANT:</b> Do only use this for iterating all members. If you want to access a single object by its index, please use the history object's version stamp based get indexer instead.</para>
		///</remarks>
		public ModelCubeStepHistory this[int index]
		{
			get
			{
				// The count starts at -1 so that the first element matches index 0.
				int i = -1; // ! Index must start at -1
				ModelCubeStepHistory obj = null;
				// The scan starts from the beginning on every call, and the order is that of the
				// hashtable, not of versions or time.
				foreach(ModelCubeStepHistory obs in m_diction.Values)
				{ 
					i++;
					obj = obs;
					if(i == index)
						return(obj);
				}
				return null;
			}
		}

		/// <returns>GetEnumerator dynamic Enumerator type</returns>
		/// <remarks>This GetEnumeratoris used to execute a foreach
		/// ModelCubeStepHistories collection.</remarks>
		private ModelCubeStepHistoriesEnumerator GetEnumerator()
		{
			return new ModelCubeStepHistoriesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Class to iterate over a collection in a foreach loop
		/// </summary>
		public class ModelCubeStepHistoriesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			/// <summary>
			/// Constructor obtaining an IEnumerator type
			/// </summary>
			/// <param name="baseEnum">New object of type IEnumerator</param>
			public ModelCubeStepHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			/// <summary>
			/// Move to the next element in the collection
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// Return the current ModelCubeStepHistory
			/// </summary>
			public ModelCubeStepHistory Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return(ModelCubeStepHistory) ((DictionaryEntry)obj).Value;

				}
			}
			/// <summary>
			/// Reset to the start of the collection
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// Indexer for the <see cref="ModelCubeStepHistory"/> class by providing the point of time in the collection.
		/// </summary>
		/// <remarks>
		/// <para><b>IMPORTANT:</b> Indexing history objects via Datetime can only retrieve ONE object - do not use this to allow complete access to all objects created at the same point of time. There could be several objects using the same timestamp but with different versions - normally you should rather use the int based GetHistoryByVersion() method instead to identify the right object!</para>
		///</remarks>
		public ModelCubeStepHistory this[System.DateTime Index]
		{
			get
			{
				// With several versions sharing one timestamp, whichever the hashtable yields
				// first is returned.
				return TimeStamp(Index);
			}
		}
		/// <summary>
		/// Get a version of an object at a given point in time
		/// </summary>
		private ModelCubeStepHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelCubeStepHistory modelCubeStepHistory = null;
			ModelCubeStepHistoriesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext())
			{
				modelCubeStepHistory = enumerator.Current;
				if(modelCubeStepHistory != null)
				{
					// Exact DateTime equality is required, so a time that differs by even one tick
					// does not match.
					if(modelCubeStepHistory.StampTime.Equals(TimeStamp))
						return modelCubeStepHistory;
				}
			}
			return null;
		}

		/// <summary>
		/// Method to retrieve an object by its version number
		/// </summary>
		/// <param name="Version">Int of version</param>
		/// <returns>Object found with the version or else null</returns>
		/// <remarks>This method allows to retrieve a specific version of an object</remarks>
		public ModelCubeStepHistory GetHistoryByVersion(int Version)
		{
			ModelCubeStepHistory modelCubeStepHistory = null;
			ModelCubeStepHistoriesEnumerator enumerator = GetEnumerator();
			while(enumerator.MoveNext())
			{
				modelCubeStepHistory = enumerator.Current;
				// Current is not checked for null here, unlike in TimeStamp.
				if(modelCubeStepHistory.StampVersion == Version)
						return modelCubeStepHistory;
			}
			return null;
		}

		/// <summary>
		/// Creates a new history object from a data row
		/// </summary>
		/// <param name="dr">DataRow with all informations needed - containing a Guid and Version</param>
		/// <returns>The new history object or null</returns>
		/// <remarks>This CreateMembermethod allows to initialize a new history object based on a metadata access</remarks>
		protected internal ModelCubeStepHistory CreateMember(DataRow dr)
		{
			ModelCubeStepHistory modelCubeStepHistory = m_Root.Factory.CreateModelCubeStepHistory(m_Root,m_Parent);
			if(modelCubeStepHistory != null)
				modelCubeStepHistory.RefreshStamp(dr);
			return modelCubeStepHistory;
		}
	}
}
