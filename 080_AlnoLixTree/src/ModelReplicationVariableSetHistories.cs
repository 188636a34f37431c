using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree 
{
	/// <summary>
	/// Collection-Klasse für Historyobjekt ModelReplicationVariableSet.
	/// </summary>
	public class ModelReplicationVariableSetHistories : System.Collections.DictionaryBase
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
		internal ModelReplicationVariableSetHistories()
		{
			// DictionaryBase implements IDictionary explicitly, so the collection keeps a typed
			// reference to itself to reach Add and Contains.
			m_diction = this;
		}


		/// <summary>
		/// Prüft, ob der angegebene Schlüssel in der Collection enthalten ist.
		/// </summary>
		/// <param name="key">Der zu suchende Schlüssel.</param>
		/// <returns>True, wenn die Collection einen Member mit diesem Schlüssel enthält</returns>
		public bool Contains(System.Int64 key)
		{
			// Keys are the StampVersion values added in AddMemberToCollection. A key of a
			// different boxed type (for example Int64 against int) does not match, because
			// Hashtable compares boxed values by type and value.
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
			// A null Parent keeps any parent set earlier. A first Init with null leaves m_Parent
			// null, and GetMembers then fails on m_Parent.ObjectType().
			m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			// Loading happens only when the collection is empty, so calling Init again does not
			// duplicate or reload the history.
			InitializeCollection();
		}

    
		/// <summary>
		/// Initialisiert die Collection.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Returns true only if a load from the server was attempted. A load that finds zero
			// rows leaves Count at 0, so the next call queries again.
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
				// The parent id is sent as an upper-case string. The history lookup depends on
				// this exact text form of the Guid.
				DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				foreach (DataRow dr in dt.Rows)
				{
					ModelReplicationVariableSetHistory obj = CreateMember(dr);
					if (obj != null)
					{
						// The dictionary key is StampVersion. Two rows with the same version make
						// Add throw ArgumentException, and the rows added so far stay in the
						// collection.
						AddMemberToCollection(obj);
					}
				}
			}
			catch (Exception ex)
			{
				// Rethrowing with "throw ex" resets the stack trace to this line.
				throw ex;
			}
		}


		/// <summary>
		/// Diese Methode fügt ein übergebenes Objekt der Collection hinzu.
		/// </summary>
		/// <param name="Obj">ModelReplicationVariableSet-Objekt.</param>
		internal void AddMemberToCollection(ModelReplicationVariableSetHistory Obj)
		{
			m_diction.Add(Obj.StampVersion, Obj);
		}


		/// <summary>
		/// Member dieser Objektsammlung über ihren nummerischen Index lesen. 
		/// </summary>
		public ModelReplicationVariableSetHistory this[int index]
		{
			get
			{
				// There is no stored order here: the index counts through the hashtable's
				// enumeration order. A negative index or one at or past Count returns null.
				int i = -1;
				ModelReplicationVariableSetHistory retVal = null;

				ModelReplicationVariableSetHistoriesEnumerator enumerator = this.GetEnumerator();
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
		/// <returns>ModelReplicationVariableSetHistoriesEnumerator.</returns>
		private ModelReplicationVariableSetHistoriesEnumerator GetEnumerator()
		{
			return new ModelReplicationVariableSetHistoriesEnumerator(base.GetEnumerator()); 
		}

        
		/// <summary>
		/// Member dieser Objektsammlung über ihren Zeitstempel lesen. 
		/// </summary>
		public ModelReplicationVariableSetHistory this[System.DateTime Index]
		{
			get
			{
				// The time must match exactly (DateTime.Equals compares ticks). If nothing
				// matches, the result is null.
				return TimeStamp(Index);
			}
		}

    
		/// <summary>
		/// Sucht das Historyobjekt mit dem angegebenen Zeitstempel.
		/// </summary>
		/// <param name="TimeStamp">Der Timestamp eines ModelReplicationVariableSet-Objekt.</param>
		private ModelReplicationVariableSetHistory TimeStamp(System.DateTime TimeStamp)
		{
			ModelReplicationVariableSetHistory retVal = null;
			ModelReplicationVariableSetHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				retVal = enumerator.Current;            
				if (retVal != null)
				{
					if (retVal.StampTime.Equals(TimeStamp))
					{
						return retVal;
					}
				}
			}
			return null;
		}
	
		/// <summary>
		/// Gibt das passende ModelReplicationVariableSetHistory-Objekt zur angegebenen Version zurück.
		/// </summary>
		/// <param name="Version">Die StampVersion des Historyobjekts.</param>
		/// <returns></returns>
		public ModelReplicationVariableSetHistory GetHistoryByVersion(int Version)
		{
			ModelReplicationVariableSetHistory retVal = null;
			ModelReplicationVariableSetHistoriesEnumerator enumerator = GetEnumerator();
			while (enumerator.MoveNext())
			{
				retVal = enumerator.Current;
				// Every dictionary value is a history object added through AddMemberToCollection,
				// so retVal is not null here.
				if (retVal.StampVersion == Version)
				{
					return retVal;
				}
			}
			return null;
		}

		///<summary>
		///Diese Methode erzeugt aus einem DataRow-Objekt  ein Historyobjekt ModelReplicationVariableSet.
		///</summary>
		///<param name="dr">DataRow.</param>
		protected internal ModelReplicationVariableSetHistory CreateMember(DataRow dr)
		{
			// Only the stamp data is filled here. The object's members are loaded later, on first
			// property access.
			ModelReplicationVariableSetHistory obj = m_Root.Factory.CreateModelReplicationVariableSetHistory(m_Root, m_Parent);
			
			if (obj != null)
			{
				obj.RefreshStamp(dr);
			}
			return obj;
		}

		/// <summary>
		/// Basis-Enumerator für die Collection ModelReplicationVariableSetHistories.
		/// </summary>
		public class ModelReplicationVariableSetHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator; 

			/// <summary>
			/// Konstruktor.
			/// </summary>
			public ModelReplicationVariableSetHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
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
			/// Aktuelles ModelReplicationVariableSetHistory-Objekt.
			/// </summary>
			public ModelReplicationVariableSetHistory Current
			{
				get
				{
					object retVal = baseEnumerator.Current; 
					// Enumerating the hashtable yields DictionaryEntry items, and the value is the
					// history object.
					return (ModelReplicationVariableSetHistory) ((System.Collections.DictionaryEntry) retVal).Value;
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
