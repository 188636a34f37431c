/*
 * Holds one historical version of a permission record as read from a history row. RefreshMember
 * fills the fields, and each property getter first calls GetMembers when Loaded is false, so the
 * row is fetched only on first read. Properties builds a separate history list for the same parent
 * and stamp version.
 */
using System;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.ProceduralLanguage;

namespace AlnoLix.Tree
{
	public class PermissionHistory : HistoryBase
	{
		private System.Guid                     m_ID;
		private System.Guid                     m_Type;
		private String                     m_Name;
		private String                     m_Description;
		private String                     m_XMLDefinition;
		private System.Guid                     m_IDXMLDefinition;


		internal PermissionHistory(DataObjectBase Parent) : base(Parent)
		{
		}


		public PropertiesHistory Properties
		{
			get
			{
				// Creates and initialises a new list on each read, tied to this entry's parent and
				// StampVersion, so it shows the properties as they were at that version.
				PropertiesHistory ch = new PropertiesHistory(this.Root());
				// initialisiert Liste
				ch.Init(this.Parent(), this.StampVersion);
				return ch;
			}
		}

		internal override void  RefreshMember(System.Data.DataRow dr)
        {
		            // ID, Type and Name are taken without a DBNull check, so the row must supply
		            // them; the optional columns map DBNull to null or Guid.Empty.
		            m_ID               = DWConvertion.ToGuid(dr["ID"]);
		            m_Type             = DWConvertion.ToGuid(dr["Type"]);
		            m_Name             = (String)dr["Name"];
			if(!(dr["Description"] is System.DBNull))
			{
			m_Description      = (String)dr["Description"];
} else {
		            m_Description      = null;
			}
			if(!(dr["XMLDefinition"] is System.DBNull))
			{
			m_XMLDefinition    = (String)dr["XMLDefinition"];
} else {
		            m_XMLDefinition    = null;
			}
			if(!(dr["IDXMLDefinition"] is System.DBNull))
			{
			m_IDXMLDefinition  = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
} else {
		            m_IDXMLDefinition  = System.Guid.Empty;
			}
		}


		// ID
        public System.Guid ID
		{
			get 
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}


		// Type
        public System.Guid Type
		{
			get 
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_Type;
			}
		}


		// Name
        public String Name
        {
			get 
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_Name;
			}
		}


		// Description
        public String Description
		{
			get 
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_Description;
			}
		}


		// XMLDefinition
        public String XMLDefinition
		{
			get 
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_XMLDefinition;
			}
		}


		// IDXMLDefinition
        public System.Guid IDXMLDefinition
		{
			get 
			{
				if(!Loaded)
				{
					GetMembers();
				}
				return m_IDXMLDefinition;
			}
		}
	}
}
