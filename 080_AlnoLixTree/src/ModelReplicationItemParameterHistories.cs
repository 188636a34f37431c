using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree 
{
	/// <summary>
	/// Collection-Klasse für Historyobjekt ModelReplicationItemParameter.
	/// </summary>
	public class ModelReplicationItemParameterHistories : System.Collections.DictionaryBase
	{

		/// <summary>
		/// Referenz auf das Dictionary dieser Collection.
		/// </summary>
		private System.Collections.IDictionary m_diction;
		/// <summary>
		/// Referenz auf das Root-Objekt.
		/// </summary>
		private Root m_Root;
		/// <summary>
		/// Referenz aufs Parent-Objekt
		/// </summary>
		private DataObjectBase m_Parent;



		/// <summary>
		/// Konstruktor.      
		/// </summary>
		internal ModelReplicationItemParameterHistories()
		{
			// A typed self-reference, needed because DictionaryBase implements IDictionary
			// explicitly.
			m_diction = this;
		}


		/// <summary>
		/// Prüft, ob der angegebene Schlüssel in der Collection enthalten ist.
		/// </summary>
		/// <param name="key">Der zu suchende Schlüssel.</param>
		/// <returns>True, wenn die Collection einen Member mit diesem Schlüssel enthält</returns>
		public bool Contains(System.Int64 key)
		{
			// The keys are StampVersion values. A boxed Int64 equals only keys of the same boxed
			// type.
			return m_diction.Contains(key);
		}

		/// <summary>
		/// Leert die Collection nicht; die geladene Historie bleibt erhalten.
		/// </summary>
		public void Clear()
		{
		}


		/// <summary>
		/// Initialisiert die History-Objektsammlung mit den übergebenen Parametern.
		/// </summary>
		/// <param name="root">Root des Projekts.</param>
		/// <param name="Parent">Elternobjekt.</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			// A null Parent keeps the parent set earlier, and a parent is required before loading
			// can succeed.
			m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}

    
		/// <summary>
		/// Initialisiert die Collection.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Loads only when empty. A server result with zero rows keeps Count at 0, so later
			// calls query again.
			if (Count == 0)
			{
				GetMembers();
				return true;
			}
			else
			{
				return false;
			}
		}

		
		/// <summary>
		/// Liest alle Historyobjekte vom Server. 
		/// </summary>
		private void GetMembers()
		{
			try
			{
				// The parent id is sent as an upper-case Guid string to look up the history rows.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					ModelReplicationItemParameterHistory obj = CreateMember(dr);
					if (obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}


		/// <summary>
		/// Diese Methode fügt ein übergebenes Objekt der Collection hinzu.
		/// </summary>
		/// <param name="Obj">ModelReplicationItemParameter-Objekt.</param>
		internal void AddMemberToCollection(ModelReplicationItemParameterHistory Obj)
		{
			// A duplicate StampVersion makes Add throw ArgumentException, which aborts GetMembers
			// and leaves the rows added so far in the collection.
			m_diction.Add(Obj.StampVersion, Obj);
		}


		/// <summary>
		/// Member dieser Objektsammlung über ihren nummerischen Index lesen. 
		/// </summary>
		public ModelReplicationItemParameterHistory this[int index]
		{
			get
			{
				// The index counts through the hashtable's enumeration order, not version order.
				// An index out of range returns null.
				int i = -1;
				ModelReplicationItemParameterHistory retVal = null;

				ModelReplicationItemParameterHistoriesEnumerator enumerator = this.GetEnumerator();
				while (enumerator.MoveNext())
				{
					i++;
					retVal = enumerator.Current;
					if (i == index)
					{
						return retVal;
					}
				}
				return null;
			}
		}


		/// <summary>
		/// Liefert einen Enumerator über alle Historyobjekte des aktuellen Objekts.
		/// </summary>
		/// <returns>ModelReplicationItemParameterHistoriesEnumerator.</returns>
		private ModelReplicationItemParameterHistoriesEnumerator GetEnumerator()
		{
			return new ModelReplicationItemParameterHistoriesEnumerator(base.GetEnumerator()); 
		}

        
		/// <summary>
		/// Member dieser Objektsammlung über ihren Zeitstempel lesen. 
		/// </summary>
		public ModelReplicationItemParameterHistory this[System.DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

    
		/// <summary>
		/// Sucht das Historyobjekt mit dem angegebenen Zeitstempel.
		/// </summary>
		/// <param name="TimeStamp">Der Timestamp eines ModelReplicationItemParameter-Objekt.</param>
		private ModelReplicationItemParameterHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelReplicationItemParameterHistory retVal = null;
			ModelReplicationItemParameterHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				retVal = enumerator.Current;            
				if (retVal != null)
				{
					// An exact tick match is required. If no entry matches, the result is null.
					if (retVal.StampTime.Equals(TimeStamp))
					{
						return retVal;
					}
				}
			}
			return null;
		}
	
		/// <summary>
		/// Gibt das passende ModelReplicationItemParameterHistory-Objekt zur angegebenen Version zurück.
		/// </summary>
		/// <param name="Version">Die StampVersion des Historyobjekts.</param>
		/// <returns></returns>
		public ModelReplicationItemParameterHistory GetHistoryByVersion(int Version)
		{
			ModelReplicationItemParameterHistory retVal = null;
			ModelReplicationItemParameterHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				retVal = enumerator.Current;
				if (retVal.StampVersion == Version)
				{
					return retVal;
				}
			}
			return null;
		}

		///<summary>
		///Diese Methode erzeugt aus einem DataRow-Objekt  ein Historyobjekt ModelReplicationItemParameter.
		///</summary>
		///<param name="dr">DataRow.</param>
		protected internal ModelReplicationItemParameterHistory CreateMember(DataRow dr)
		{
			// The factory gets the root and the parent, and only the stamp is filled from the row.
			// The members are loaded lazily later.
			ModelReplicationItemParameterHistory obj = m_Root.Factory.CreateModelReplicationItemParameterHistory(m_Root, m_Parent);
			
			if (obj != null)
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}

		/// <summary>
		/// Basis-Enumerator für die Collection ModelReplicationItemParameterHistories.
		/// </summary>
		public class ModelReplicationItemParameterHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator; 

			/// <summary>
			/// Konstruktor.
			/// </summary>
			public ModelReplicationItemParameterHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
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
			/// Aktuelles ModelReplicationItemParameterHistory-Objekt.
			/// </summary>
			public ModelReplicationItemParameterHistory Current
			{
				get
				{
					object retVal = baseEnumerator.Current; 
					return (ModelReplicationItemParameterHistory) ((System.Collections.DictionaryEntry) retVal).Value;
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
