using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerConnect;

using Torvodex.Common.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// @INTERFACE
	/// Generic ModelSetHistory Collection class.
	/// Contains references to ModelSetHistory objects.
	/// </summary>
	public class ModelSetHistories : DictionaryBase
	{
		#region FINALS

		#endregion

		#region MEMBERS
		/// <summary>
		/// The dictionary view of this instance; entries are keyed by the history's StampVersion.
		/// </summary>
		private IDictionary m_diction = null;
		private Root m_Root = null;
		private DataObjectBase m_Parent = null;

		#endregion

		#region CREATION
		
		/// <summary>
		/// Members are loaded only through Init, so a new collection stays empty until Init is
		/// called.
		/// </summary>
		internal ModelSetHistories() : base()
		{
			m_diction = this;
		}

		#endregion CREATION
		
		#region INTERFACE

		/// <summary>
		/// @INTERFACE
		/// Checks if a ModelSetHistory with the specified key is contained in this
		/// collection. Method is required for performance.
		/// </summary>
		/// <returns>
		/// True if the ModelSetHistory is contained in this collection;
		/// otherwise false.
		/// </returns>
		public bool Contains(Int64 key)
		{
			return m_diction.Contains(key);
		}
		

		/// <summary>
		/// @INTERFACE
		/// Method to clean the collection.
		/// </summary>
		public void Clear()
		{
		}

		/// <summary>
		/// @INTERFACE
		/// initializes the collection from the database.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			// Parent is only replaced when non-null, so a null Parent keeps the earlier one;
			// GetMembers needs a parent and fails without one.
			m_Root = root;
			
			if(Parent != null)
			{
				m_Parent = Parent;
			}
			this.InitializeCollection();
		}

		/// <summary>
		/// @INTERFACE
		/// initializes the collection from the database.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
		    // Loading happens only while the collection is empty, so a second Init does not reload
		    // or duplicate rows.
		    if(this.Count == 0)
			{
				this.GetMembers();
				return true;
			}
			return false;
		}

		/// <summary>
		/// Each row of the parent's history IDs becomes one member; the parent identification is
		/// passed upper-cased.
		/// </summary>
		private void GetMembers()
		{
			try
			{
				//get the members using the object
				DataTable tab = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				ModelSetHistory obj;
				foreach(DataRow dr in tab.Rows)
				{
					obj = CreateMember(dr);
					// A row for which the factory yields no object is skipped.
					if(obj!= null)
						this.AddMemberToCollection(obj);
				}
			} 
			catch (Exception ex)
			{
				//eventually catch exceptions incl. Backend errors:
				//e.g. insufficient user rights.

				// do something or throw again
				throw ex;
			}
		}

        /// <summary>
        /// Keyed by StampVersion, so two histories with the same version make Add throw an
        /// ArgumentException.
        /// </summary>
        internal void AddMemberToCollection(ModelSetHistory Obj)
		{
			//add object to the collection (IDictionnary object)
            m_diction.Add(Obj.StampVersion, Obj);
		}
		
		/// <summary>
		/// @INTERFACE
		/// Accessor to ModelSetHistory items in this collection by position.
		/// </summary>
		/// <remarks>
		/// Returns <c>null</c> if the position is not contained in this collection.
		/// </remarks>
		public ModelSetHistory this[int index]
		{
			get
			{
                // Position follows the enumeration order of the dictionary, not the version order;
                // each lookup walks from the start.
                int i = -1;
                ModelSetHistory obj = null;
                ModelSetHistoriesEnumerator it = GetEnumerator();

                while (it.MoveNext())
                {
                    i++;
                    obj = it.Current;

                    if (i == index)
                    {
                        return obj;
                    }
                }
				// An index below zero or past the end returns null rather than throwing.
				return null;
			}
		}
		
		/// <summary>
		/// @INTERFACE
		/// Returns a ModelSetHistoriesEnumerator object which is used to enumerate the ModelSetHistory items in this
		/// collection. 
		/// </summary>
		private ModelSetHistoriesEnumerator GetEnumerator()
		{
			return new ModelSetHistoriesEnumerator(base.GetEnumerator());
		}



		
		#region ModelSetHistoryEnumerator
		/// @INTERFACE
		/// The inner ModelSetHistoryEnumerator class is used to step through the
		/// ModelSetHistories collection items.
		/// <seealso>
		/// ModelSetHistories
		/// </seealso>
		public class ModelSetHistoriesEnumerator
		{
			IEnumerator baseEnumerator;
			
			public ModelSetHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			
			/// <summary>
			/// @INTERFACE
			/// Moves to the next object in the collection.
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			/// <sumary>
			/// @INTERFACE
			/// Returns the next ModelSetHistory object in the collection.
			/// </sumary>
			public ModelSetHistory Current
			{
				get
				{
					DictionaryEntry obj = (DictionaryEntry)baseEnumerator.Current;
					return (ModelSetHistory)obj.Value;
				}
			}
			
			/// <summary>
			/// @INTERFACE
			/// Method to set the enumerator to its initial position, before the
			/// first item of the collection.
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		
		} // class ModelSetHistoriesEnumerator

		#endregion
		#endregion

		#region EVENTS

		#endregion

		#region IMPLEMENTATION

        public ModelSetHistory this[DateTime Index]
		{
			get
			{
                return TimeStamp(Index);
			}
		}
		

		
		/// <summary>
		/// Linear scan for an exact StampTime match; the first hit in enumeration order wins, and
		/// no match gives null.
		/// </summary>
		private ModelSetHistory TimeStamp(DateTime TimeStamp)
		{
		    ModelSetHistory obj = null;
		    ModelSetHistoriesEnumerator enu = GetEnumerator();
		    while(enu.MoveNext())
			{
				obj = enu.Current;
				if (obj != null)
				{
					if (obj.StampTime.Equals(TimeStamp))
					{
						return obj;
					}
				}
			}
			return null;
		}

		public ModelSetHistory GetHistoryByVersion(int Version)
		{
		    ModelSetHistory obj = null;
		    ModelSetHistoriesEnumerator enu = GetEnumerator();
		    while(enu.MoveNext())
			{
                obj = enu.Current;
                // Unlike the timestamp lookup, a null entry here would throw.
                if (obj.StampVersion == Version)
				{
					return obj;
				}
			}
			return null;
		}

		protected internal ModelSetHistory CreateMember(DataRow dr)
		{
			// Each member is bound to the collection's root and parent, and only its stamp fields
			// come from the row.
			ModelSetHistory obj = m_Root.Factory.CreateModelSetHistory(this.m_Root,this.m_Parent);
			if (obj != null)
			{
				obj.RefreshStamp(dr);
			} 
			
			return obj;
		}
		#endregion
	} // class ModelSetHistories
} // namespace
