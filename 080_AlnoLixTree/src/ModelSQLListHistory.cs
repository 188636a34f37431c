using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Historyobjekt für ModelSQLList. 
	/// </summary>
	public class ModelSQLListHistory : HistoryBase
	{

		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "ID".
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "IDModel".
		/// </summary>
		private Guid m_IDModel;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Name".
		/// </summary>
		private string m_Name;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Description".
		/// </summary>
		private string m_Description;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "IDProjectCommand".
		/// </summary>
		private Guid m_IDProjectCommand;


		/// <summary>
		/// Konstruktor
		/// </summary>
		internal ModelSQLListHistory(DataObjectBase Parent):base(Parent)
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
			// ID and IDModel are read with no DBNull check, so these columns are expected to be
			// filled.
			m_ID  = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDModel  = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModel"]);
			m_Name = (string)dr["Name"];
			if ( !(dr["Description"] is System.DBNull) )
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			// IDProjectCommand is optional. A NULL column becomes Guid.Empty, so callers must
			// compare against Guid.Empty instead of checking for null.
			if ( !(dr["IDProjectCommand"] is System.DBNull) )
			{
				m_IDProjectCommand  = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectCommand"]);
			}
			else
			{
				m_IDProjectCommand = System.Guid.Empty;
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_ID.
		/// </summary>
		public Guid ID 
		{ 
			get 
			{ 
				// Lazy load: the first property access triggers GetMembers, which fills all fields
				// at once.
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_ID; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_IDModel.
		/// </summary>
		public Guid IDModel 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_IDModel; 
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
		/// Objekt-Eigenschaft m_IDProjectCommand.
		/// </summary>
		public Guid IDProjectCommand 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_IDProjectCommand; 
			}
		}

	}
}
