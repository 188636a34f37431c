using System;
using System.Data;
using System.Collections;
using AlnoLix.ServerAPI.Exceptions;
using AlnoLix.ServerAPI.Interfaces;
using AlnoLix.ServerAPI;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Messages;
using AlnoLix.ServerAPI.Exceptions.Message;
using AlnoLix.ServerAPI.Exceptions.ObjectBase;
using AlnoLix.Tools;
namespace AlnoLix.Tree
{
	/// <summary>
	/// Represents a collection of VisualFrameworkUserPermission.
	/// </summary>
	/// <remarks>
	/// Representative class for table: <b>ProjectOrModelUserPermission</b>.
	/// <P align="left">Description For Table ProjectOrModelUserPermission:.</P>
	/// </remarks>
	public class VisualFrameworkUserPermissions: DataCollectionBase
	{
		/// <summary>
		/// Represents an enumerator of VisualFrameworkUserPermission.
		/// </summary>
		public class VisualFrameworkUserPermissionsEnumerator
		{
			private IEnumerator baseEnumerator;
			/// <summary>
			/// Creates a new VisualFrameworkUserPermissionEnumerator objectt.
			/// </summary>
			public VisualFrameworkUserPermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator=baseEnum;
			}
	
			/// <summary>
			/// Moves to the next item in the collection.
			/// </summary>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext ();
			}
	
			/// <summary>
			/// The current VisualFrameworkUserPermission.
			/// </summary>
            public VisualFrameworkUserPermission Current 
			{
				get
				{
					object obj =baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry pairs, so the permission is taken
					// from Value. The key is ignored here.
					return (VisualFrameworkUserPermission)((DictionaryEntry)obj).Value;
				}
			}
			/// <summary>
			/// Resets the enumerator.
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset ();
			}
		}
	
		/// <summary>
		/// creates a new .ctor
		/// </summary>
		protected internal VisualFrameworkUserPermissions(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly)
		{
		}
	
		#region Collection functions
	
		/// <summary>
		/// The access to a element in the collection by the key property.
		/// If the key doesn't exists and the root property IndexerThrowsException is set to true than CollectionMemberDoesNotExistsException is thrown.
		/// </summary>
		public VisualFrameworkUserPermission this [Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object obj=m_diction[key];
				if (obj==null&&this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException (ObjectType(), key);
				}
				return (VisualFrameworkUserPermission)obj;
			}
		}
	
		/// <summary>
		/// Returns the VisualFrameworkUserPermission by index.
		/// </summary>
		public VisualFrameworkUserPermission this [int Index] 
		{
			get
			{
				// Starts at -1 so that the first successful MoveNext makes the count 0, matching a
				// zero-based Index.
				int count=-1;
				VisualFrameworkUserPermission currentSpec=null;
			
				if(m_orderlist==null)
				{
					VisualFrameworkUserPermissionsEnumerator enm=this.GetEnumerator();
					while (enm.MoveNext())
					{
						count++;
						currentSpec=enm.Current;
						if (count==Index) 
						{
							return currentSpec;
						}
					}
				}
				else
				{
					// The order list can hold fewer IDs than the dictionary. Any member not yet
					// listed is appended in dictionary enumeration order, so positions past the
					// known ones get filled before the lookup.
					if(Index>=m_orderlist.Count)
					{
						foreach(DictionaryEntry de in m_diction)
						{
							DataObjectBase obj=(DataObjectBase)de.Value;
							Guid id=obj.Identification();
							// The ContainsValue check keeps an ID from being listed twice. Without
							// it, repeated index access would keep growing the list.
							if(!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count,obj.Identification());
						}
					}
					if(Index<m_orderlist.Count)
					{
						Guid id=m_orderlist[Index];
						// Goes through the key indexer, so the timestamp check and the
						// IndexerThrowsException rule apply here too.
						return this[id];
					}
				}
	
				// An Index that is negative or past the last member returns null rather than
				// throwing.
				return null;
			}
		}//Default property
		#endregion
		/// <summary>
		/// Returns the Enumerator of this collection.
		/// </summary>
		public VisualFrameworkUserPermissionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new VisualFrameworkUserPermissionsEnumerator(base.GetEnumerator());
		}
	
		/// <summary>
		/// Removed items may be recovered with this method from the Trashcan.
		/// </summary>
		public VisualFrameworkUserPermissions RummageTrashcan()
		{
            CheckTimeStamp();
			OnAccess();
			// The trash view has no parent and is read-only. It shares this collection's root and
			// where clause, so a reload reads the same record set.
			VisualFrameworkUserPermissions coll=new VisualFrameworkUserPermissions (null, true);
			coll.m_isTrash=true;
			coll.Root(this.Root());
			coll.m_WhereClause=m_WhereClause;
			foreach (object o in m_trashcan)
			{
				VisualFrameworkUserPermission member=(VisualFrameworkUserPermission)((DictionaryEntry)o).Value;
				if(member!=null)
				{
					coll.m_diction.Add (member.Identification(),member);
				}
			}
			// If nothing is cached in the trashcan, the removed records are loaded from the
			// database. Each one is stored back into m_trashcan under its ID, so the next call is
			// served from the cache.
			if (coll.Count==0)
			{
				try
				{
					coll.Refresh (true);
					foreach (DataObjectBase trashed in coll)
					{
						m_trashcan[trashed.Identification()]=trashed;
					}
				}
				catch (Exception e)
				{
					// A failed load is only logged. The collection then stays empty and the method
					// returns null.
					LOG.WriteError (e);
				}
			}
			// Callers get null, never an empty collection, when nothing can be recovered.
			if (coll.Count==0)
			{
				return null;
			}
			return coll;
		}	
	
        #region Virtual functions
		/// <summary>
		/// Returns the object type. 
		/// </summary>
        /// <returns>"ProjectOrModelUserPermission"</returns>
		public override string ObjectType()
		{
			return "ProjectOrModelUserPermission";
		}
		internal override string IdentificationColumn()
		{
			return "ID";
		}		
		internal override bool IsSsoMember()
		{
			return false;
		}
		internal override bool MultipleParentType()
		{
			return true;
		}
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		/// <summary>
		/// wird fÃ¼r die Erzeugung eines Members verwendet.
		/// </summary>
		protected internal override DataObjectBase CreateMember (DataRow dr)
		{
			// The ID column is read as text and parsed to a Guid. A value that is not a Guid
			// throws here, before any member is created.
			Guid id=new Guid(dr[this.IdentificationColumn()].ToString());
			VisualFrameworkUserPermission member=Root().Factory.CreateVisualFrameworkUserPermission (id, this,this.IsReadOnly);
			// A member that is checked out keeps its local values and is not overwritten by the
			// row. Only members that are not yet valid are refreshed.
			if (member!=null && !member.IsValid && !member.IsCheckedout)
			{
                member.Refresh(dr);
			}
			try 
			{
				// Realtime Datenbankabgleich benÃ¶tigt Wissen Ã¼ber den Status, ob hinzugefÃ¼gt, gelÃ¶scht oder vorhanden...
				EObjectStatus status=(EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);
				member.PostInitialize();
			} 
			catch (Exception) 
			{
			}
			return member;

		}
		#endregion
		/// <summary>
		/// FÃ¼gt ein VisualFrameworkUserPermission hinzu.
        /// </summary>
        /// <returns>Gibt das neue Datenobjekt zurück.</returns>
		public VisualFrameworkUserPermission Add()
		{
			// Each call creates a fresh random ID. Use the overload to add a member with a known
			// ID.
			return this.Add(Guid.NewGuid());
		}

        /// <summary>
        /// FÃ¼gt ein VisualFrameworkUserPermission mit der ID des Parameters hinzu.
        /// </summary>
        /// <param name="id">Gibt die ID des neu hinzuzufÃ¼genden Datenobjektes an.</param>
        /// <returns>Gibt das neue Datenobjekt zurÃ¼ck.</returns>
		public VisualFrameworkUserPermission Add(Guid id)
		{
			OnAccess();
			VisualFrameworkUserPermission member=null;
			// Adding to a read-only collection always throws CollectionIsReadOnlyException. It
			// never returns null in that case.
			if (!this.IsReadOnly)
			{
				member =Root().Factory.CreateVisualFrameworkUserPermission (id, this, this.IsReadOnly);
					
				if (member!=null)
				{
					// The member is marked TouchedNew before it joins the collection, so it is
					// treated as a new record when saved.
					member.InitStatus (EObjectStatus.New, true);

                    // The VisualFramework link is only set when the owning object is a
                    // VisualFramework. Under any other parent it stays unset.
                    if (m_Parent is VisualFramework)
                    {
                        member.VisualFramework=(VisualFramework)m_Parent;
                    }

					// PostInitialize runs before AddMemberToCollection, so the member is fully
					// initialised when the collection sees it.
					member.PostInitialize();
					AddMemberToCollection (member);
				}
					
			}
			else
			{
				throw new CollectionIsReadOnlyException (ObjectType());
			}
			return member;
		}
	}

   
}
