using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Historyobjekt für ModelStoredProcedureParameter. 
	/// </summary>
	public class ModelStoredProcedureParameterHistory : HistoryBase
	{

		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "ID".
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "IDDataType".
		/// </summary>
		private Guid m_IDDataType;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "IDModelStoredProcedure".
		/// </summary>
		private Guid m_IDModelStoredProcedure;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Name".
		/// </summary>
		private string m_Name;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Description".
		/// </summary>
		private string m_Description;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Ordinal".
		/// </summary>
		private int m_Ordinal;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Direction".
		/// </summary>
		private int m_Direction;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "DefaultValue".
		/// </summary>
		private string m_DefaultValue;


		/// <summary>
		/// Konstruktor
		/// </summary>
		internal ModelStoredProcedureParameterHistory(DataObjectBase Parent):base(Parent)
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
			// Each field is read from the row exactly once here, and the property getters only
			// return these cached values afterwards.
			m_ID  = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDDataType  = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDDataType"]);
			m_IDModelStoredProcedure  = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModelStoredProcedure"]);
			// A direct cast with no DBNull check, so a row with a null Name throws
			// InvalidCastException and never yields an object.
			m_Name = (string)dr["Name"];
			// Description may be NULL in the database. It is mapped to a null string rather than
			// cast, because casting DBNull to string would throw.
			if ( !(dr["Description"] is System.DBNull) )
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			// Convert.ToInt32 accepts any numeric column type (for example smallint or bigint),
			// but it throws if the value is DBNull or outside the int range.
			m_Ordinal  = Convert.ToInt32(dr["Ordinal"]); 
			m_Direction  = Convert.ToInt32(dr["Direction"]); 
			// DefaultValue is cast without a DBNull check, so it has to be non-null in every row
			// passed in.
			m_DefaultValue = (string)dr["DefaultValue"];
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_ID.
		/// </summary>
		public Guid ID 
		{ 
			get 
			{ 
				// Lazy load: the first read of any property fills every field through GetMembers.
				// Later reads return the cached values without touching the server.
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_ID; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_IDDataType.
		/// </summary>
		public Guid IDDataType 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_IDDataType; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_IDModelStoredProcedure.
		/// </summary>
		public Guid IDModelStoredProcedure 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_IDModelStoredProcedure; 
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
		/// Objekt-Eigenschaft m_Ordinal.
		/// </summary>
		public int Ordinal 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_Ordinal; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_Direction.
		/// </summary>
		public int Direction 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_Direction; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_DefaultValue.
		/// </summary>
		public string DefaultValue 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_DefaultValue; 
			}
		}

	}
}
