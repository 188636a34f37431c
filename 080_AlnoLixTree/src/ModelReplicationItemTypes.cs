using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree 
{
	/// <summary>
	/// Collection-Klasse für Objekt ModelReplicationItemType.
	/// </summary>
	public class ModelReplicationItemTypes:DataCollectionBase
	{

		/// <summary>
		/// Konstruktor 
		/// </summary>
		protected internal ModelReplicationItemTypes(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly){}

		/// <summary>
		/// Diese Indexer-Eigenschaft gibt das ModelReplicationItemType-Objekt zurück.
		/// </summary>
		public ModelReplicationItemType this[Guid key] 
		{ 
			get 
			{ 
				// prüfen, ob sich das Parent-Objekt geändert hat.
				CheckTimeStamp();
				// The parent timestamp is checked first, so the following lazy load and lookup see
				// the current state.
				OnAccess();
				object retVal = m_diction[key];
				// A missing key gives null, or an exception when the root's IndexerThrowsException
				// is set.
				if (retVal == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ModelReplicationItemType)retVal;
			}
		}

		/// <summary>
		/// Diese Indexer-Eigenschaft gibt das ModelReplicationItemType-Objekt zurück.
		/// </summary>
		public ModelReplicationItemType this[int Index] 
		{ 
			get 
			{
				int i = -1;
				ModelReplicationItemType retVal = null;
				// With no order list, the index follows the dictionary's enumeration order. An
				// index out of range gives null.
				if (m_orderlist == null)
				{
					ModelReplicationItemTypesEnumerator enumerator = this.GetEnumerator();									
					while (enumerator.MoveNext())
					{
						i++;
						retVal = enumerator.Current;
						if (i == Index)
						{
							return retVal;
						}
					}
				}
				else
				{
					// Ids not yet in the order list are appended. For example, with a list of 2
					// entries and 4 members, the new ids take positions 2 and 3.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase obj = (DataObjectBase)entry.Value;
							System.Guid id = obj.Identification();
							if (!(m_orderlist.ContainsValue(id)))
							{
								m_orderlist.Add(m_orderlist.Count, obj.Identification());
							}
						}
					}

					if(Index < m_orderlist.Count)
					{    
						System.Guid key = m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}


		/// <summary>
		/// Gibt einen Enumerator auf die Collection zurück
		/// </summary>
		public ModelReplicationItemTypesEnumerator GetEnumerator()
		{
			// Lazy Loading
			CheckTimeStamp();
			OnAccess();
			return new ModelReplicationItemTypesEnumerator(base.GetEnumerator()); 
		}

		/// <summary>
		/// Gibt eine Collection der Objekte im Papierkorb zurück
		/// </summary>
		public ModelReplicationItemTypes RummageTrashcan()
		{
			// Lazy Loading
			CheckTimeStamp();
			OnAccess();
			// A read-only trash collection with no parent, sharing the root and the where clause.
			ModelReplicationItemTypes coll = new ModelReplicationItemTypes(null, true);
			coll.m_isTrash = true;
			coll.Root(this.Root());
			coll.m_WhereClause = this.m_WhereClause;
			foreach (object trashcanObj in m_trashcan)
			{
				ModelReplicationItemType trashObject = (ModelReplicationItemType)((DictionaryEntry)trashcanObj).Value;
				if (trashObject != null)
				{
					coll.m_diction.Add(trashObject.Identification(), trashObject);
				}
			}
			// The server is asked for deleted items only when the cache is empty, and the result
			// is stored in m_trashcan.
			if (coll.Count == 0)
			{
				try
				{
					coll.Refresh(true);
					foreach (DataObjectBase dataObject in coll)
					{
						m_trashcan[dataObject.Identification()] = dataObject;
					}
				}
				catch (Exception ex)
				{
					// A load error is logged and swallowed, so the method returns null.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			if (coll.Count == 0)
			{
				return null;
			}
			else
			{
				return coll;
			}
		}


    
		/// <summary>
		/// Gibt das Objekt zurück, das mit dem angegeben Namen übereinstimmt.
		/// </summary>
		public ModelReplicationItemType this[string memberName]
		{ 
			get 
			{ 
				// prüfen, ob sich das Parent-Objekt geändert hat.
				CheckTimeStamp();
				OnAccess();
				ModelReplicationItemType retVal = Name(memberName);
				if (retVal == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				return retVal; 
			}
		}


		/// <summary>
		///Gibt true zurück, falls die Objektsammlung ein Objekt enthält, das mit dem
		///übergebenen Namen übereinstimmt.
		/// </summary>
		/// <param name="name">Der gesuchte Name des Objekts.</param> 
		public bool ContainsName(string name)
		{
			ModelReplicationItemType obj = Name(name);
			return (obj != null);
		}

		/// <summary>
		/// Sucht das Objekt der Collection, das mit dem Namen übereinstimmt.
		/// </summary>
		private ModelReplicationItemType Name(string membername)
		{
			if (membername == null) 
			{ 
				return null; 
			}
			ModelReplicationItemType retVal = null; 
			ModelReplicationItemTypesEnumerator enumerator = this.GetEnumerator(); 
			while (enumerator.MoveNext())
			{
				retVal = enumerator.Current;
				if (retVal != null)
				{
					// The match ignores case by upper-casing with the current culture. The first
					// match found is returned.
					if ((retVal.Name != null) && (retVal.Name.ToUpper().Equals(membername.ToUpper())))
					{
						return retVal;
					}
				}	
			}
			return null;
		}

		/// <summary>
		/// Gibt das Objekt der angegebenen Enumeration zurück.
		/// ID, die in der Datenbank fertig eingepflegt wurde
		/// </summary>
		/// <param name="enumKey">Der Schlüssel</param>
		public ModelReplicationItemType this[EModelReplicationItemType enumKey]
		{
			get
			{
				// Looks up the fixed id for the enum value. The result then follows the Guid
				// indexer's rules for a missing entry.
				System.Guid someGuid = ModelReplicationItemType.GetEnumID(enumKey);
				return this[someGuid];
			}
		}


		/// <summary>
		/// Gibt den Namen des Objekttyps zurück.
		/// </summary>
		public override string ObjectType()
		{
			return "ModelReplicationItemType";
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

		/// <summary>
		/// Checkout is disabled for this type, unlike replications, which return true.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return false;
		}

		///<summary>
		///Diese Methode erzeugt aus einem DataRow-Objekt  ein ModelReplicationItemType-Objekt.
		///</summary>
		///<param name="dr">DataRow.</param>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ModelReplicationItemType obj = Root().Factory.CreateModelReplicationItemType(id, this, IsReadOnly);

			// Row data is applied only to objects that are not valid and not checked out.
			if ((obj != null) && (!obj.IsValid && !obj.IsCheckedout))
			{
				obj.Refresh(dr);
			}
			// Errors from InitStatus or PostInitialize are swallowed, and the object is returned
			// anyway.
			try
			{
				// Unlike in replications, no StampStatus is read from the row. The enum's default
				// value (0) is always used here.
				AlnoLix.ServerAPI.Database.EObjectStatus objectStatus = default(AlnoLix.ServerAPI.Database.EObjectStatus);
				obj.InitStatus(objectStatus, false);
				obj.PostInitialize();
			}
			catch (Exception)
			{
			}
			return obj;
		}


		/// <summary>
		/// Die Methode legt ein neues ModelReplicationItemType-Objekt an 
		/// und gibt das ModelReplicationItemType-Objekt zurück.  
		/// </summary>
		public ModelReplicationItemType Add()
		{
			return Add(System.Guid.NewGuid());
		}
    
		/// <summary>
		/// Die Methode legt ein ModelReplicationItemType-Objekt an
		/// und fügt es der Collection hinzu.
		/// </summary>
		/// <param name="id">ID des neuen ModelReplicationItemType-Objekts.</param>
		public ModelReplicationItemType Add(Guid id)
		{
			OnAccess();
			ModelReplicationItemType retVal = null;
			// On a read-only collection this throws CollectionIsReadOnlyException. A null from the
			// factory leaves the collection unchanged and returns null.
			if (!IsReadOnly) 
			{
				ModelReplicationItemType obj = Root().Factory.CreateModelReplicationItemType(id, this, IsReadOnly);
				if (obj != null)
				{
					// Unlike a replication, no parent id is set on the new item type before it is
					// added.
					obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					obj.PostInitialize();
					AddMemberToCollection(obj);
					retVal = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return retVal;
		}
    
		/// <summary>
		/// Basis-Enumerator für die Collection ModelReplicationItemTypes.
		/// </summary>
		public class ModelReplicationItemTypesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator; 

			/// <summary>
			/// Konstruktor.
			/// </summary>
			public ModelReplicationItemTypesEnumerator(System.Collections.IEnumerator baseEnum)
			{ 
				baseEnumerator = baseEnum; 
			}

			/// <summary>
			/// Daten aus nächster Zeile der DataMember lesen.
			/// </summary>
			/// <returns></returns>
			public bool MoveNext()
			{ 
				return baseEnumerator.MoveNext(); 
			}
			
			/// <summary>
			/// Aktuelles ModelReplicationItemType-Objekt.
			/// </summary>
			public ModelReplicationItemType Current
			{
				get
				{
					object retVal = baseEnumerator.Current; 
					return (ModelReplicationItemType) ((System.Collections.DictionaryEntry) retVal).Value;
				}
			}

			/// <summary>
			/// Setzt den Enumerator zurück.
			/// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

	}
}
