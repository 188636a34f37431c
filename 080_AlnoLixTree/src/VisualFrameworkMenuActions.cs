/*
 * Holds the VisualFrameworkMenuAction objects that belong to one parent, keyed by their Guid in
 * m_diction. Every read path runs CheckTimeStamp and then OnAccess before touching the store.
 * Members come either from data rows through CreateMember or from Add, which makes new objects.
 * Add links the parent menu when there is one. RummageTrashcan builds a separate read-only
 * collection from this collection's m_trashcan. It loads the trash from the store only when that
 * cache is empty and writes any results back into the cache.
 */
#region


using System;
using System.Collections;
using System.Data;

using AlnoLix.ServerAPI.Database;

using AlnoLix.Tools;
using AlnoLix.Tools.Exceptions;
using AlnoLix.Tools.Log;

#endregion

namespace AlnoLix.Tree
{	/// <summary>
	/// AlnoLix - VisualFrameworkMenuActions
	/// </summary>
	public class VisualFrameworkMenuActions : DataCollectionBase
	{
		#region code behind this class
		// constructor
		protected internal VisualFrameworkMenuActions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) {}

		// ByKey ##
		public VisualFrameworkMenuAction this[Guid key] 
		{
			get 
			{	
				// Runs in the same order as in GetEnumerator and RummageTrashcan, so a lookup
				// first checks the stamp and then gives OnAccess its chance to load.
				CheckTimeStamp();
				OnAccess();
				VisualFrameworkMenuAction ret = (VisualFrameworkMenuAction) m_diction[key];
				// A missing key yields null unless Root().IndexerThrowsException is set; then the
				// object type and key are reported in the exception.
				if (ret == null && Root().IndexerThrowsException) 
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return ret; 
			} 
		}


		// ByIndex ##
		// Key is getter!! or Index (Error!)
		public VisualFrameworkMenuAction this[int Index]
		{
			get 
			{
				int i = -1; VisualFrameworkMenuAction ret = null;
				// Without an order list, Index counts positions in enumeration order; any index
				// outside the range falls through to null.
				if (m_orderlist == null)
				{
					foreach (VisualFrameworkMenuAction bo in this)
					{
						i++;
						ret = bo;
						if (i == Index)
						{
							return ret;
						}
					}
				}
				else
				{
					// Members absent from the order list are appended at the end. For example,
					// with 3 listed ids, 5 members and Index 4, the two unlisted members take
					// positions 3 and 4, and position 4 is returned.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry de in m_diction)
						{
							DataObjectBase dbBase = (DataObjectBase)de.Value;
							Guid idThis = dbBase.Identification( );
							if (!m_orderlist.ContainsValue(idThis))
							{
                                m_orderlist.Add(m_orderlist.Count, dbBase.Identification( ));
							}
						}
					}
					if (Index<m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						// Goes through the Guid indexer, so a listed id that is no longer in the
						// dictionary can throw when IndexerThrowsException is set.
						return this[id];
					}
				}
				return null;
			}
		}
		public VisualFrameworkMenuActions.VisualFrameworkMenuActionsEnumerator GetEnumerator() 
		{
			CheckTimeStamp();
			OnAccess();
			// foreach over this type binds to this public method, which is how the int indexer
			// gets typed members.
			return new VisualFrameworkMenuActions.VisualFrameworkMenuActionsEnumerator(base.GetEnumerator());
		}

		public VisualFrameworkMenuActions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view has no parent and is read-only. It shares this collection's root and
			// where clause.
			VisualFrameworkMenuActions ret = new VisualFrameworkMenuActions(null, true);
			ret.m_isTrash = true;
			ret.Root( this.Root( ));
			ret.m_WhereClause =  this.m_WhereClause;
			// Null entries in the trash cache are skipped.
			foreach ( DictionaryEntry de in this.m_trashcan  )
			{
				VisualFrameworkMenuAction m = (VisualFrameworkMenuAction) de.Value;
				if ( m != null ) 
                    ret.m_diction.Add( m.Identification( ), m );
			}
			if (ret.Count ==0)
			{
				try { 
					// Only an empty cache triggers a load. Loaded members are stored back into
					// m_trashcan by id, so later calls are served from it. Failures are logged,
					// not thrown.
					ret.Refresh( true);
					foreach(DataObjectBase member in ret)
					{
                        m_trashcan[member.Identification( )] = member;
					}
				} 
				catch (Exception e) {AlnoLix.Tools.Log.LOG.WriteError(e);}
			}
			// An empty trash gives null, not an empty collection.
			if (ret.Count ==0) return null;
			return ret;
		}

		public override string ObjectType() { return "VisualFrameworkMenuAction"; }

		internal override string IdentificationColumn() { return "ID"; }

		internal override bool IsSsoMember() { return false;} // StampOwnerSingleSignOn - there is only one object of this type
		
		// if this CollectionClass has a TimeStampOwner other as the parent 
		internal override bool MultipleParentType() { return true; }

		internal override bool CheckoutEnabled() { return true; }
		
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{	// always use a new objekt
            // new Guid(string) throws FormatException when the ID text is empty or malformed, so
            // such a row aborts CreateMember.
            Guid id = new Guid( dr[IdentificationColumn( )].ToString( ));
			VisualFrameworkMenuAction bo = Root().Factory.CreateVisualFrameworkMenuAction(id, this, IsReadOnly);
			// Row values are applied only to an object that is neither valid nor checked out, so
			// one that already is keeps its in-memory values.
			if ( bo != null && !bo.IsValid && !bo.IsCheckedout )  // bedingung wegen hirarchieladen einer kollektion
				bo.Refresh(dr);
			try
			{
				// Any exception here is swallowed, including a NullReferenceException from a null
				// object or a missing StampStatus column. The object is then returned without its
				// status set.
				EObjectStatus stampStatus = (EObjectStatus) Convert.ToInt32( dr["StampStatus"]);
				bo.InitStatus(stampStatus, false);
				bo.PostInitialize();
			}
			catch(Exception) {}
			return bo;
		}

		// create as many objects as you want
		public VisualFrameworkMenuAction Add() { return Add( Guid.NewGuid());}
		public VisualFrameworkMenuAction Add(Guid id)
		{
			// OnAccess runs even for a read-only collection, before the exception below.
			OnAccess();
			VisualFrameworkMenuAction ret = null;
			if (!IsReadOnly)
			{
				VisualFrameworkMenuAction bo = Root().Factory.CreateVisualFrameworkMenuAction(id, this, IsReadOnly);
				if (bo != null)
				{
					// The new object is marked New and linked to the parent menu before
					// PostInitialize and before it enters the collection. A parent of any other
					// type leaves the link unset.
					bo.InitStatus(EObjectStatus.New, true);
					if (m_Parent is VisualFrameworkMenu) bo.VisualFrameworkMenu = (VisualFrameworkMenu) m_Parent; // set ParentID as needed
					bo.PostInitialize();				    
					AddMemberToCollection(bo);
					ret = bo;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException( ObjectType() );
			}
			return ret;
		}
		#endregion

		#region subclass iterator
		// Custom Enumerator
		public class VisualFrameworkMenuActionsEnumerator
		{
			private IEnumerator baseEnumerator;
		
			public VisualFrameworkMenuActionsEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
		
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
		
			public VisualFrameworkMenuAction Current
			{
				get
				{	
					object dictEntry = this.baseEnumerator.Current;
                    // Unwraps the DictionaryEntry from the base enumerator; calling it before
                    // MoveNext lets the base enumerator throw.
                    return (VisualFrameworkMenuAction) ((DictionaryEntry)dictEntry).Value;
				}
			}
		
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
