// Written in the shape of SsoManualGroupPropertyValueHistory, its sibling of the same family.
using System;
using System.Data;
using System.Xml;
using System.Security.Principal;
using System.Runtime.InteropServices;
using System.ComponentModel;
using System.Reflection;
using FendeZo;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace FendeZo
{
	/// <summary>
    /// CLASS SsoManualUserPropertyValueHistory
    /// </summary>
	/// 
	[Guid("369c57f2-c2fe-4fdd-86cc-45dc7945ce9b")]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	[ComVisible(true)]
	[Description("SsoManualUserPropertyValueHistory containing an old version of SsoManualUserPropertyValue ")]
	public class SsoManualUserPropertyValueHistory : HistoryBase
	{    
		/// <summary>
		/// Snapshot of one stored version. The content fields are filled directly from the row,
		/// with no on-demand loading as in the live value object.
		/// </summary>
		private System.Guid m_ID;
		private System.Guid m_IDSsoPropertyDefinition;
		private System.Guid m_IDCombAuthObj;
		private string m_StringValue;
		private string m_XmlValue;
		private byte[] m_BinaryValue;

		/// <summary>
		/// internal constructor
		/// </summary>
		/// <param name="root">the Root object containing the data</param>
		/// <param name="Parent">the parent DataObjectBase object</param>
		internal SsoManualUserPropertyValueHistory(Root root, DataObjectBase Parent)
			: base(root, Parent)
		{
		}
	
	
		/// <summary>
		/// Copies every column of a history row into the fields. Each read-only property first
		/// calls GetMembers when the object is not yet loaded, so the fields are filled before they
		/// are returned.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			
			m_IDSsoPropertyDefinition = DWConvertion.ToGuid(dr["IDSsoPropertyDefinition"]);
			
			m_IDCombAuthObj = DWConvertion.ToGuid(dr["IDCombAuthObj"]);
			
			// DBNull is mapped to null so callers see null for an unset value, as the property
			// descriptions state. A plain cast of DBNull to string would throw.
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
			   // The array from the row is kept as it is. Callers receive this same reference
			   // through BinaryValue.
			   m_BinaryValue = (byte[])dr["BinaryValue"];
			}
			else
			{
				m_BinaryValue = null;
			}
			
		}	


		/// <summary>
		/// Property ID
		/// 
		/// read only
		/// </summary>		
		
		public string ID
		{
			[Description("ID of the object"), DispId(100)]
			get
			{
				// Every failure, including one from the on-demand GetMembers call, is rethrown as
				// COMTreeException, so COM clients see a single exception type.
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					// The Guid is exposed as a string because the getter returns the string form
					// instead of a Guid.
					return m_ID.ToString();
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property IDSsoPropertyDefinition
		/// 
		/// The referenced ID of the user property definition of the value.
		/// The value is only valid if a property definition with the ID given
		/// is assigned to the authentication object referenced with IDCombAuthObj
		/// 
		/// read only
		/// </summary>		
		
		public string IDSsoPropertyDefinition
		{
			[Description("Referenced ID of the user property definition"), DispId(110)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					// The definition ID is returned as stored. This snapshot does not check that
					// the definition is still assigned to the authentication object.
					return m_IDSsoPropertyDefinition.ToString();
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property IDCombAuthObj
		/// 
		/// The referenced ID of the authentication object which the user has.
		/// 
		/// read only
		/// </summary>		
		
		public string IDCombAuthObj
		{
			[Description("Referenced ID of Sso authentication object"), DispId(120)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					return m_IDCombAuthObj.ToString();
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property StringValue
		/// 
		/// read only
		/// </summary>		
		
		public string StringValue
		{
			[Description("String value if property definition is set to string data type, can be null"), DispId(130)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					return m_StringValue;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property XmlValue
		/// 
		/// read only
		/// </summary>		
		
		public string XmlValue
		{
			[Description("Xml if property definition is set to be of xml data type, can be null"), DispId(140)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					return m_XmlValue;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
		/// <summary>
		/// Property BinaryValue
		/// 
		/// read only
		/// </summary>		
		
		public byte[] BinaryValue
		{
			[Description("Binary value, if property definition set to data type binary, can be null"), DispId(150)]
			get
			{
				try
				{
					if (!this.Loaded) { this.GetMembers(); }
					return m_BinaryValue;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		
	}
}
