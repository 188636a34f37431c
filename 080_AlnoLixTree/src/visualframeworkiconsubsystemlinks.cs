using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Links from an icon to a subsystem or an action, keyed by object Guid. Access checks the
	/// timestamp first.
	/// </summary>
	public class VisualFrameworkIconSubsystemLinks: DataCollectionBase
	{
        protected internal VisualFrameworkIconSubsystemLinks(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{

		}
		/// <summary>
		/// Ermöglicht das adressieren eines VisualFrameworkIconSubsystemLink-Objekts mit dessen Objekt-ID
		/// </summary>
		public VisualFrameworkIconSubsystemLink this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
                this.OnAccess();

				// A missing key gives null, which the check below handles.
				object di=m_diction[key];
				
				if (di==null)
				{
					// With IndexerThrowsException off, an unknown id returns null.
					if (this.Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
					}
				}
				return (VisualFrameworkIconSubsystemLink)di;
			}
		}
		/// <summary>
		/// Ermöglicht das adressieren eines VisualFrameworkIconSubsystemLink-Objekts mit dessen SortOrder
		/// </summary>
		public VisualFrameworkIconSubsystemLink this[int Index]
		{
			get
			{
            // Without an order list, the position is the enumeration step count, and an index past
            // the end gives null.
            int i=-1;
            VisualFrameworkIconSubsystemLink VisualFrameworkIconSubsystemLinkToReturn=null;
            if (m_orderlist ==null)
            { 
               VisualFrameworkIconSubsystemLinksEnumerator en = this.GetEnumerator();
				while (en.MoveNext())
				{
					i++;
					VisualFrameworkIconSubsystemLinkToReturn = en.Current;
					if(i==Index) 
					{
						return VisualFrameworkIconSubsystemLinkToReturn;
					}
				}
}
else
{
 
    // Members absent from the order list are appended at the next free positions. For example, 2
    // ordered ids and 4 members give the extra two positions 2 and 3.
    if (Index >= m_orderlist.Count)
    {

        foreach (DictionaryEntry entry in this.m_diction)
        {
            DataObjectBase obj =(DataObjectBase) entry.Value;
            Guid id = obj.Identification();
            if (!m_orderlist.ContainsValue(id))
            {
                m_orderlist.Add(m_orderlist.Count,obj.Identification());
            }
        }
    }

if (Index < m_orderlist.Count)
{
    // Resolving the id through the Guid indexer applies its timestamp and throw rules again.
    System.Guid id = m_orderlist[Index];
    return this[id];
}
}
return null;
			}
		}
		
		/// <summary>
		/// Iteration über alle vorhandenen VisualFrameworkIconSubsystemLink-Objekte
		/// </summary>
		public VisualFrameworkIconSubsystemLinksEnumerator GetEnumerator()
		{
            CheckTimeStamp();
            this.OnAccess();
			return new VisualFrameworkIconSubsystemLinksEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Ermöglicht das unter Umgehung des JIT-Loaders von geelöschten VisualFrameworkIconSubsystemLinks-Objekte zu laden
		/// </summary>
		/// <returns>Sammlung wiederhergstellter VisualFrameworkIconSubsystemLink-Objekte</returns>
		public VisualFrameworkIconSubsystemLinks RummageTrashcan()
		{
            CheckTimeStamp();
            this.OnAccess();
			// A read-only, parentless result that shares root and filter, so Refresh(true) loads
			// deleted links under the same where clause.
			VisualFrameworkIconSubsystemLinks VisualFrameworkIconSubsystemLinksToReturn = new VisualFrameworkIconSubsystemLinks(null, true);
			
			VisualFrameworkIconSubsystemLinksToReturn.m_isTrash=true;
            VisualFrameworkIconSubsystemLinksToReturn.Root(this.Root());
			VisualFrameworkIconSubsystemLinksToReturn.m_WhereClause = this.m_WhereClause;

            // Cached trash entries take priority, and the database is queried only if none exist.
            foreach (DictionaryEntry entry in this.m_trashcan)
            {
                VisualFrameworkIconSubsystemLink VisualFrameworkIconSubsystemLink = (VisualFrameworkIconSubsystemLink)entry.Value;
                if (VisualFrameworkIconSubsystemLink != null)
                {
                    VisualFrameworkIconSubsystemLinksToReturn.m_diction.Add(VisualFrameworkIconSubsystemLink.Identification(), VisualFrameworkIconSubsystemLink);
                }
            }

			if (VisualFrameworkIconSubsystemLinksToReturn.Count==0)
			{
				try
				{
					// Loaded entries are cached in m_trashcan for later calls.
					VisualFrameworkIconSubsystemLinksToReturn.Refresh(true);
					foreach (DataObjectBase  obj in VisualFrameworkIconSubsystemLinksToReturn )
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch(Exception ex)
				{
					// Errors are logged only, and the caller receives null.
					LOG.WriteError(ex);
				}
			}

			// An empty result is returned as null.
			if (VisualFrameworkIconSubsystemLinksToReturn.Count==0)
			{
				return null;
			}
			else
			{
				return VisualFrameworkIconSubsystemLinksToReturn;
			}
			
		}
        /// <summary>
        /// Gibt den Typ des ersten Objekts der Kollektion, das einer Zeile der Ergebnismenge
        /// entspricht, zurück.
        /// </summary>
        /// <returns></returns>
        public override string ObjectType()
        {
            return "VisualFrameworkIconSubsystemLink";
        }
        /// <summary>
        /// Gibt den Namen der Identifikationsspalte in der Ergebnismenge zurück.
        /// </summary>
        /// <returns>Name der Spalte als string</returns>
        internal override string IdentificationColumn()
        {
            return "ID";
        }
        /// <summary>
        /// Gibt den Wert für die Zugehörigkeit der Kollektion z.B. zu gemeinsamen, datenbestandbezogenen Daten zurück.
        /// </summary>
        /// <returns>Zugehörigkeit</returns>
        internal override bool IsSsoMember()
        {
            return false;
        }
		internal override bool MultipleParentType()
		{
			return true;
		}
        /// <summary>
        /// Gibt zurück, ob von dem Kollektionstype CheckOuts stattfinden können.
        /// </summary>
        /// <returns>Für VisualFrameworkIconSubsystemLinks immer true.</returns>
        internal override bool CheckoutEnabled()
        {
            // Checkout is enabled here, so CreateMember skips refreshing links that are checked
            // out.
            return true;
        }						
		internal DataObjectBase Parent
		{
			get
			{
				return this.m_Parent;
			}
		}						
		/// <summary>
		/// Ermöglicht das Erzeugen des Objektes aus einer RowBeschreibung
		/// </summary>
		/// <param name="dr">Row der Ergebnissmenge der Abfrage.</param>
		/// <returns>Das neu erstellte Objekt von VisualFrameworkIconSubsystemLink.</returns>		
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
            System.Guid id = new Guid(dr[IdentificationColumn()].ToString());
            // The ID cell is read through ToString, and a malformed value throws in the Guid
            // constructor.
            VisualFrameworkIconSubsystemLink VisualFrameworkIconSubsystemLink = this.Root().Factory.CreateVisualFrameworkIconSubsystemLink(id, this, this.IsReadOnly);
			
			// An already valid or checked-out link keeps its state, and the row is not applied.
			if ((VisualFrameworkIconSubsystemLink!=null)
				&& (!VisualFrameworkIconSubsystemLink.IsValid)
				&& (!VisualFrameworkIconSubsystemLink.IsCheckedout))
			{
				VisualFrameworkIconSubsystemLink.Refresh(dr);
			}
            try
            {
                // The status comes from the row's StampStatus column as an integer.
                AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                VisualFrameworkIconSubsystemLink.InitStatus(status, false);
                VisualFrameworkIconSubsystemLink.PostInitialize();
            }
            catch { }
            
			return VisualFrameworkIconSubsystemLink;
		}
		/// <summary>
		/// Ermöglicht das hinzufügen von neuen VisualFrameworkIconSubsystemLink Objekten
		/// </summary>
		/// <returns>Das neuerstelle Objekt VisualFrameworkIconSubsystemLink.</returns>
		public VisualFrameworkIconSubsystemLink Add()
		{
			return this.Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Ermöglicht das hinzufügen von neuen VisualFrameworkIconSubsystemLink Objekten
		/// </summary>
        /// <param name="id">Die ID für die entsprechende Objektinstanz.</param>
		/// <returns>Das neuerstellte Objekt des Typs  VisualFrameworkIconSubsystemLink.</returns>
		public VisualFrameworkIconSubsystemLink Add(System.Guid id)
		{
            this.OnAccess();

            VisualFrameworkIconSubsystemLink VisualFrameworkIconSubsystemLink = null;
			
			// A read-only collection throws. A null from the factory returns null without adding.
			if (!this.IsReadOnly)
			{
                VisualFrameworkIconSubsystemLink = this.Root().Factory.CreateVisualFrameworkIconSubsystemLink(id, this, this.IsReadOnly);
				if (VisualFrameworkIconSubsystemLink!=null)
				{
					VisualFrameworkIconSubsystemLink.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
                    // The parent's type decides which side of the link is filled in. A parent of
                    // any other type leaves both sides unset.
                    if (m_Parent is VisualFrameworkSubSystem)
                    {
                        VisualFrameworkIconSubsystemLink.VisualFrameworkSubSystem = (VisualFrameworkSubSystem)m_Parent;
                    }
                    if (m_Parent is VisualFrameworkAction)
                    {
                        VisualFrameworkIconSubsystemLink.VisualFrameworkAction = (VisualFrameworkAction)m_Parent;
                    }
					// The link is post-initialized after its parent side is set and before it
					// becomes reachable in the collection.
					VisualFrameworkIconSubsystemLink.PostInitialize();
					this.AddMemberToCollection(VisualFrameworkIconSubsystemLink);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return VisualFrameworkIconSubsystemLink;
		}
		/// <summary>
		/// Enumerator für VisualFrameworkIconSubsystemLink-Objekte
		/// </summary>
		public class VisualFrameworkIconSubsystemLinksEnumerator
		{
			private IEnumerator baseEnumerator;
			/// <summary>
			/// Erzeugt einen neuen VisualFrameworkIconSubsystemLink-Enumerator
			/// </summary>
			public VisualFrameworkIconSubsystemLinksEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			/// <summary>
			/// Prüft ob weitere Eintrage vorhanden sind
			/// </summary>
			/// <returns>true falls weitere Einträge gelesen werden konnten</returns>
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
			/// <summary>
			/// Liefert das aktuelle VisualFrameworkIconSubsystemLink-Objekt
			/// </summary>
			public VisualFrameworkIconSubsystemLink Current
			{
				get
				{
					object current = this.baseEnumerator.Current;
					// Entries are DictionaryEntry pairs, and Current returns only the value.
					return (VisualFrameworkIconSubsystemLink)((DictionaryEntry)current).Value;
				}
			}
			/// <summary>
			/// Erlaubt das erneute durchlaufen der Collection
			/// </summary>
			public void Reset()
			{
				this.baseEnumerator.Reset();
			}

		}
	}
}
