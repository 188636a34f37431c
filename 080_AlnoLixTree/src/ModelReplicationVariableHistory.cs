using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Historyobjekt für ModelReplicationVariable. 
	/// </summary>
	public class ModelReplicationVariableHistory : HistoryBase
	{

		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "ID".
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "IDReplicationVariableSet".
		/// </summary>
		private Guid m_IDReplicationVariableSet;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Name".
		/// </summary>
		private string m_Name;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Description".
		/// </summary>
		private string m_Description;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Value".
		/// </summary>
		private string m_Value;


		/// <summary>
		/// Konstruktor
		/// </summary>
		internal ModelReplicationVariableHistory(DataObjectBase Parent):base(Parent)
		{
		}

		/// <summary>
		/// Die angegebene DataRow wird zur Initialisierung
		/// der Member des Objekts verwendet.
		/// ACHTUNG: Nicht aufrufen; wird automatisch während der Objektinitialisierung aufgerufen.
		/// </summary>
		/// <param name="dr">DataRow.</param>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// ID and IDReplicationVariableSet have no DBNull check, so both columns must hold a
			// value.
			m_ID  = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDReplicationVariableSet  = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDReplicationVariableSet"]);
			// Name is cast directly, so a NULL Name throws InvalidCastException while the object
			// is being initialised.
			m_Name = (string)dr["Name"];
			if ( !(dr["Description"] is System.DBNull) )
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			// Both Description and Value are optional. A NULL column becomes a null string, so
			// callers have to expect null for either.
			if ( !(dr["Value"] is System.DBNull) )
			{
				m_Value = (string)dr["Value"];
			}
			else
			{
				m_Value = null;
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_ID.
		/// </summary>
		public Guid ID 
		{ 
			get 
			{ 
				// Lazy load: the first property access fills every field through GetMembers, and
				// later accesses read only from the cache.
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_ID; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_IDReplicationVariableSet.
		/// </summary>
		public Guid IDReplicationVariableSet 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_IDReplicationVariableSet; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_Name.
		/// </summary>
		public string Name 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_Name; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_Description.
		/// </summary>
		public string Description 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_Description; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_Value.
		/// </summary>
		public string Value 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_Value; 
			}
		}

	}
}
