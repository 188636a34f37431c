/*
 * Holds a read-only history record of a custom user property value. RefreshMember copies one
 * DataRow into six fields, and each public getter calls GetMembers first when Loaded is false, so
 * values are fetched on first read and not by the constructor.
 */
using System;

using System.Data;


using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tree.Cache;

namespace AlnoLix.Tree
{
	public class SsoCustomUserPropertyValueHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDSsoPropertyDefinition;
		private Guid m_IDCombAuthObj;
		private string m_StringValue;
		private string m_XmlValue;
		private byte[] m_BinaryValue;

		internal SsoCustomUserPropertyValueHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// The three id cells go straight to DWConvertion.ToGuid. For StringValue, XmlValue and
		/// BinaryValue a DBNull cell becomes null, and any other value is cast, so a cell of
		/// another type throws InvalidCastException.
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
		/// Loads on demand before returning the field; the five getters after it follow the same
		/// pattern.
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
