/*
 * Holds one historical snapshot of a group property value: its ID, the property definition ID,
 * IDCombAuthObj, and the value in string, XML or binary form. RefreshMember copies a DataRow into
 * the fields and turns DBNull into null for the three value columns. Every public getter first
 * calls the base GetMembers while Loaded is false, so the row is fetched only when a value is
 * first read.
 */
using System;
using AlnoLix.ServerAPI;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class SsoCustomGroupPropertyValueHistory : HistoryBase
	{
		#region Private

		private System.Guid m_ID = Guid.Empty;
		private System.Guid m_IDSsoPropertyDefinition = Guid.Empty;
		private System.Guid m_IDCombAuthObj = Guid.Empty;
		private string m_StringValue = null;
		private string m_XmlValue = null;
		private byte[] m_BinaryValue = null;
		
	
		#endregion //Private

		#region Construction
		internal SsoCustomGroupPropertyValueHistory(DataObjectBase Parent) : base(Parent) {}
		#endregion //Construction
      
		#region Internal refresh methods

		internal override void RefreshMember(DataRow dr)
		{
			// The three Guid columns are passed to ToGuid as raw column values.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDSsoPropertyDefinition = DWConvertion.ToGuid(dr["IDSsoPropertyDefinition"]);
			m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
			// Each value column may be DBNull, and that case is stored as null rather than cast.
			if (!(dr["StringValue"] is System.DBNull))
			{
				m_StringValue = (string)dr["StringValue"];
			}
			else
			{
				m_StringValue = null;
			}
			if (!(dr["XmlValue"] is System.DBNull))
			{
				m_XmlValue = (string)dr["XmlValue"];
			}
			else
			{
				m_XmlValue = null;
			}
			if (!(dr["BinaryValue"] is System.DBNull))
			{
				m_BinaryValue = (byte[])dr["BinaryValue"];
			}
			else
			{
				m_BinaryValue = null;
			}
		}
		#endregion //Refresh
		#region public properties
		public System.Guid ID
		{
			get
			{
				// Loaded is checked on every read, so once it is set the stored field is returned
				// without any further fetch.
				if (!this.Loaded)
				{
					this.GetMembers();
				}
				return m_ID;
			}
		}

		public System.Guid IDSsoPropertyDefinition
		{
			get
			{
				if (!this.Loaded)
				{
					this.GetMembers();
				}
				return m_IDSsoPropertyDefinition;
			}
		}

		public System.Guid IDCombAuthObj
		{
			get
			{
				if (!this.Loaded)
				{
					this.GetMembers();
				}
				return m_IDCombAuthObj;
			}
		}

		public string StringValue
		{
			get
			{
				if (!this.Loaded)
				{
					this.GetMembers();
				}
				return m_StringValue;
			}
		}

		public string XmlValue
		{
			get
			{
				if (!this.Loaded)
				{
					this.GetMembers();
				}
				return m_XmlValue;
			}
		}

		public byte[] BinaryValue
		{
			get
			{
				if (!this.Loaded)
				{
					this.GetMembers();
				}
				return m_BinaryValue;
			}
		}

		#endregion //public properties
	} 
}
