/*
 * Holds ReportingFolder members under a parent that may itself be a ReportingFolder. Members are
 * kept in the DataCollectionBase dictionary, order list and trash cache. Enumeration and lookups
 * by Guid or case-insensitive name call CheckTimeStamp and OnAccess first, while the position
 * indexer may extend the order list from the dictionary. CreateMember makes a folder from a row
 * typed by IDReportingFolderType, and RummageTrashcan returns deleted folders as a read-only
 * collection. Add sets IDReporting and the parent-folder link depending on whether the parent is a
 * folder, so nested folders inherit their reporting identification from the folder above.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using System.Collections.Generic;
using AlnoLix.Tree;

namespace AlnoLix.Tree
{	

	public class ReportingFolders : DataCollectionBase
	{
		/// <summary>
		/// ReportingFolders Constructor
		/// </summary>
		protected internal ReportingFolders( DataObjectBase Parent, bool ReadOnly ) : base(Parent, ReadOnly) { }
		
		/// <summary>
		/// GetEnumerator
		/// </summary>
		public ReportingFoldersEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingFoldersEnumerator( base.GetEnumerator() ) ;
		}

		/// <summary>
		/// RummageTrashcan
		/// </summary>
		public ReportingFolders RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view has no parent and is read-only. It is flagged as trash and receives
			// this collection's root and where clause before it can be refreshed.
			ReportingFolders trashList = new ReportingFolders(null, true);
			trashList.m_isTrash = true;
			trashList.Root(Root());
			trashList.m_WhereClause = m_WhereClause;
            // Cached deleted folders are copied over first; null cache values are skipped.
            foreach (DictionaryEntry kvp in m_trashcan)
            {
                ReportingFolder result = (ReportingFolder)kvp.Value;
				if (result != null)
				{
					trashList.m_diction.Add(result.Identification(), result);
				}
			}
			// A database read through Refresh(true) happens only when the cache gave nothing. Each
			// folder read is written into m_trashcan under its identification, so the next call
			// uses the cache. Errors are logged and leave the list empty.
			if (trashList.Count == 0)
			{
				try
				{
					trashList.Refresh(true);
					foreach (DataObjectBase readObj in trashList)
					{
						m_trashcan[readObj.Identification()] = readObj;
					}
				}
				catch (Exception ex)
				{
					Log.LOG.WriteError(ex);
				}
			}

			// Callers get null, not an empty collection, when there are no deleted folders.
			if (trashList.Count == 0)
				trashList = null;

			return trashList;
		}
		
		/// <summary>
		/// Indexor
		/// </summary>
		public ReportingFolder this[ Guid key ]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj = m_diction[key];
				// A null lookup throws only if the root's IndexerThrowsException flag is set;
				// otherwise null is returned.
				if(obj == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ReportingFolder) obj;
			}
		}
		
		/// <summary>
		/// Indexor
		/// </summary>
		public ReportingFolder this[ int Index ]
		{
			get
			{
				int i = -1 ;
				ReportingFolder r = null ;

				// With no order list, the index is matched to a running count over the
				// enumeration. Negative or out-of-range values give null.
				if ( m_orderlist == null )
				{
					ReportingFoldersEnumerator e = GetEnumerator();
					while ( e.MoveNext() )
					{
						i++ ;
						r = e.Current ;

						if ( i == Index )
						{
							return r ;
						}
					}
				}
				else
				{
					// When the index reaches past the ordered entries, every folder missing from
					// m_orderlist is appended at the next slot, and the list keeps that growth.
					// Example: 1 ordered entry and 3 folders, Index 2 fills slots 1 and 2, then
					// returns slot 2's folder via the Guid indexer.
					if ( Index >= m_orderlist.Count )
					{
						//----- if index is larger than existing ordered items count, fill in the remaining items from diction
						DataObjectBase obj;
						Guid key;
                        foreach (DictionaryEntry kvp in m_diction)
                        {
                            obj = (DataObjectBase)kvp.Value;
							key = obj.Identification();
							if ( ! m_orderlist.ContainsValue(key) )
								m_orderlist.Add(m_orderlist.Count, obj.Identification());
						}
					}
					if ( Index < m_orderlist.Count )
					{
						Guid key = m_orderlist[Index];
						return (this[key]); 
					}
				}

				return null ;
			}
		}

        /// <summary>
        /// Turns base enumerator items, which are dictionary entries, into ReportingFolder values
        /// by casting each entry's value. A mismatched item makes Current throw
        /// InvalidCastException.
        /// </summary>
        public class ReportingFoldersEnumerator 
		{
			IEnumerator baseEnumerator;
			
			public ReportingFoldersEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ReportingFolder Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ReportingFolder) ((DictionaryEntry) obj).Value;
				}
			}
			
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// Indexor
		/// </summary>
		public ReportingFolder this[ string memberName ]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ReportingFolder member = Name(memberName);
				// The same IndexerThrowsException rule as the Guid indexer decides between
				// throwing and returning null.
				if ( member == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);

				return member ;
			}
		}
		
		/// <summary>
		/// ContainsName
		/// </summary>
		public bool ContainsName( string name )
		{
			return ( Name(name) != null ) ;
		}
		
		/// <summary>
		/// Name
		/// </summary>
		private ReportingFolder Name( string membername )
		{
			// Upper-cases both names, so matching ignores case, and skips folders without a name.
			// The first match in enumeration order is returned. Looping over this collection calls
			// the typed GetEnumerator, which runs CheckTimeStamp and OnAccess.
			if ( membername == null ) return null;
            foreach (ReportingFolder member in this)
			{
				if ( member != null && member.Name != null && member.Name.ToUpper().Equals(membername.ToUpper()) )
				{
					return member;
				}
			}
			return null;
		}

		/// <summary>
		/// ObjectType
		/// </summary>
		public override string ObjectType() { return "ReportingFolder";	}
		
		/// <summary>
		/// IdentificationColumn
		/// </summary>
		internal override string IdentificationColumn() { return "ID"; }
		
		/// <summary>
		/// IsSsoMember
		/// </summary>
		internal override bool IsSsoMember() { return false; }
		
		/// <summary>
		/// MultipleParentType
		/// </summary>
		internal override bool MultipleParentType() { return true; }
		
		/// <summary>
		/// CheckoutEnabled
		/// </summary>
		internal override bool CheckoutEnabled() { return true; }
				
		/// <summary>
		/// Parent
		/// </summary>
		internal DataObjectBase Parent
		{
			// The parent is returned uncast as DataObjectBase, because Add handles both a
			// ReportingFolder parent and any other parent type.
			get { return this.m_Parent; }
        }

       
		/// <summary>
		/// CreateMember
		/// </summary>
		protected internal override DataObjectBase CreateMember( DataRow dr )
		{
			// The ID and IDReportingFolderType columns must contain Guid text, or the Guid
			// constructor throws from here.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ReportingFolder member = Root().Factory.CreateReportingFolder( id, new Guid(dr["IDReportingFolderType"].ToString()), this, IsReadOnly) ;
			// Only a folder that is not valid and not checked out takes its values from the row,
			// which keeps checked-out changes intact.
			if ( member != null && ! member.IsValid && ! member.IsCheckedout )
			{
				member.Refresh( dr );
			}
			// Exceptions from reading StampStatus or initializing are swallowed. The folder is
			// returned regardless, possibly without its status, and a null from the factory comes
			// back as null.
			try
			{
				EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);
				member.PostInitialize();
			}
			catch( Exception )
			{}
			return member;
		}

		/// <summary>
		/// Add
		/// </summary>		
		public ReportingFolder Add( Guid idIDReportingFolderType )
		{
			// Assigns a newly generated Guid as the folder's identifier.
			return Add( Guid.NewGuid(), idIDReportingFolderType );
		}
		/// <summary>
		/// Add
		/// </summary>
		public ReportingFolder Add( Guid id, Guid idIDReportingFolderType )
		{
			OnAccess();
			ReportingFolder result = null;
			// A read-only collection throws CollectionIsReadOnlyException. A null from the factory
			// adds nothing and returns null.
			if ( IsReadOnly == false )
			{
				ReportingFolder newMember = Root().Factory.CreateReportingFolder( id, idIDReportingFolderType, this, IsReadOnly );
				if ( newMember != null )
				{
					newMember.InitStatus(EObjectStatus.New, true);
					newMember.ReportingFolderTypeID = idIDReportingFolderType;
                    // Runtime types are compared exactly. When the parent has the new folder's
                    // type, the folder records the parent as its parent folder and copies the
                    // parent folder's IDReporting. Otherwise the parent's own identification
                    // becomes IDReporting, and IDReportingParentFolder is not set here. Example:
                    // child C added under folder F, where F has IDReporting R, gets parent folder
                    // F and IDReporting R. A folder added directly under object R gets IDReporting
                    // R.
                    if (newMember.GetType() == m_Parent.GetType())
                    {
                        newMember.IDReportingParentFolder = m_Parent.Identification();
                    }
                    if (newMember.GetType() == m_Parent.GetType())
                    {
                        newMember.IDReporting = ((ReportingFolder)m_Parent).IDReporting;
                    }
                    else
                    {
                        newMember.IDReporting = m_Parent.Identification();
                    }
					// PostInitialize runs only after status, type and reporting links are set, and
					// just before the folder joins the collection.
					newMember.PostInitialize();
					AddMemberToCollection( newMember );
					result = newMember;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return result;
		}
	}	
}
