// Generated in the shape of the DWCoreFactory classes of this tree.
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Holds one read-only record with the same columns as SsoGlobalPropertyValue. The fields
	/// change only in RefreshMember, and each getter first calls GetMembers while Loaded is false.
	/// </summary>
	public class SsoGlobalPropertyValueHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDSsoPropertyDefinition;
		private string m_StringValue;
		private string m_XmlValue;
		private byte[] m_BinaryValue;

		internal SsoGlobalPropertyValueHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		/// <summary>
		/// These column reads mirror the live object's, so a DBNull string or binary column reads
		/// back as null here too.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDSsoPropertyDefinition = DWConvertion.ToGuid(dr["IDSsoPropertyDefinition"]);
			m_StringValue = dr["StringValue"] is DBNull ? null : dr["StringValue"].ToString();
			m_XmlValue = dr["XmlValue"] is DBNull ? null : dr["XmlValue"].ToString();
			m_BinaryValue = dr["BinaryValue"] is DBNull ? null : (byte[])dr["BinaryValue"];
		}

		public Guid ID
		{
			get
			{
				// ID also goes through the Loaded check, unlike the ID property of the live
				// object.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDSsoPropertyDefinition
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_IDSsoPropertyDefinition;
			}
		}

		public string StringValue
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_StringValue;
			}
		}

		public string XmlValue
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_XmlValue;
			}
		}

		public byte[] BinaryValue
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return m_BinaryValue;
			}
		}
	}
}
