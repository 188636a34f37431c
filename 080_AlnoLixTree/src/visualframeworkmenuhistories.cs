using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Version history of one parent menu object, keyed by StampVersion stored as a long.
	/// </summary>
	public class VisualFrameworkMenuHistories : DictionaryBase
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
		internal VisualFrameworkMenuHistories()
		{
			// This instance is its own dictionary.
			m_diction=this;
		}		
		/// <summary>
		/// Prüft ob ein Eintrag in der Auflistung enthalten ist
		/// </summary>
		/// <param name="key">Der Timestamp welcher der Schlüssel der Auflistung ist</param>
		/// <returns>true falls der Eintrag enthalten ist</returns>
		public bool Contains(long key)
		{
			// Only a long key matches. A boxed int with the same value does not.
			return m_diction.Contains(key);
		}
		public void Clear()
		{
		}
		public void Init(Root root, DataObjectBase Parent)
			
		{
			m_Root = root;
			// A null parent leaves any earlier parent in place.
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		protected virtual bool InitializeCollection()
		{
			// Loading happens only when empty, so a repeated Init keeps the existing entries.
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
				// The parent id is sent upper-cased as a string.
				DataTable tab=m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(),m_Parent.Identification().ToString().ToUpper());
				VisualFrameworkMenuHistory obj;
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

		internal void AddMemberToCollection(VisualFrameworkMenuHistory Obj)
		{
			// A duplicate version makes Add throw, which aborts the rest of the load.
			m_diction.Add((long)Obj.StampVersion,Obj);
		}
		/// <summary>
		/// Ermöglicht das adressieren eines VisualFrameworkMenuHistory-Objekts mit dessen Position
		/// </summary>
		public VisualFrameworkMenuHistory this[int index]
		{
			get
			{
				// The position is hash order, not chronological order.
				int i=-1;
				VisualFrameworkMenuHistory obj=null;
				VisualFrameworkMenuHistoriesEnumerator en = this.GetEnumerator();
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
		/// Iteration über alle vorhandenen VisualFrameworkMenuHistory-Objekte
		/// </summary>
		private VisualFrameworkMenuHistoriesEnumerator GetEnumerator()
		{
			return new VisualFrameworkMenuHistoriesEnumerator(base.GetEnumerator());
		}

		public VisualFrameworkMenuHistory this[DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}

		private VisualFrameworkMenuHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkMenuHistory obj=null;
			VisualFrameworkMenuHistoriesEnumerator en = this.GetEnumerator();
			while (en.MoveNext())
			{
				obj=en.Current;
				if (obj!=null)
				{
					// The time comparison is exact to the tick.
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
		public VisualFrameworkMenuHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkMenuHistory obj=null;
			VisualFrameworkMenuHistoriesEnumerator en = this.GetEnumerator();
			while (en.MoveNext())
			{
				obj=en.Current;
				if (obj.StampVersion==Version) 
				{
					return obj;
				}
			}
			return null;
		}
		protected internal VisualFrameworkMenuHistory CreateMember(DataRow dr)
		{
			VisualFrameworkMenuHistory obj = this.m_Root.Factory.CreateVisualFrameworkMenuHistory(this.m_Root, this.m_Parent);
			if (obj != null)
			{
				// Only stamp data from the row is applied.
				obj.RefreshStamp(dr);
			}
			return obj;
		}

		/// <summary>
		/// Enumerator für VisualFrameworkMenuHistory-Instanzen, stellt
		/// den Zugriff auf enthaltene Objekte sicher
		/// </summary>
		public class VisualFrameworkMenuHistoriesEnumerator
		{
			private IEnumerator baseEnumerator;
			/// <summary>
			/// Erzeugt einen neuen Versions-Enumerator
			/// </summary>
			public VisualFrameworkMenuHistoriesEnumerator(IEnumerator baseEnum)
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
			/// Liefert die aktuelle VisualFrameworkMenuHistory-Instanz
			/// </summary>
			public VisualFrameworkMenuHistory Current
			{
				get
				{
					object current = this.baseEnumerator.Current;
					return (VisualFrameworkMenuHistory)((DictionaryEntry)current).Value;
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
