using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;

// This file will be rewrited by generator. All changes made by hand will be lost.


namespace AlnoLix.Tree
{
    /// <summary>
    /// Collection of ModelTable
    /// </summary>
    public class ModelTables : DataCollectionBase
    {
        /// <summary>
        /// <br>MemberType: AlnoLix.Tree.ModelTable</br>
        /// <br>Attribute type: Composition</br>
        /// <br>Multiplicity: 0 or 1 - *</br>
        /// </summary>
        protected internal ModelTables(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }
        /// <summary>
        /// Gets the ModelTable with the specified identification.
        /// <value>Identification of the wanted member.</value>
        /// </summary>
        public ModelTable this[Guid key]
        {
            get
            {
                // A missing key returns null unless Root().IndexerThrowsException is set, in which
                // case it throws.
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                if (obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                
                return (ModelTable)obj;
            }
        }
        /// <summary>
        /// Gets the ModelTable at the specified index.
        /// <value>Index of the wanted member.</value>
        /// </summary>
        public ModelTable this[int Index]
        {
            // Index is zero based, and an index out of range returns null instead of throwing.
            get
            {
                // Force loading of all elements if we need index based access.
                int count = -1;
                ModelTable obj = null;
                if ( m_orderlist == null )
                {
                    // Order is not defined. Use enumerator.
                    ModelTablesEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        count++;
                        obj = enumerator.Current;
                        if (count == Index)
                        {
                            return obj;
                        }
                    }
                }
                else
                {
                    // If Index is beyond the ordered list, loaded members not yet in it are
                    // appended in dictionary order. For example, with 3 ordered entries and 5
                    // loaded, the other 2 become positions 3 and 4.
                    if ( Index >= m_orderlist.Count )
                    {
                        // Load rest of the members of collection (duplicates are filtered out).
                        DataObjectBase dobj;
                        Guid ma;
                        foreach ( DictionaryEntry entry in m_diction )
                        {
                            dobj = (DataObjectBase) entry.Value;
                            ma = dobj.Identification();
                            if ( !m_orderlist.ContainsValue(ma) )
                            {
                                m_orderlist.Add(m_orderlist.Count, dobj.Identification());
                            }
                        }
                    }
                    if ( Index < m_orderlist.Count )
                    {
                        // We can use already sorted list for indexed based access.
                        Guid pk;
                        pk = m_orderlist[Index];
                        return this[pk];
                    }
                }
                return null;
            }
        }
        #region Enumerator
        /// <summary>
        /// Class ModelTablesEnumerator.
        /// </summary>
        public class ModelTablesEnumerator
        {
            private IEnumerator baseEnumerator;

            /// <summary>
            /// Constructor
            /// </summary>
            public ModelTablesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary>
            /// Move to next element in collection.
            /// </summary>
            /// <value></value>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            /// <summary>
            /// Gets current element.
            /// <value></value>
            /// </summary>
            public ModelTable Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    return (ModelTable)(((DictionaryEntry)obj).Value);
                }
            }
            /// <summary>
            /// Resets enumeration.
            /// </summary>
            /// <value></value>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        /// <summary>
        /// Returns an enumerator for collection.
        /// </summary>
        public ModelTablesEnumerator GetEnumerator ()
        {
            // Load collection.
            CheckTimeStamp();
            OnAccess();
            return new ModelTablesEnumerator(base.GetEnumerator());
        }
        #endregion
        #region Trashcan
        /// <summary>
        /// Returns null, not an empty collection, when no trashed ModelTable is found locally or in
        /// the database.
        /// </summary>
        public ModelTables RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();

            // Create collection of trash.
            ModelTables col = new ModelTables(null, true);
            // The trash collection is read-only and copies this where clause, so Refresh reads the
            // same scope from the trash.
            col.m_isTrash = true;
            col.Root(Root());
            col.m_WhereClause = m_WhereClause;

            // Try load directly from local cache.
			foreach ( DictionaryEntry entry in m_trashcan )
			{
				ModelTable obj = (ModelTable) entry.Value;
				if ( obj != null )
				{
					col.m_diction.Add(obj.Identification(), obj);
				}
			}

            // Load from database is needed.
            if ( col.Count == 0 )
            {
                try
                {
                    col.Refresh(true);
                    foreach ( DataObjectBase dobj in col )
                    {
                        m_trashcan[dobj.Identification()] = dobj;
                    }
                }
                catch ( Exception e )
                {
                    // A failed load is logged and not rethrown, so callers see it only as a null
                    // result.
                    LOG.WriteError( e );
                }
            }

            if ( col.Count == 0 )
            {
                return null;
            }
            return col;
        }
        #endregion
        #region Named properties
		/// <summary>
		/// Gets the ModelTable with the specified MemberName.
		/// <value>MemberName of the wanted member.</value> 
		/// </summary>
		public ModelTable this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelTable obj = Name(memberName);
				if ( obj == null && Root().IndexerThrowsException )
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return obj;
			}
		}
		/// <summary>
		/// Returns true if collection has any member with the specified name.
		/// </summary>
		/// <param name="name">Name of the member.</param>
		/// <returns>True if collection has member with the specified name.</returns>
		public bool ContainsName(string name)
		{
			return ( Name(name) != null );
		}
		/// <summary>
		/// Matching ignores case, the first match wins, and members with a null Name are skipped.
		/// </summary>
		private ModelTable Name(string membername)
		{
			if ( membername == null )
			{
				return null;
			}

			ModelTable obj = null;
			ModelTablesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				if ( obj != null && obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()) )
				{
					return obj;
				}
			}
			return null;
		}
		#endregion
		#region Property Identification

		/// <summary>
		/// Returns Type of the Object in collection
		/// </summary>
		/// <returns>Returns Type of the Object in collection</returns>
		public override string ObjectType()
		{
			return "ModelTable";
		}


		internal override string IdentificationColumn()
		{
			return "ID";
		}


		internal override bool IsSsoMember ()
		{
			return false;
		}


		internal override bool MultipleParentType ()
		{
			return true;
		}

		internal override bool CheckoutEnabled ()
		{
			return true;
		}
		#endregion

		#region Relations

		internal Model Parent
		{
			get {return (Model)m_Parent;}
		}
		#endregion

        #region CreateMember
        /// <summary>
        /// Creating new Object in collection based on data row
        /// </summary>
        /// <param name="dr">Data row from where to collect data</param>
        /// <returns>Returns DataObjectBase</returns>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
			// The ID column must hold Guid text; the Guid constructor throws on anything else, and
			// this line is outside the try.
			Guid identification = new Guid(dr[IdentificationColumn()].ToString());
            ModelTable obj = Root().Factory.CreateModelTable(identification, this, IsReadOnly);
            // Row data is applied only to objects that are not yet valid and not checked out, so
            // local checked-out edits are kept.
            if ( obj != null && !obj.IsValid && !obj.IsCheckedout )
            {
                obj.Refresh(dr);
            }
            // A missing or bad StampStatus column is ignored, and PostInitialize is skipped when
            // that happens.
            try
            {
                EObjectStatus stamp = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(stamp, false);
                obj.PostInitialize();
            }
            catch (Exception)
            {
            }
			return obj;
        }
        #endregion
        #region Add
		/// <summary>
		/// Adds new ModelTable to collection.
		/// </summary>
		public ModelTable Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Adds new ModelTable to collection.
		/// </summary>
        public ModelTable Add(Guid id)
		{
			// Read-only collections throw instead of returning null; IDModel is set from the
			// parent before the member is added.
			OnAccess();
			ModelTable obj = null;
			if ( !IsReadOnly )
			{
                obj = Root().Factory.CreateModelTable(id, this, IsReadOnly);
				if ( obj != null )
				{
					obj.InitStatus(EObjectStatus.New, true);
					obj.IDModel = m_Parent.Identification(); // set relation
					obj.PostInitialize();
					AddMemberToCollection(obj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException (ObjectType());
			}
			return obj;
		}
        #endregion

    }
}
