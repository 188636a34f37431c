using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Enumeration over the history of a model member
	/// </summary>
	public class ModelMemberHistories : DictionaryBase
	{
		/// <summary>
		/// Backing store is the DictionaryBase inner dictionary, keyed by StampVersion, so each
		/// version can appear at most once.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// Construction loads nothing; the collection stays empty until Init supplies a root and a
		/// parent.
		/// </summary>
		internal ModelMemberHistories() : base()
		{
			m_diction = Dictionary;    
		}
		/// <summary>
		/// Checks whether this collection already contains such an object.
		/// </summary>
		/// <param name="key">The identification.</param>
		/// <returns><see langword="true"/> if such an object is already contained, <see langword="false"/> otherwise.</returns>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		/// <summary>
		/// It is generally considered bad practice to call this function.
		/// Since all objects are tracked by the cache you should not use them
		/// after you cleared the collection.
		/// </summary>
		public void Clear()
		{
			// NOP
		}

		/// <summary>
		/// Inits the new instance.
		/// </summary>
		/// <param name="root">The root object.</param>
		/// <param name="Parent">The parent.</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			// Parent is kept only when non-null, so a second Init with null leaves the earlier
			// parent in place.
			m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}

			// Loading happens only while the collection is empty, so calling Init again on a
			// filled collection keeps the existing entries.
			InitializeCollection();
		}

		/// <summary>
		/// Populates the collection from the database if no objects 
		/// are contained in the collection.
		/// </summary>
		/// <returns>This method will return false if the collection was already initalized, otherwise it will populate and return true.</returns> 
		protected virtual bool InitializeCollection()
		{
			// An empty result from the database leaves Count at zero, so the next Init queries
			// again.
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// Gets the members.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// The parent identification is upper-cased before the lookup, so the parent must
				// be set before this runs or the call fails on a null parent.
				DataTable dt = m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());
				foreach(DataRow dr in dt.Rows)
				{
					ModelMemberHistory member = this.CreateMember(dr);
					if(member != null)
					{
						// A null from the factory is skipped rather than added.
						AddMemberToCollection(member);
					}
				}
			}
			catch(Exception ex)
			{
				// Rethrowing this way resets the stack trace to this method.
				throw ex;
			}
		}
		
		/// <summary>
		/// Adds the member to collection.
		/// </summary>
		/// <param name="Obj">The member to add.</param>
		internal void AddMemberToCollection(ModelMemberHistory Obj)
		{
			// Dictionary.Add throws on a duplicate key, so two rows with the same StampVersion
			// stop the load part-way.
			m_diction.Add(Obj.StampVersion, Obj);
		}
				
		/// <summary>
		/// Gets the <see cref="ModelMemberHistory"/> with the specified index.
		/// </summary>
		/// <param name="index">The index.</param>
		/// <returns></returns>
		public ModelMemberHistory this[int index] 
		{
			get { 
				// Positional access walks the hash-ordered dictionary, so index order is not
				// version order and each call costs O(n); an out-of-range or negative index
				// returns null.
				int count = -1;
				ModelMemberHistory obj = null;
				ModelMemberHistoriesEnumerator enumerator = this.GetEnumerator();
				while(enumerator.MoveNext())
				{
					count++;
					obj = enumerator.Current;
					if(count == index)
						return obj;
				}
				return null; 
			}
		}
		
		/// <summary>
		/// Gets the enumerator.
		/// </summary>
		/// <returns>ModelMemberHistoriesEnumerator</returns>
		private new ModelMemberHistoriesEnumerator GetEnumerator() 
		{
			return new ModelMemberHistoriesEnumerator(base.GetEnumerator());
		}

		#region TimeStamp search

		/// <summary>
		/// Gets the <see cref="ModelMemberHistory"/> with the specified index.
		/// </summary>
		public ModelMemberHistory this[DateTime Index] 
		{
			get {return TimeStamp(Index);}
		}

		/// <summary>
		/// Timestamps the specified start date.
		/// </summary>
		/// <param name="TimeStamp">The start date.</param>
		/// <returns>The member history object with the specified timestamp</returns>
		private ModelMemberHistory TimeStamp(DateTime TimeStamp)
		{
			ModelMemberHistory member = null;
			ModelMemberHistoriesEnumerator enumerator = this.GetEnumerator();
			while(enumerator.MoveNext())
			{
				member = enumerator.Current;
				if(member != null)
					if(member.StampTime.Equals(TimeStamp))
						return member;
			}
			return null;
		}
		#endregion

		/// <summary>
		/// Gets the history by version.
		/// </summary>
		/// <param name="Version">The version / stamp id.</param>
		/// <returns></returns>
		public ModelMemberHistory GetHistoryByVersion(int Version)
		{
			ModelMemberHistory member = null;
			ModelMemberHistoriesEnumerator enumerator = this.GetEnumerator();
			while(enumerator.MoveNext())
			{
				member = enumerator.Current;
				// Entries are keyed by version, so the dictionary could be queried directly; this
				// scan gives the same answer for unique versions.
				if(member.StampVersion == Version)
					return member;
			}
			return null;
		}

		/// <summary>
		/// Creates the member object from a <see cref="DataRow"/>.
		/// </summary>
		/// <param name="dr">The <see cref="DataRow"/> to create from.</param>
		/// <returns>The new instance</returns>
		protected internal ModelMemberHistory CreateMember(DataRow dr)
		{
			// The factory may return null, in which case no stamp is read and null is passed back.
			ModelMemberHistory obj = m_Root.Factory.CreateModelMemberHistory(m_Root, m_Parent);
			if(obj != null)
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}

		/// <summary>
		/// A class to enumerate this collection.
		/// </summary>
		public class ModelMemberHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// Initializes a new instance of the ModelMemberHistoriesEnumerator class, given its base enumerator.
			/// </summary>
			/// <param name="baseEnum">The base enumerator.</param>
			public ModelMemberHistoriesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves the pointer to the next objects.
			/// </summary>
			/// <returns><see langword="true"/> if the pointer could be moved, otherwise <see langword="false"/>.</returns>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			/// <summary>
			/// Gets the current object.
			/// </summary>
			/// <value>The object.</value>
			public ModelMemberHistory Current
			{	get 
					{  
						object obj = baseEnumerator.Current;
              
						// The base enumerator yields DictionaryEntry pairs; only the value is
						// exposed.
						return (ModelMemberHistory) ((DictionaryEntry) obj).Value; 
					}
			}

			/// <summary>
			/// Resets the pointer to its initial state.
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
	}
}
