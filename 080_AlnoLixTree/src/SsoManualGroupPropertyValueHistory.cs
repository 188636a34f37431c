/*
 * Holds a read-only history record of a manual group property value. RefreshMember fills six
 * fields from one DataRow, and every getter calls GetMembers first while Loaded is false, so
 * nothing is read from the row until a property is first used.
 */
using System;

using System.Data;


using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tree.Cache;

namespace AlnoLix.Tree
{
	public class SsoManualGroupPropertyValueHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDSsoPropertyDefinition;
		private Guid m_IDCombAuthObj;
		private string m_StringValue;
		private string m_XmlValue;
		private byte[] m_BinaryValue;

		internal SsoManualGroupPropertyValueHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// The id cells pass directly to DWConvertion.ToGuid. The three value cells map DBNull to
		/// null and are otherwise cast to string or byte[], which throws InvalidCastException for a
		/// mismatched type.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
      this.m_ID = DWConvertion.ToGuid(dr["ID"]);
      this.m_IDSsoPropertyDefinition = DWConvertion.ToGuid(dr["IDSsoPropertyDefinition"]);
      this.m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
      if (!(dr["StringValue"] is DBNull))
      {
        this.m_StringValue = ((string)(dr["StringValue"]));
      }
      else
      {
        this.m_StringValue = null;
      }
      if (!(dr["XmlValue"] is DBNull))
      {
        this.m_XmlValue = ((string)(dr["XmlValue"]));
      }
      else
      {
        this.m_XmlValue = null;
      }
      if (!(dr["BinaryValue"] is DBNull))
      {
        this.m_BinaryValue = ((byte[])(dr["BinaryValue"]));
      }
      else
      {
        this.m_BinaryValue = null;
      }
		}

		/// <summary>
		/// Triggers the on-demand load before returning; each getter below does the same.
		/// </summary>
		public Guid ID
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return this.m_ID;
			}
		}

		public Guid IDSsoPropertyDefinition
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return this.m_IDSsoPropertyDefinition;
			}
		}

		public Guid IDCombAuthObj
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return this.m_IDCombAuthObj;
			}
		}

		public string StringValue
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return this.m_StringValue;
			}
		}

		public string XmlValue
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return this.m_XmlValue;
			}
		}

		public byte[] BinaryValue
		{
			get
			{
				if (!this.Loaded)
				{
					GetMembers();
				}
				return this.m_BinaryValue;
			}
		}
	}
}
