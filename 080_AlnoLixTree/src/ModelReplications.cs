using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree 
{
	/// <summary>
	/// Collection-Klasse für Objekt ModelReplication.
	/// </summary>
	public class ModelReplications:DataCollectionBase
	{

		/// <summary>
		/// Konstruktor 
		/// </summary>
		protected internal ModelReplications(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly){}

		/// <summary>
		/// Diese Indexer-Eigenschaft gibt das ModelReplication-Objekt zurück.
		/// </summary>
		public ModelReplication this[Guid key] 
		{ 
			get 
			{ 
				// prüfen, ob sich das Parent-Objekt geändert hat.
				CheckTimeStamp();
				// CheckTimeStamp runs before OnAccess, so a change to the parent is detected
				// before the lazy load and the lookup.
				OnAccess();
				object retVal = m_diction[key];
				// A missing key returns null unless the root is set to make indexers throw.
				// Callers must handle both outcomes.
				if (retVal == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ModelReplication)retVal;
			}
		}

		/// <summary>
		/// Diese Indexer-Eigenschaft gibt das ModelReplication-Objekt zurück.
		/// </summary>
		public ModelReplication this[int Index] 
		{ 
			get 
			{
				int i = -1;
				ModelReplication retVal = null;
				// With no order list, the position follows the dictionary's enumeration order, and
				// an index out of range returns null.
				if (m_orderlist == null)
				{
					ModelReplicationsEnumerator enumerator = this.GetEnumerator();									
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
					// Members missing from the order list are appended at the end. For example,
					// with a list of 3 entries and 5 members, the two new ids get positions 3 and
					// 4.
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
						// The lookup by id can still return null or throw through the Guid
						// indexer.
						return this[key];
					}
				}
				return null;
			}
		}


		/// <summary>
		/// Gibt einen Enumerator auf die Collection zurück
		/// </summary>
		public ModelReplicationsEnumerator GetEnumerator()
		{
			// Lazy Loading
			CheckTimeStamp();
			OnAccess();
			return new ModelReplicationsEnumerator(base.GetEnumerator()); 
		}

		/// <summary>
		/// Gibt eine Collection der Objekte im Papierkorb zurück
		/// </summary>
		public ModelReplications RummageTrashcan()
		{
			// Lazy Loading
			CheckTimeStamp();
			OnAccess();
			// The trash collection has no parent and is read-only. It shares this collection's
			// root and where clause so the same filter applies.
			ModelReplications coll = new ModelReplications(null, true);
			coll.m_isTrash = true;
			coll.Root(this.Root());
			coll.m_WhereClause = this.m_WhereClause;
			foreach (object trashcanObj in m_trashcan)
			{
				ModelReplication trashObject = (ModelReplication)((DictionaryEntry)trashcanObj).Value;
				if (trashObject != null)
				{
					coll.m_diction.Add(trashObject.Identification(), trashObject);
				}
			}
			// Only when the cached trash can is empty is the server queried (Refresh(true)). The
			// results are then cached in m_trashcan for the next call.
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
					// A failure while loading is logged and not thrown, so the caller gets null
					// just as for an empty trash can.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			// An empty trash can is reported as null, not as an empty collection.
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
		public ModelReplication this[string memberName]
		{ 
			get 
			{ 
				// prüfen, ob sich das Parent-Objekt geändert hat.
				CheckTimeStamp();
				OnAccess();
				ModelReplication retVal = Name(memberName);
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
			ModelReplication obj = Name(name);
			return (obj != null);
		}

		/// <summary>
		/// Sucht das Objekt der Collection, das mit dem Namen übereinstimmt.
		/// </summary>
		private ModelReplication Name(string membername)
		{
			// A null name never matches and returns null without going through the collection.
			if (membername == null) 
			{ 
				return null; 
			}
			ModelReplication retVal = null; 
			ModelReplicationsEnumerator enumerator = this.GetEnumerator(); 
			while (enumerator.MoveNext())
			{
				retVal = enumerator.Current;
				if (retVal != null)
				{
					// The name comparison ignores case by upper-casing both sides with the current
					// culture. The first match in enumeration order is returned.
					if ((retVal.Name != null) && (retVal.Name.ToUpper().Equals(membername.ToUpper())))
					{
						return retVal;
					}
				}	
			}
			return null;
		}


		/// <summary>
		/// Gibt den Namen des Objekttyps zurück.
		/// </summary>
		public override string ObjectType()
		{
			return "ModelReplication";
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

		internal Model Parent
		{
			get 
			{
				return (Model)m_Parent; 
			}
		}

		///<summary>
		///Diese Methode erzeugt aus einem DataRow-Objekt  ein ModelReplication-Objekt.
		///</summary>
		///<param name="dr">DataRow.</param>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The id column is parsed from its text form. A DBNull or malformed value throws here,
			// before the factory is called.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ModelReplication obj = Root().Factory.CreateModelReplication(id, this, IsReadOnly);

			// The row is applied only to an object that is not yet valid and not checked out. This
			// way an object the factory returns with local changes is not overwritten.
			if ((obj != null) && (!obj.IsValid && !obj.IsCheckedout))
			{
				obj.Refresh(dr);
			}
			// Any error in status setup is swallowed, including a missing StampStatus column or a
			// null obj, and the object is returned as it is.
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus objectStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(objectStatus, false);
				obj.PostInitialize();
			}
			catch (Exception)
			{
			}
			return obj;
		}


		/// <summary>
		/// Die Methode legt ein neues ModelReplication-Objekt an 
		/// und gibt das ModelReplication-Objekt zurück.  
		/// </summary>
		public ModelReplication Add()
		{
			return Add(System.Guid.NewGuid());
		}
    
		/// <summary>
		/// Die Methode legt ein ModelReplication-Objekt an
		/// und fügt es der Collection hinzu.
		/// </summary>
		/// <param name="id">ID des neuen ModelReplication-Objekts.</param>
		public ModelReplication Add(Guid id)
		{
			OnAccess();
			ModelReplication retVal = null;
			// On a read-only collection Add throws instead of returning null. A null from the
			// factory gives a null result with nothing added.
			if (!IsReadOnly) 
			{
				ModelReplication obj = Root().Factory.CreateModelReplication(id, this, IsReadOnly);
				if (obj != null)
				{
					obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The new replication is linked to the parent model by id before
					// PostInitialize and before it is added to the collection.
					obj.IDModel = m_Parent.Identification();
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
		/// Basis-Enumerator für die Collection ModelReplications.
		/// </summary>
		public class ModelReplicationsEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator; 

			/// <summary>
			/// Konstruktor.
			/// </summary>
			public ModelReplicationsEnumerator(System.Collections.IEnumerator baseEnum)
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
			/// Aktuelles ModelReplication-Objekt.
			/// </summary>
			public ModelReplication Current
			{
				get
				{
					object retVal = baseEnumerator.Current; 
					return (ModelReplication) ((System.Collections.DictionaryEntry) retVal).Value;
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
