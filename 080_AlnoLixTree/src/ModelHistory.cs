using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Historyobjekt für Model. 
	/// </summary>
	public class ModelHistory : HistoryBase
	{

		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "ID".
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "IDProject".
		/// </summary>
		private Guid m_IDProject;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Name".
		/// </summary>
		private string m_Name;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "Description".
		/// </summary>
		private string m_Description;
		/// <summary>
		/// private Variable für die Objekt-Eigenschaft "IDDefaultTarget".
		/// </summary>
		private Guid m_IDDefaultTarget;


		/// <summary>
		/// Konstruktor
		/// </summary>
		internal ModelHistory(DataObjectBase Parent):base(Parent)
		{
		}

		/// <summary>
		/// Liefert die Objekteigenschaften des Eltern-Objekts zur gegebenen Version.
		/// </summary>
		public PropertiesHistory Properties
		{
			get 
			{ 
				// A new PropertiesHistory is built on every access. It is bound to the parent
				// object and to this snapshot's StampVersion.
				AlnoLix.Tree.PropertiesHistory obj = new AlnoLix.Tree.PropertiesHistory(this.Root());
				obj.Init(Parent(), StampVersion);
				return obj; 
			}
		}

		/// <summary>
		/// Die angegebene DataRow wird zur Initialisierung
		/// der Member des Objekts verwendet.
		/// ACHTUNG: Nicht aufrufen; wird automatisch während der Objektinitialisierung aufgerufen.
		/// </summary>
		/// <param name="dr">DataRow.</param>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// ID, IDProject and Name have no DBNull check, so NULL in one of these columns throws
			// during initialisation.
			m_ID  = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDProject  = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProject"]);
			m_Name = (string)dr["Name"];
			if ( !(dr["Description"] is System.DBNull) )
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			// IDDefaultTarget is optional. NULL becomes Guid.Empty, so "no default target" means
			// Guid.Empty.
			if ( !(dr["IDDefaultTarget"] is System.DBNull) )
			{
				m_IDDefaultTarget  = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDDefaultTarget"]);
			}
			else
			{
				m_IDDefaultTarget = System.Guid.Empty;
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_ID.
		/// </summary>
		public Guid ID 
		{ 
			get 
			{ 
				// Lazy load: the first property access fills every field, and later accesses
				// return the cached values.
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_ID; 
			}
		}

	
		/// <summary>
		/// Objekt-Eigenschaft m_IDProject.
		/// </summary>
		public Guid IDProject 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_IDProject; 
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
		/// Objekt-Eigenschaft m_IDDefaultTarget.
		/// </summary>
		public Guid IDDefaultTarget 
		{ 
			get 
			{ 
				if( !Loaded ) 
				{
					GetMembers(); 
				}
				return m_IDDefaultTarget; 
			}
		}

	}
}
