using System;
using AlnoLix.Tools.Log;
using System.Data;
using Torvodex.Common.Tools;
using System.Collections;
using AlnoLix.ServerAPI.Database;
namespace AlnoLix.Tree
{
	/// <summary>
	/// This class is referred to by <code>AlnoLix.Tree.ApplicationBookingStore</code>.<br />
	/// <br />A <code>AlnoLix.Tree.ApplicationParticipation</code>-Collection (auto-dereferencing) that is contained within a <code>AlnoLix.Tree.ApplicationBookingStore</code>.
    /// <br />A related class is <code>AlnoLix.Tree.ApplicationParticipation</code>.
	/// <br />
	/// </summary>
	public class ApplicationParticipations : DataCollectionBase
	{
		/// <summary>
		/// Only the owning booking store (or a trash copy) creates this collection; ReadOnly is
		/// passed to every member the factory makes.
		/// </summary>
		protected internal ApplicationParticipations(DataObjectBase Parent, bool ReadOnly) : 
				base(Parent, ReadOnly)
		{
		}
		
        /// <summary></summary>
        /// <returns>
        ///	<list type="block">
        ///		<item>
        ///			<description> 
        ///          <see cref="AlnoLix.Tree.ApplicationParticipation">AlnoLix.Tree.ApplicationParticipation</see>-Object or null, if no object could be retrieved
        ///			</description> 
        ///		</item>
        ///	</list>
        /// </returns>
		public ApplicationParticipation this[System.Guid key]{
            get
			{
				CheckTimeStamp();
			    OnAccess();
                object o = m_diction[key];
			    // A missing key yields null unless the root is configured to throw, so callers
			    // must handle both outcomes.
			    if (o == null && Root().IndexerThrowsException)
			    {
			        throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
			    }
				return (ApplicationParticipation)o;
			}
		}
		
        /// <summary></summary>
        /// <returns>
        ///	<list type="block">
        ///		<item>
        ///			<description> 
        ///          <see cref="AlnoLix.Tree.ApplicationParticipation">AlnoLix.Tree.ApplicationParticipation</see>-Object or null, if no object could be retrieved
        ///			</description> 
        ///		</item>
        ///	</list>
        /// </returns>
		public ApplicationParticipation this[int Index]
		{
			get
			{
				int i = -1;
				ApplicationParticipation o=null;

                // Without an order list the position is the enumeration order; a negative or too
                // large Index walks the whole collection and returns null.
                if (m_orderlist == null)
                {
                    ApplicationParticipationsEnumerator e = this.GetEnumerator();
                    
                    while (e.MoveNext())
                    {
                        
                        i++;
                        o = e.Current;
                        if (i == Index)
                        {
                            return o;
                        }
                    }

                    return null;
                }
                    
                // The order list can lag behind the dictionary, so members not yet listed are
                // appended at the end before lookup, each under the next free position.
                if (Index >= m_orderlist.Count)
                {
                    foreach (DictionaryEntry entry in m_diction)
                    {
                        DataObjectBase currentObject = (DataObjectBase)entry.Value;
                        Guid currentMemberID = currentObject.Identification();
                        // Skipping ids already listed keeps every member at one position only.
                        if (m_orderlist.ContainsValue(currentMemberID)) continue; 
                        m_orderlist.Add(m_orderlist.Count, currentObject.Identification());
                    }
                }

                if (Index < m_orderlist.Count)
                {
                    System.Guid orderListElement = m_orderlist[Index];
                    // Goes through the Guid indexer so the timestamp check and the
                    // throw-on-missing rule also apply to positional access.
                    return this[orderListElement];
                }

				return null;

			}
		}
		
		public ApplicationParticipationsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ApplicationParticipationsEnumerator(base.GetEnumerator());
		}
		
		
		/// <summary>Checks if the trash contains data, that could be restored.</summary>
		/// <returns>
		///	<list type="block">
		///		<item>
		///			<description> 
        ///          <see cref="AlnoLix.Tree.ApplicationParticipations">AlnoLix.Tree.ApplicationParticipations</see><c>Collection</c> or null, if no data could be recovered
		///			</description> 
		///		</item>
		///	</list>
		/// </returns>
		public ApplicationParticipations RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// The trash copy is read-only and has no parent, so Add on it always throws.
			ApplicationParticipations trash = new ApplicationParticipations(null, true);
			trash.m_isTrash = true;
			// Without the root the copy has no factory or settings, and Refresh and CreateMember
			// would fail.
			trash.Root(this.Root()); // << wichtig !!!
			// The same where clause keeps the reload limited to the records this collection
			// covers.
			trash.m_WhereClause = this.m_WhereClause;

			foreach(DictionaryEntry de in m_trashcan)
			{
				ApplicationParticipation o = (ApplicationParticipation)de.Value;
				if(o!=null)
				{
					trash.m_diction.Add(o.Identification(), o);
				}
			}

			// Only when the in-memory trash is empty are deleted records loaded; they are then
			// cached in m_trashcan so the next call skips the reload.
			if(trash.Count == 0)
			{
				try
				{
					trash.Refresh(true);
                    foreach (DataObjectBase member in trash)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
				}
				catch(Exception e)
				{
				    // A failed reload is only logged; the caller then gets null as if nothing
				    // could be restored.
				    LOG.WriteError(e);
				}
			}
			// Null, never an empty collection, signals that nothing is restorable.
			return trash.Count == 0 ? null : trash;
		}
		
		/// <summary>Returns the name of the object type</summary>
		/// <returns>String Name of the object type</returns>
		/// Alle Ableitungen müssen diese Methode überschreiben
		public override string ObjectType()
		{
			return "ApplicationParticipation";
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
		
		internal ApplicationBookingStore Parent
		{
			get { return (ApplicationBookingStore)m_Parent; }
		}
		
		protected internal override DataObjectBase CreateMember (DataRow dr)
		{
			// The ID column must hold a Guid string; any other value makes the Guid constructor
			// throw before a member is created.
			Guid key = new Guid(dr[IdentificationColumn()].ToString());
			ApplicationParticipation obj = Root().Factory.CreateApplicationParticipation(key,this, IsReadOnly);
            EObjectStatus status;
            // Members already valid or checked out keep their in-memory state instead of being
            // overwritten by the row.
            if (obj!=null && !obj.IsValid && !obj.IsCheckedout)
            {
                obj.Refresh(dr);                
            }
		    // A missing or non-numeric StampStatus column is ignored, leaving the member with its
		    // status and without PostInitialize.
		    try
		    {
                status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
		        obj.InitStatus(status, false);
                obj.PostInitialize();
		    }
		    catch (Exception)
		    {}
		    
            return obj;
		}

		/// <summary>Adds a new item to the <code>AlnoLix.Tree.ApplicationParticipations</code>-Collection</summary>
		/// <returns>
        ///	<list type="block">
        ///		<item>
        ///			<description> 
        ///          <code>AlnoLix.Tree.ApplicationParticipation</code>-Object 
        ///			</description> 
        ///		</item>
        ///	</list>
        ///<exception cref="AlnoLix.Tree.CollectionIsReadOnlyException">Thrown when the parent <code>AlnoLix.Tree.ApplicationParticipations</code>-Collection is readonly</exception> 
		/// </returns>
		public ApplicationParticipation Add()
		{
			// Each call makes a fresh Guid, so two calls never share an id.
			return this.Add(System.Guid.NewGuid());
		}

		/// <summary>Adds a new item to the <code>AlnoLix.Tree.ApplicationParticipations</code>-Collection
	    /// enforcing the transitioning of the member's ID</summary>
		/// <param name="id">The ID, that shall be set for the new member</param>
		/// <returns>
		///	<list type="block">
		///		<item>
		///			<description> 
		///          <code>AlnoLix.Tree.ApplicationParticipation</code>-Object 
		///			</description> 
		///		</item>
		///	</list>
		/// <exception cref="AlnoLix.Tree.CollectionIsReadOnlyException">Thrown when the parent <code>AlnoLix.Tree.ApplicationParticipations</code>-Collection is readonly</exception> 
		/// </returns>
		public ApplicationParticipation Add(System.Guid id)
		{
			OnAccess();
			if(!IsReadOnly)
			{
				ApplicationParticipation obj = Root().Factory.CreateApplicationParticipation(id,this, IsReadOnly);
				if(obj != null)
				{
				    // A new member starts without a status and flagged as new, unlike members read
				    // from rows.
				    obj.InitStatus(EObjectStatus.New, true);
					// The booking store id is set before PostInitialize so that step already sees
					// the link to the parent.
					obj.IDBookingStore = m_Parent.Identification();
                    obj.PostInitialize();
					this.AddMemberToCollection(obj);
					return obj;
				}
				return null;
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
		}


        public class ApplicationParticipationsEnumerator
        {
            private IEnumerator baseEnumerator;
            public ApplicationParticipationsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public ApplicationParticipation Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // The base enumerator yields dictionary entries; only the value is the member.
                    return (ApplicationParticipation)((DictionaryEntry)current).Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
            
        }

	}
}
