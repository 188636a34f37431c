/*
 * Holds one read-only history row of a visual framework subsystem. RefreshMember copies the
 * columns into fields, and every getter first loads the row through GetMembers when it is not yet
 * Loaded.
 */
using System;
using System.Data;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;
using AlnoLix.ServerAPI.PropertyModel;
using AlnoLix.Tools.ErrorManagement;


namespace AlnoLix.Tree
{
	public class VisualFrameworkSubSystemHistory: HistoryBase
	{

		private System.Guid m_ID;
		private System.Guid m_IDVisualFramework;
		private System.Guid m_IDParentSubSystem;
		private string m_AssemblyName;
		private string m_Description;
		private int m_Identifier;
		private string m_Name;

		internal VisualFrameworkSubSystemHistory( DataObjectBase Parent ) :
			base( Parent )
		{
		}

		/// <summary>
		/// Only IDParentSubSystem and Description may be null: a missing parent becomes Guid.Empty,
		/// which marks a subsystem with no parent, and a missing description becomes null.
		/// AssemblyName and Name are cast directly, so a null there throws InvalidCastException.
		/// Identifier is converted with Convert.ToInt32.
		/// </summary>
		internal override void RefreshMember( DataRow dr )
		{
			m_ID = DWConvertion.ToGuid( dr["ID"] );
			m_IDVisualFramework = DWConvertion.ToGuid( dr["IDVisualFramework"] );
			if( !( dr["IDParentSubSystem"] is System.DBNull ) )
			{
				m_IDParentSubSystem = DWConvertion.ToGuid( dr["IDParentSubSystem"] );
			}
			else
			{
				m_IDParentSubSystem = System.Guid.Empty;
			}
			m_AssemblyName = (string) dr["AssemblyName"];
			if( !( dr["Description"] is System.DBNull ) )
			{
				m_Description = (string) dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			m_Identifier = Convert.ToInt32( dr["Identifier"] );
			m_Name = (string) dr["Name"];
		}
		public  System.Guid ID
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		public  System.Guid IDVisualFramework
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_IDVisualFramework;
			}
		}
		public  System.Guid IDParentSubSystem
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_IDParentSubSystem;
			}
		}
		public  string AssemblyName
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_AssemblyName;
			}
		}
		public  string Description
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
		/// Reading Identifier, like every other property, can trigger the database load the first
		/// time it is used.
		/// </summary>
		public  int Identifier
		{
			get
			{
				if( !Loaded )
				{
					GetMembers();
				}
				return m_Identifier;
			}
		}
		public  string Name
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
	}
}
