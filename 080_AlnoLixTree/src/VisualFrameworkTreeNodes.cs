using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.EnVisualFramework;
using AlnoLix.Tools;
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
    #region VisualFrameworkTreeNodes collection
    // ***********************************************************
    /// <summary>
    /// Holds a collection of 'VisualFrameworkTreeNode'
    /// </summary>
    public class VisualFrameworkTreeNodes : DataCollectionBase
    {

	    #region Constructor
		/// <summary>
		/// Constructor
		/// </summary>
        /// <param name="Parent">Parent</param>
		/// <param name="ReadOnly">Collection is Readonly</param>
        protected internal VisualFrameworkTreeNodes( DataObjectBase Parent, bool ReadOnly ) : base( Parent, ReadOnly )
		{
		}
		#endregion
        #region Indexers
        /// <summary>
        /// VisualFrameworkTreeNodes access by GUID
        /// </summary>
        /// <param name="key">GUID as System.Guid.ToString()</param>
        public VisualFrameworkTreeNode this[ System.Guid key ]
        {
            get
            {
                // Refreshes against the stored time stamp and access hooks before reading, so the
                // lookup sees current members.
                CheckTimeStamp();

                OnAccess();
    
                object obj=m_diction[key];
                // A missing key returns null unless the root is set to throw, in which case the
                // caller gets MemberDoesNotExistOrIsNotAccessibleException.
                if (obj==null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return( (VisualFrameworkTreeNode)obj);
            }
        }

        /// <summary>
        /// VisualFrameworkTreeNodes access by index (numeric search from beginning)
        /// </summary>
        /// <param name="Index">index</param>
        public VisualFrameworkTreeNode this[int Index]
        {
            get
            {
                int i= -1 ;
                VisualFrameworkTreeNode TempObject=null;

                // Without an order list, position follows dictionary enumeration order.
                if( m_orderlist == null )
                {
                    foreach(VisualFrameworkTreeNode obj in this)
                    {
                        i++;
                        TempObject = obj;
                        if (i==Index)
                        {
                            return( TempObject );
                        }
                    }
                }
                else
	            {
                    // Members not yet in the order list are appended at the end, in dictionary
                    // order, before the index is resolved.
                    if( Index >= m_orderlist.Count )
                    {
                        DataObjectBase dobj;
            		    Guid     id;
                        foreach(System.Collections.DictionaryEntry entry in m_diction)
                        {
                            dobj = (DataObjectBase)entry.Value;
                            id = dobj.Identification ();
                            if( !m_orderlist.ContainsValue( id ) )
                            {
                                m_orderlist.Add( m_orderlist.Count, dobj.Identification ());
                            }
                        }
                    }

		            // Goes through the Guid indexer, so the time-stamp check and the
		            // throw-on-missing rule apply here too.
		            if( Index < m_orderlist.Count )
		            {
			            System.Guid guid = m_orderlist[Index];
			            return( this[guid] );
                    }
                }

                return null;
            }
        }
        #endregion
        #region GetEnumerator
        /// <summary>
        /// Get a typesafe enumerator
        /// </summary>
        /// <returns>enumerator</returns>
        public VisualFrameworkTreeNodesEnumerator GetEnumerator()
        {
            // Enumeration also triggers the time-stamp check and access hook first.
            CheckTimeStamp();
    
            OnAccess();
            
            return new VisualFrameworkTreeNodesEnumerator(base.GetEnumerator());
        }
        #endregion
        #region RummageTrashcan
        /// <summary>
        /// Go rummaging in the current trashcan
        /// </summary>
        /// <returns>VisualFrameworkTreeNode or Null</returns>
        public VisualFrameworkTreeNodes RummageTrashcan()
        {
            CheckTimeStamp();

            OnAccess();

            VisualFrameworkTreeNodes trash = new VisualFrameworkTreeNodes(null, true);
            trash.m_isTrash = true;
            trash.Root( this.Root() );
            // The trash collection copies this collection's where clause, so a refresh selects the
            // same set.
            trash.m_WhereClause = m_WhereClause;
            foreach(object obj in m_trashcan)
            {
                VisualFrameworkTreeNode temp = (VisualFrameworkTreeNode)((System.Collections.DictionaryEntry) obj).Value;
                if(temp != null)
                {
                    trash.m_diction.Add(temp.Identification(), temp);
                }
            }
            // Only when the cache is empty is the database asked, and the results are stored back
            // into m_trashcan for later calls.
            if( trash.Count==0 )
            {
                try
                {
                    trash.Refresh( true );
                    foreach(DataObjectBase obj in trash)
                    {
                        m_trashcan[obj.Identification()]=obj;
                    }
                }
                catch(Exception ex)
                {
                    // A refresh failure is logged and leads to a null result rather than an
                    // exception.
                    Log.LOG.WriteError(ex);
                }
            }
            if(trash.Count==0)
            {
                return null;
            }
            return trash;
        }
        #endregion

        #region Typesafe enumerator for IE use
        /// <summary>
        /// Typesafe enumerator
        /// </summary>
        public class VisualFrameworkTreeNodesEnumerator
        {
            private IEnumerator baseEnumerator;
			
            /// <summary>Constructor</summary>
            public VisualFrameworkTreeNodesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }
            
            /// <summary>Get next enumerator</summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            
            /// <summary>Get next one in the list</summary>
            public VisualFrameworkTreeNode Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    return (VisualFrameworkTreeNode) (((DictionaryEntry)(current)).Value);
                }
            }
            
            /// <summary>Reset</summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion
	    #region ObjectType
        /// <summary>
        /// ObjectType
        /// </summary>
        /// <returns>Type as string</returns>
        public override string ObjectType()
        {
            return( "VisualFrameworkTreeNode" );
        }
        #endregion
	    #region IdentificationColumn
		/// <summary>
		/// The column name of the identification in the db
		/// </summary>
		/// <returns>Id column name</returns>
		internal override string IdentificationColumn()
		{
            return( "ID" );
		}
		#endregion
	    #region IsSsoMember
		internal override bool IsSsoMember()
		{
			return false;
		}
        #endregion
	    #region MultipleParentType
        /// <summary>
        /// Returns true if this is a collection of different objects (Tree strucutre, Collections ) 
        /// </summary>
        /// <returns>true or false</returns>
        internal override bool MultipleParentType()
        {
            return true;
        }
        #endregion
	    #region CheckoutEnabled
        /// <summary>
        /// Return true if checkout is enabled for this object type
        /// </summary>
        /// <returns>true or false</returns>
        internal override bool CheckoutEnabled()
        {
            return true;
        }
        #endregion
	    #region Parent
        /// <summary>Parent</summary>
        /// <returns></returns>
		internal DataObjectBase Parent
        {
            get
            {
                return m_Parent;
            }
        }
        #endregion
		#region CreateMember
		// *****************************************************
		/// <summary>
		/// Create a new member of type VisualFrameworkTreeNode from the root database
		/// </summary>
		/// <param name="dr">Datarow from a dbTable</param>
		/// <returns>VisualFrameworkTreeNode</returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The identification column must hold a Guid string, or this throws FormatException.
			System.Guid id = new System.Guid(dr[this.IdentificationColumn()].ToString());
			VisualFrameworkTreeNode obj = this.Root().Factory.CreateVisualFrameworkTreeNode( id, this, this.IsReadOnly );
			// Don't touch the checked out dataobject (not valid - may be a provisional copy...)
			if( obj != null && !obj.IsValid && !obj.IsCheckedout )
			{
				obj.Refresh( dr );
			}

            // The stampstaus may have been changed with add/delete etc. So align the corect status directly
            try
            {
                // Sets status from the row's StampStatus; a missing or non-numeric value is
                // ignored and leaves the object as created.
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                obj.InitStatus(status, false );
                obj.PostInitialize();
            }
            catch ( Exception )
            {
            }
			return obj;
		}
		#endregion
		#region Add
		// ************************************************
		/// <summary>
		/// Add a new member to the collection
		/// </summary>
		/// <returns>a new VisualFrameworkTreeNode</returns>
		public VisualFrameworkTreeNode Add()
		{
			// A fresh Guid is used when the caller gives none.
			return Add(System.Guid.NewGuid());
		}
		#endregion
		#region Add(Guid)
		// ************************************************
		/// <summary>
		/// Overloaded function that allow to give an Guid as an input arguement when adding an object to an collection property
		/// This is necessary when adding similat object to an parent table containing the same guid
		/// </summary>
		/// <returns>a new VisualFrameworkTreeNode</returns>
		public VisualFrameworkTreeNode Add(System.Guid id)
		{
			OnAccess();

			VisualFrameworkTreeNode obj=null;

            // A read-only collection throws CollectionIsReadOnlyException instead of adding.
            if (!IsReadOnly)
            {
                obj = Root().Factory.CreateVisualFrameworkTreeNode( id, this, this.IsReadOnly);
                if (obj != null)
                {
                    // New members start as Dirty.
                    obj.InitStatus(EObjectStatus.New, true);
                    // Test if parent is same type as object
                    if(obj.GetType() == m_Parent.GetType()) obj.IDVisualFramework = ((VisualFrameworkTreeNode)m_Parent).IDVisualFramework;
                    else obj.IDVisualFramework = m_Parent.Identification ();
                    // Test if parent is same type as object
                    if(obj.GetType() == m_Parent.GetType()) obj.IDParentTreeNode = m_Parent.Identification ();

                    obj.PostInitialize();
                    AddMemberToCollection(obj);
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return( obj );
		}
		#endregion
    }
    #endregion	
}
