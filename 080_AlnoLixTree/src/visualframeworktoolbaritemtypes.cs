using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of toolbar item types keyed by object Guid. Every public accessor runs
	/// CheckTimeStamp and OnAccess before reading, so an outdated cache is checked before any
	/// lookup.
	/// </summary>
	public class VisualFrameworkToolBarItemTypes: DataCollectionBase
	{
        protected internal VisualFrameworkToolBarItemTypes(DataObjectBase Parent, bool ReadOnly)
			: base(Parent, ReadOnly)
		{

		}
		/// <summary>
		/// Ermöglicht das adressieren eines VisualFrameworkToolBarItemType-Objekts mit dessen Objekt-ID
		/// </summary>
		public VisualFrameworkToolBarItemType this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
                this.OnAccess();

				// A missing key gives null here, and the check below relies on that.
				object di=m_diction[key];
				
				if (di==null)
				{
					// When IndexerThrowsException is off, the caller gets null for an unknown id
					// instead of an exception.
					if (this.Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
					}
				}
				return (VisualFrameworkToolBarItemType)di;
			}
		}
		/// <summary>
		/// Ermöglicht das adressieren eines VisualFrameworkToolBarItemType-Objekts mit dessen SortOrder
		/// </summary>
		public VisualFrameworkToolBarItemType this[int Index]
		{
			get
			{
            // Without an order list, a position is the count of steps through the enumeration.
            // This is a linear scan, and an index past the end gives null.
            int i=-1;
            VisualFrameworkToolBarItemType VisualFrameworkToolBarItemTypeToReturn=null;
            if (m_orderlist ==null)
            { 
               VisualFrameworkToolBarItemTypesEnumerator en = this.GetEnumerator();
				while (en.MoveNext())
				{
					i++;
					VisualFrameworkToolBarItemTypeToReturn = en.Current;
					if(i==Index) 
					{
						return VisualFrameworkToolBarItemTypeToReturn;
					}
				}
}
else
{
 
    // The order list can lag behind the dictionary. Members it lacks are appended at keys Count,
    // Count+1 and so on. For example, with 3 ordered ids and 5 members, the two missing ones get
    // positions 3 and 4 in dictionary enumeration order.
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
    // The lookup goes back through the Guid indexer, so the timestamp check and the
    // IndexerThrowsException rule apply to position lookups too.
    System.Guid id = m_orderlist[Index];
    return this[id];
}
}
return null;
			}
		}
		
		/// <summary>
		/// Iteration über alle vorhandenen VisualFrameworkToolBarItemType-Objekte
		/// </summary>
		public VisualFrameworkToolBarItemTypesEnumerator GetEnumerator()
		{
            CheckTimeStamp();
            this.OnAccess();
			return new VisualFrameworkToolBarItemTypesEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// Ermöglicht das unter Umgehung des JIT-Loaders von geelöschten VisualFrameworkToolBarItemTypes-Objekte zu laden
		/// </summary>
		/// <returns>Sammlung wiederhergstellter VisualFrameworkToolBarItemType-Objekte</returns>
		public VisualFrameworkToolBarItemTypes RummageTrashcan()
		{
            CheckTimeStamp();
            this.OnAccess();
			// The result is read-only and has no parent. It shares this root and where clause, so
			// Refresh(true) below queries deleted rows under the same filter.
			VisualFrameworkToolBarItemTypes VisualFrameworkToolBarItemTypesToReturn = new VisualFrameworkToolBarItemTypes(null, true);
			
			VisualFrameworkToolBarItemTypesToReturn.m_isTrash=true;
            VisualFrameworkToolBarItemTypesToReturn.Root(this.Root());
			VisualFrameworkToolBarItemTypesToReturn.m_WhereClause = this.m_WhereClause;

            // Cached trash entries are used first. The database is only asked when the cache
            // yields nothing.
            foreach (DictionaryEntry entry in this.m_trashcan)
            {
                VisualFrameworkToolBarItemType VisualFrameworkToolBarItemType = (VisualFrameworkToolBarItemType)entry.Value;
                if (VisualFrameworkToolBarItemType != null)
                {
                    VisualFrameworkToolBarItemTypesToReturn.m_diction.Add(VisualFrameworkToolBarItemType.Identification(), VisualFrameworkToolBarItemType);
                }
            }

			if (VisualFrameworkToolBarItemTypesToReturn.Count==0)
			{
				try
				{
					// Rows loaded here are stored in m_trashcan, so the next call is served from
					// the cache.
					VisualFrameworkToolBarItemTypesToReturn.Refresh(true);
					foreach (DataObjectBase  obj in VisualFrameworkToolBarItemTypesToReturn )
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch(Exception ex)
				{
					// A load failure is only logged, so the caller sees null, the same as when
					// nothing is deleted.
					LOG.WriteError(ex);
				}
			}

			// An empty result is reported as null, never as an empty collection.
			if (VisualFrameworkToolBarItemTypesToReturn.Count==0)
			{
				return null;
			}
			else
			{
				return VisualFrameworkToolBarItemTypesToReturn;
			}
			
		}
        /// <summary>
        /// Ermöglicht das adressieren eines VisualFrameworkToolBarItemType-Objekts mit dessen Namen.
        /// ACHTUNG: Namen sind nicht eindeutig, es wird immer das erste Objekt mit diesem Namen zurückgegeben
        /// </summary>
        public VisualFrameworkToolBarItemType this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                this.OnAccess();

                // The match ignores case and returns the first hit in enumeration order. Because
                // names are not unique, which duplicate wins depends on that order.
                VisualFrameworkToolBarItemType o = Name(memberName);
                
                if (o == null)
                {
                    if (this.Root().IndexerThrowsException)
                    {
                        throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
                    }
                }
                return o;
            }
        }

        /// <summary>
        /// Überprüft, ob in der Kollektion der angegebene Name vorhanden ist
        /// </summary>
        /// <param name="name">Der anzusprechende Name.</param>
        /// <returns>Exists = true</returns>
        public bool ContainsName(string name)
        {
            return !(this.Name(name) == null);
        }

        /// <summary>
        /// Ermöglicht das adressieren eines VisualFrameworkToolBarItemType-Objekts mit dessen Namen
        /// </summary>
        private VisualFrameworkToolBarItemType Name(string membername)
        {
            // A null name never matches, so ContainsName(null) is false.
            if (membername == null) return null;

            VisualFrameworkToolBarItemType o = null;
            VisualFrameworkToolBarItemTypesEnumerator en = this.GetEnumerator();
            while (en.MoveNext())
            {
                o = en.Current;
                if (o != null)
                {
                    if (o.Name != null)
                    {
                        // Both sides are upper-cased with the current culture before comparing.
                        if (o.Name.ToUpper().Equals(membername.ToUpper()))
                        {
                            return o;
                        }
                    }
                }
            }
            return null; 
        }
        /// <summary>
        /// Ermöglicht das adressieren eines VisualFrameworkToolBarItemType-Objekts mit dessen EnumWert
        /// </summary>
        public VisualFrameworkToolBarItemType this[EVisualFrameworkToolBarItemType enumKey]
        {
            get
            {
                // The enum value maps to a fixed object id, so this follows the Guid indexer's
                // rules for missing members.
                System.Guid id = VisualFrameworkToolBarItemType.GetEnumID(enumKey);
                return this[id];
            }
        }

        /// <summary>
        /// Gibt den Typ des ersten Objekts der Kollektion, das einer Zeile der Ergebnismenge
        /// entspricht, zurück.
        /// </summary>
        /// <returns></returns>
        public override string ObjectType()
        {
            return "VisualFrameworkToolBarItemType";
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
        /// <returns>Für VisualFrameworkToolBarItemTypes immer false.</returns>
        internal override bool CheckoutEnabled()
        {
            return false;
        }						
		/// <summary>
		/// Ermöglicht das Erzeugen des Objektes aus einer RowBeschreibung
		/// </summary>
		/// <param name="dr">Row der Ergebnissmenge der Abfrage.</param>
		/// <returns>Das neu erstellte Objekt von VisualFrameworkToolBarItemType.</returns>		
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
            // The ID cell goes through ToString, so both string and Guid columns work. A malformed
            // value makes the Guid constructor throw.
            System.Guid id = new Guid(dr[IdentificationColumn()].ToString());
            VisualFrameworkToolBarItemType VisualFrameworkToolBarItemType = this.Root().Factory.CreateVisualFrameworkToolBarItemType(id, this, this.IsReadOnly);
			
			// The row is applied only to an object that is not yet valid and not checked out. An
			// object the factory returns already loaded, or one held in a checkout, keeps its
			// state.
			if ((VisualFrameworkToolBarItemType!=null)
				&& (!VisualFrameworkToolBarItemType.IsValid)
				&& (!VisualFrameworkToolBarItemType.IsCheckedout))
			{
				VisualFrameworkToolBarItemType.Refresh(dr);
			}
            try
            {
                // The status passed on is always the enum's zero value. It is not read from the
                // row.
                AlnoLix.ServerAPI.Database.EObjectStatus status = AlnoLix.ServerAPI.Database.EObjectStatus.Confirmed;
                VisualFrameworkToolBarItemType.InitStatus(status, false);
                VisualFrameworkToolBarItemType.PostInitialize();
            }
            catch { }
            
			return VisualFrameworkToolBarItemType;
		}
		/// <summary>
		/// Ermöglicht das hinzufügen von neuen VisualFrameworkToolBarItemType Objekten
		/// </summary>
		/// <returns>Das neuerstelle Objekt VisualFrameworkToolBarItemType.</returns>
		public VisualFrameworkToolBarItemType Add()
		{
			return this.Add(System.Guid.NewGuid());
		}
		/// <summary>
		/// Ermöglicht das hinzufügen von neuen VisualFrameworkToolBarItemType Objekten
		/// </summary>
        /// <param name="id">Die ID für die entsprechende Objektinstanz.</param>
		/// <returns>Das neuerstellte Objekt des Typs  VisualFrameworkToolBarItemType.</returns>
		public VisualFrameworkToolBarItemType Add(System.Guid id)
		{
            this.OnAccess();

            VisualFrameworkToolBarItemType VisualFrameworkToolBarItemType = null;
			
			// A read-only collection throws. If the factory returns null, null is returned and
			// nothing is added.
			if (!this.IsReadOnly)
			{
                VisualFrameworkToolBarItemType = this.Root().Factory.CreateVisualFrameworkToolBarItemType(id, this, this.IsReadOnly);
				if (VisualFrameworkToolBarItemType!=null)
				{
					// The object is marked new and post-initialized before it enters the
					// collection, so it is complete when it becomes reachable.
					VisualFrameworkToolBarItemType.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
					VisualFrameworkToolBarItemType.PostInitialize();
					this.AddMemberToCollection(VisualFrameworkToolBarItemType);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return VisualFrameworkToolBarItemType;
		}
		/// <summary>
		/// Enumerator für VisualFrameworkToolBarItemType-Objekte
		/// </summary>
		public class VisualFrameworkToolBarItemTypesEnumerator
		{
			private IEnumerator baseEnumerator;
			/// <summary>
			/// Erzeugt einen neuen VisualFrameworkToolBarItemType-Enumerator
			/// </summary>
			public VisualFrameworkToolBarItemTypesEnumerator(IEnumerator baseEnum)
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
			/// Liefert das aktuelle VisualFrameworkToolBarItemType-Objekt
			/// </summary>
			public VisualFrameworkToolBarItemType Current
			{
				get
				{
					object current = this.baseEnumerator.Current;
					// The base enumerator yields DictionaryEntry pairs, and only the value is
					// exposed. Reading Current before MoveNext throws.
					return (VisualFrameworkToolBarItemType)((DictionaryEntry)current).Value;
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
