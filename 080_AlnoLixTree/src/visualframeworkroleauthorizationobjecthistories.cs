using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Version history of one parent object, keyed by StampVersion stored as a long.
	/// </summary>
	public class VisualFrameworkRoleAuthorizationObjectHistories : DictionaryBase
	{
		/// <summary>
		/// Die Wörterbuchinstanz des lokalen Puffers
		/// </summary>
		private IDictionary m_diction;

		/// <summary>
		/// Wurzelobjekt
		/// </summary>
		private Root m_Root; 
		/// <summary>
		/// Das Elternobject der Auflistung
		/// </summary>
		private DataObjectBase m_Parent;
		/// <summary>
		/// Der Konstruktor erzeugt eine neue leere Auflistung
		/// </summary>
		internal VisualFrameworkRoleAuthorizationObjectHistories()
		{
			// The dictionary is this instance itself, so m_diction and the base class share the
			// same entries.
			m_diction=this;
		}		
		/// <summary>
		/// Prüft ob ein Eintrag in der Auflistung enthalten ist
		/// </summary>
		/// <param name="key">Der Timestamp welcher der Schlüssel der Auflistung ist</param>
		/// <returns>true falls der Eintrag enthalten ist</returns>
		public bool Contains(long key)
		{
			// The key must be a long. A boxed int with the same number is a different key and is
			// not found.
			return m_diction.Contains(key);
		}
		public void Clear()
		{
		}
		public void Init(Root root, DataObjectBase Parent)
			
		{
			m_Root = root;
			// A null parent keeps any parent set by an earlier Init.
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		protected virtual bool InitializeCollection()
		{
			// Members load only while the collection is empty, so calling Init again does not
			// reload.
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
		private void GetMembers()
		{
			try
			{
				// The parent id is passed as an upper-case string.
				DataTable tab=m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				VisualFrameworkRoleAuthorizationObjectHistory obj;
				foreach (DataRow dr in tab.Rows)
				{
						obj = this.CreateMember(dr);
						if (obj != null)
						{
							this.AddMemberToCollection(obj);
						}
				}
			}
			catch (System.Exception e)
			{
				throw e;
			}
		}

		internal void AddMemberToCollection(VisualFrameworkRoleAuthorizationObjectHistory Obj)
		{
			// Adding a second entry with the same version throws, because Hashtable keys must be
			// unique.
			m_diction.Add((long)Obj.StampVersion,Obj);
		}
		/// <summary>
		/// Ermöglicht das adressieren eines VisualFrameworkRoleAuthorizationObjectHistory-Objekts mit dessen Position
		/// </summary>
		public VisualFrameworkRoleAuthorizationObjectHistory this[int index]
		{
			get
			{
				// Positions follow hash order, not version or time order.
				int i=-1;
				VisualFrameworkRoleAuthorizationObjectHistory obj=null;
				VisualFrameworkRoleAuthorizationObjectHistoriesEnumerator en = this.GetEnumerator();
				while (en.MoveNext())
				{
					i++;
					obj=en.Current;
					if (i==index) 
					{
						return obj;
					}
				}
				return null;
			}
		}

		/// <summary>
		/// Iteration über alle vorhandenen VisualFrameworkRoleAuthorizationObjectHistory-Objekte
		/// </summary>
		private VisualFrameworkRoleAuthorizationObjectHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkRoleAuthorizationObjectHistoriesEnumerator(base.GetEnumerator());
		}

		public VisualFrameworkRoleAuthorizationObjectHistory this[DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}

		private VisualFrameworkRoleAuthorizationObjectHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkRoleAuthorizationObjectHistory obj=null;
			VisualFrameworkRoleAuthorizationObjectHistoriesEnumerator en = this.GetEnumerator();
			while (en.MoveNext())
			{
				obj=en.Current;
				if (obj!=null)
				{
					// The time must match exactly, down to the tick.
					if (obj.StampTime.Equals(TimeStamp)) 
					{
						return obj;
					}
				}
			}
			return null;
		}
		/// <summary>
		/// Liefert den Eintrag mit der angegebenen Version
		/// </summary>
		public VisualFrameworkRoleAuthorizationObjectHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkRoleAuthorizationObjectHistory obj=null;
			VisualFrameworkRoleAuthorizationObjectHistoriesEnumerator en = this.GetEnumerator();
			while (en.MoveNext())
			{
				obj=en.Current;
				// The int version is widened for the compare, so every stored version can be
				// reached.
				if (obj.StampVersion==Version) 
				{
					return obj;
				}
			}
			return null;
		}
		protected internal VisualFrameworkRoleAuthorizationObjectHistory CreateMember(DataRow dr)
		{
			VisualFrameworkRoleAuthorizationObjectHistory obj = this.m_Root.Factory.CreateVisualFrameworkRoleAuthorizationObjectHistory(this.m_Root, this.m_Parent);
			if (obj != null)
			{
				// Only the stamp columns of the row are applied here.
				obj.RefreshStamp(dr);
			}
			return obj;
		}

		/// <summary>
		/// Enumerator für VisualFrameworkRoleAuthorizationObjectHistory-Instanzen, stellt
		/// den Zugriff auf enthaltene Objekte sicher
		/// </summary>
		public class VisualFrameworkRoleAuthorizationObjectHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			/// <summary>
			/// Erzeugt einen neuen Versions-Enumerator
			/// </summary>
			public VisualFrameworkRoleAuthorizationObjectHistoriesEnumerator(IEnumerator baseEnum)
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
			/// Liefert die aktuelle VisualFrameworkRoleAuthorizationObjectHistory-Instanz
			/// </summary>
			public VisualFrameworkRoleAuthorizationObjectHistory Current
			{
				get
				{
					object current = this.baseEnumerator.Current;
					return (VisualFrameworkRoleAuthorizationObjectHistory)((DictionaryEntry)current).Value;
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
