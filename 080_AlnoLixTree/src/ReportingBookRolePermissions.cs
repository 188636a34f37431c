/*
 * Strongly typed collection of ReportingBookRolePermission objects over DataCollectionBase,
 * reading the base dictionary, order list and trashcan directly. Key lookup, enumeration and
 * trashcan access run CheckTimeStamp and OnAccess first; positional lookup reaches them through
 * the enumerator or the key indexer. CreateMember turns fetched rows into members, Add creates New
 * members linked to a parent ReportingBook, and the nested enumerator types the dictionary
 * entries.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Application;
using AlnoLix.ServerAPI.Infrastructures;

namespace AlnoLix.Tree
{
#region ReportingBookRolePermissions

/// <summary>
/// collection class for <see cref="ReportingBookRolePermission"/> with strong typing
/// </summary>
public partial class ReportingBookRolePermissions : DataCollectionBase
{
	protected internal ReportingBookRolePermissions( DataObjectBase Parent, bool ReadOnly ) : base( Parent, ReadOnly ) {}

	/// <summary>
	/// Get an item by key
	/// </summary>
	public new ReportingBookRolePermission this[ Guid key ]
	{
		get
		{
			CheckTimeStamp();
			OnAccess();
			object item = m_diction[ key ];
			// A null lookup result throws only when the root's IndexerThrowsException flag is set;
			// otherwise callers receive null.
			if  ( item == null && Root().IndexerThrowsException )
			{
				throw new MemberDoesNotExistOrIsNotAccessibleException( ObjectType(), key );
			}			
			return (ReportingBookRolePermission)item;
		}
	}

    /// <summary>
	/// Get an item by index
	/// </summary>
	public ReportingBookRolePermission this[ int Index ]
	{
		get
		{
            // Index is zero-based: count starts at -1 and rises before the comparison, so Index 2
            // returns the third enumerated item.
            int count = -1;

            ReportingBookRolePermission obj = null;
            if (m_orderlist == null)
            {
                foreach (ReportingBookRolePermission o in this)
                {
                    count++;
                    obj = o;
                    if (count == Index)
                        return obj;
                }
            }
            else
            {
                // Dictionary members not yet in the order list are appended under the next free
                // position, e.g. after 3 entries the next missing member gets key 3.
                if (Index >= m_orderlist.Count)
                {
                    foreach (System.Collections.DictionaryEntry entry in m_diction)
                    {
                        DataObjectBase member = (DataObjectBase)entry.Value;
                        Guid id = member.Identification();
                        if (!m_orderlist.ContainsValue(id))
                        {
                            m_orderlist.Add(m_orderlist.Count, member.Identification());
                        }
                    }
                }

                if (Index < m_orderlist.Count)
                {
                    Guid key = m_orderlist[Index];
                    return this[key];
                }
            }

            // Reached when no item has the requested position, even after the order list was
            // topped up.
            return null;

		}
	}
	
	/// <summary>
	/// Get enumerator
	/// </summary>
	public new ReportingBookRolePermissionsEnumerator GetEnumerator()
	{
		CheckTimeStamp();
		OnAccess();
		return new ReportingBookRolePermissionsEnumerator( base.GetEnumerator() );
	}

	/// <summary>
	/// shadow copies the trashcan and returns it as a new collection
	/// </summary>
	public new ReportingBookRolePermissions RummageTrashcan()
	{
		CheckTimeStamp();
		OnAccess();
		// The copy is read-only, has no parent, is flagged as trash and takes this collection's
		// root and where clause.
		ReportingBookRolePermissions objs = new ReportingBookRolePermissions( null, true );
		objs.m_isTrash = true;
		objs.Root( Root() );
		objs.m_WhereClause = m_WhereClause;
		foreach ( DictionaryEntry entry in m_trashcan )
		{
			ReportingBookRolePermission item = (ReportingBookRolePermission)entry.Value;
			if ( item != null )
			{
				objs.m_diction.Add( item.Identification(), item ); 
			}
		}
		// An empty in-memory trashcan is filled by Refresh(true), and each fetched object is
		// cached back into this collection's trashcan for later calls.
		if ( objs.Count == 0 )
		{
			try
			{
				objs.Refresh( true ); // lazy refreshes
				foreach ( DataObjectBase obj in objs )
				{
					m_trashcan[ obj.Identification() ] = obj;
				} 
			}
			catch( Exception ex )
			{
				LOG.WriteError(ex);
			}
		}
		// Failures in the refresh are logged and swallowed, so an empty result returns null rather
		// than an empty collection.
		if (objs.Count == 0)
		{
			return null;
		}
		return objs;
	}

	/// <summary>
	/// Always returns ObjectType() = "ReportingObjectRolePermission"
	/// </summary>
	public override string ObjectType()
	{
		return "ReportingObjectRolePermission";
	}

	internal override string IdentificationColumn()
	{
		return "ID";
	}

	internal override bool IsSsoMember() { return false; } 

	internal override bool MultipleParentType()
	{
		return true;
	}

	internal override bool CheckoutEnabled()
	{
		return true;
	}

	protected internal override DataObjectBase CreateMember( DataRow dr )
	{
		// An empty or malformed ID value makes the Guid constructor throw before the factory is
		// called.
		Guid id = new Guid( dr[ IdentificationColumn() ].ToString() );
		ReportingBookRolePermission item = Root().Factory.CreateReportingBookRolePermission( id, this, IsReadOnly );

		// Only an item that is neither valid nor checked out is refreshed from the row.
		if ( item != null && !item.IsValid && !item.IsCheckedout )
		{
			item.Refresh( dr );
		}
        // Any failure here, such as a missing StampStatus column or a null item from the factory,
        // is swallowed and the item is returned without status initialisation.
        try
        {
            int stamp = Convert.ToInt32(dr["StampStatus"]);
            item.InitStatus((EObjectStatus)stamp, false);
            item.PostInitialize();
        }
        catch (Exception)
        { }
		return item;
	}

	/// <summary>
	/// Adds a new <see cref="ReportingBookRolePermission"/> to this collection 
	/// </summary>
	public ReportingBookRolePermission Add()
	{		
		return Add(Guid.NewGuid());
	}

	/// <summary>
	/// Adds a new <see cref="ReportingBookRolePermission"/> to this collection 
	/// </summary>
	public ReportingBookRolePermission Add( Guid id )
	{
		OnAccess();
		ReportingBookRolePermission result = null;
		// A read-only collection throws; a null item from the factory makes the method return null
		// without adding anything.
		if ( !IsReadOnly )
		{
			ReportingBookRolePermission item = Root().Factory.CreateReportingBookRolePermission(id, this, IsReadOnly);
			if ( item != null )
			{
				// Status is set to New before the parent book is assigned, and PostInitialize runs
				// before the item enters the collection.
				item.InitStatus( EObjectStatus.New, true );
				if ( m_Parent is ReportingBook )
				{
					item.ReportingBook = (ReportingBook)m_Parent;
				}
				item.PostInitialize();
				AddMemberToCollection( item );
				result = item;
			}			
		}
		else
		{
			throw new CollectionIsReadOnlyException( ObjectType() );
		}
		return result;
	}

	#region Collection Enumerator

	/// <summary>
	/// Collection enumerator for <see cref="ReportingBookRolePermissions"/>		
	/// </summary>
	public class ReportingBookRolePermissionsEnumerator
	{
		IEnumerator baseEnumerator;		
		
		/// <summary>
		/// Constructor
		/// </summary>
		public ReportingBookRolePermissionsEnumerator( IEnumerator baseEnum)
		{
			baseEnumerator = baseEnum;
		}

		/// <summary>
		/// forwards to IEnumerator.MoveNext
		/// </summary>
		public bool MoveNext()
		{
			return baseEnumerator.MoveNext();			
		}

		/// <summary>
		/// A typesafe version of IEnumerator.Current
		/// </summary>
		public ReportingBookRolePermission Current
		{
			get
			{
				object item = baseEnumerator.Current;
				// Each base item must be a DictionaryEntry whose Value is a
				// ReportingBookRolePermission, or the casts throw.
				return (ReportingBookRolePermission)((DictionaryEntry)item ).Value;
			}
		}

		/// <summary>
		/// forwards to IEnumerator.Reset
		/// </summary>
		public void Reset()
		{
			baseEnumerator.Reset();
		}
	}
	#endregion
}
#endregion
}
