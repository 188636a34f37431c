using System;
using System.Data;
using System.Xml;
using System.Runtime.InteropServices;
using System.ComponentModel;
using FendeZo;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.Database;
using AlnoLix.ServerConnect.API;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace FendeZo
{
	/// <summary>
	/// CLASS SsoCustomUserPropertyValue
	/// </summary>	
	[ClassInterface(ClassInterfaceType.AutoDual), ComVisible(true), Guid("842e32b0-a0c5-4c26-85e9-4ef32d85fd73"), Description("A single user or group dependent property value ")]
	public class SsoCustomUserPropertyValue : DataObjectBase
	{
		internal const string OBJECT_TYPE = "SsoPropertyValue";
		internal const bool OBJECTGROUP_SSO = true;
		internal const string MEMBER_ID = "ID";
		internal const string MEMBER_IDSSOPROPERTYDEFINITION = "IDSsoPropertyDefinition";
		internal const string MEMBER_IDCOMBAUTHOBJ = "IDCombAuthObj";
		internal const string MEMBER_STRINGVALUE = "StringValue";
		internal const string MEMBER_XMLVALUE = "XmlValue";
		internal const string MEMBER_BINARYVALUE = "BinaryValue";
		private System.Guid m_ID;
		private System.Guid m_IDSsoPropertyDefinition;
		private System.Guid m_IDCombAuthObj;
		private string m_StringValue;
		/// <summary>
		/// The m_Lazy_ flags record whether each large content field has been loaded or set
		/// locally. While a flag is false, the field is not yet meaningful.
		/// </summary>
		private bool m_Lazy_StringValue;
		private string m_XmlValue;
		private bool m_Lazy_XmlValue;
		private byte[] m_BinaryValue;
		private bool m_Lazy_BinaryValue;


		/// <summary>
		/// Internal constructor
		/// 
		/// Use constructor internaly only
		///</summary>
		/// <param name="Parent">the parent DataCollectionBase object</param>
		/// <param name="ReadOnly">the result object will be set to read only</param>
		protected internal SsoCustomUserPropertyValue(DataCollectionBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
	
		#region base overrides

		/// <summary>
		/// base overrides and protected members
		/// </summary>
		[ComVisible(false)]	
		public override System.Guid Identification()
		{
			return m_ID;
		}	
		
		internal override void Identification(System.Guid ID)
		{
			m_ID = ID;
		}
		
		internal override string IdentificationColumn()
		{
			return MEMBER_ID;
		}

		/// <summary>
		/// Only in SSO-collections this method is not overwritten from class DataObjectBase 
		/// </summary>
		internal override bool IsSsoMember()
		{
			return true;
		}

		/// <summary>
		/// Only in collections containing multi parent types this method is not overwritten from class DataCollectionBase. 
		/// </summary>
		/// <returns>True if the collection contains multi parent types</returns>
		internal override bool MultipleParentType()
		{
			return true;
		}

		/// <summary>
		// Get the identification of the SsoCustomUserPropertyValue object
		//
		//Use this method to get a unique identification name for the
		//SsoCustomUserPropertyValue object.
		//
		/// </summary>
		/// <returns>A string containing the name</returns>
		[ComVisible(false)]	
		public override string IdentificationName()
		{
			return string.Empty;
		}

		/// <summary>
		/// Get the object type of a SsoCustomUserPropertyValue object
		///
		/// Use this method to get the type of an SsoCustomUserPropertyValue object as a
		/// string.
		/// </summary>
		/// <returns>A string containing the type</returns>
		[ComVisible(false)]
		public override string ObjectType()
		{
			return OBJECT_TYPE;
		}

		/// <summary>
		/// Get the object type of a SsoCustomUserPropertyValue object
		///
		/// Use this method to get the type of an SsoCustomUserPropertyValue object as a
		/// string.
		/// </summary>
		/// <returns>A string containing the type</returns>
		[ComVisible(false)]
		public static string ObjectName()
		{
			return OBJECT_TYPE;
		}

		protected override void RefreshCollections()
		{
		}

		protected override bool MakeNameUnique() 
		{
			return false; 
		}

		/// <summary>
		/// m_ID is kept so the object keeps its identity. The lazy flags are reset, so the values
		/// are loaded again when read.
		/// </summary>
		protected internal override void Clear()
		{
			base.Clear();	
			m_IDSsoPropertyDefinition = System.Guid.Empty;
			m_IDCombAuthObj = System.Guid.Empty;
			m_StringValue = null;
			m_XmlValue = null;
			m_BinaryValue = null;
			m_Lazy_StringValue = false;
			m_Lazy_XmlValue = false;
			m_Lazy_BinaryValue = false;
		}
		#endregion


		/// <summary>
		/// Set the members from the database in the object
		/// </summary>
		/// <param name="dr">the data row</param>		
		internal override void RefreshMember(DataRow dr)
		{
			
			m_ID = DWConvertion.ToGuid(dr[MEMBER_ID].ToString());
			
			m_IDSsoPropertyDefinition = DWConvertion.ToGuid(dr[MEMBER_IDSSOPROPERTYDEFINITION].ToString());
			
			m_IDCombAuthObj = DWConvertion.ToGuid(dr[MEMBER_IDCOMBAUTHOBJ].ToString());
		}	

		protected override void UpdateMember(DataTable dt, ref object[] arr)
		{
			// All lazy content is loaded first, so content that was never read is written back
			// with its stored value instead of null.
			if (!LazyLoaded()) { LoadLazyProperties(false); }
			arr[dt.Columns.IndexOf(MEMBER_ID)] = m_ID;
			arr[dt.Columns.IndexOf(MEMBER_IDSSOPROPERTYDEFINITION)] = m_IDSsoPropertyDefinition;
			arr[dt.Columns.IndexOf(MEMBER_IDCOMBAUTHOBJ)] = m_IDCombAuthObj;
			arr[dt.Columns.IndexOf(MEMBER_STRINGVALUE)] = m_StringValue;
			arr[dt.Columns.IndexOf(MEMBER_XMLVALUE)] = m_XmlValue;
			arr[dt.Columns.IndexOf(MEMBER_BINARYVALUE)] = m_BinaryValue;
		}

		
		/// <summary>
		/// Load lazy properties from the database
		/// </summary>
		/// <param name="dr">the data row</param>
		/// <param name="refresh">refresh the values from database?</param>		
		protected override void LoadLazy(DataRow dr, bool refresh)
		{
			if(IsValid)
			{
					 
				// The condition is true when the field is not yet loaded or when a refresh is
				// asked for. Without a refresh, a loaded or locally set value is kept.
				if (!m_Lazy_StringValue || (m_Lazy_StringValue && refresh != false))
				{
					if (!(dr[MEMBER_STRINGVALUE] is System.DBNull))
					{
					   // DBNull becomes null. A plain cast would throw on it.
					   m_StringValue = (string)dr[MEMBER_STRINGVALUE];
					}
					else
					{
						m_StringValue = null;
					}
					m_Lazy_StringValue = true;
				}		 
					 
				if (!m_Lazy_XmlValue || (m_Lazy_XmlValue && refresh != false))
				{
					if (!(dr[MEMBER_XMLVALUE] is System.DBNull))
					{
					   m_XmlValue = (string)dr[MEMBER_XMLVALUE];
					}
					else
					{
						m_XmlValue = null;
					}
					m_Lazy_XmlValue = true;
				}		 
					 
				if (!m_Lazy_BinaryValue || (m_Lazy_BinaryValue && refresh != false))
				{
					if (!(dr[MEMBER_BINARYVALUE] is System.DBNull))
					{
					   m_BinaryValue = (byte[])dr[MEMBER_BINARYVALUE];
					}
					else
					{
						m_BinaryValue = null;
					}
					m_Lazy_BinaryValue = true;
				}
		 	}
		}

		#region checkin/chekout management

		internal override bool UpdateWithChildCollections(bool recursive, bool throwException)
		{
			// Only valid objects that are checked out or new are written. Anything else counts as
			// success, so the caller goes on. This type has no child collections.
			if(IsValid)
			{
				if(IsCheckedout || IsNew)
				{
					if(!Update(throwException))
					{
						return false;
					}
				}
			}
			return true;
		}

		#endregion

		#region public properties

		/// <summary>
		/// Property ID
		/// 
		/// read only

		/// </summary>		
		
		public string ID
		{
			[Description("read-only ID of the data object"), DispId(50000)]
			get
			{
				// This getter does not call OnAccess, unlike the other members.
				return m_ID.ToString();
			}
		}

		/// <summary>
		/// Property Parent
		/// 
		/// read only
		/// Returns the parent object.
		/// </summary>		
		public SsoCustomUserPropertyValues Parent 
		{
			[Description("Returns the parent object."), DispId(50001)]
			get
			{
				OnAccess();
				return (SsoCustomUserPropertyValues)m_Parent;
			}
		}

		/// <summary>
		/// Property History
		/// 
		/// read-only
		/// Returns the SsoCustomUserPropertyValueHistories collection
		/// </summary>
		/// <remarks></remarks>
		
		public SsoCustomUserPropertyValueHistories History
		{
			[DispId(50002)]
			[Description("return the SsoCustomUserPropertyValueHistories collection")]

			get
			{
				try
				{	
					// A new history collection is built on every read, so each access queries the
					// stored versions again.
					SsoCustomUserPropertyValueHistories cHistories = new SsoCustomUserPropertyValueHistories(Root);
					cHistories.Init(this);
					return cHistories;
				}

				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}


		/// <summary>
		/// Property SsoPropertyDefinition
		/// 
		/// The referenced ID of the user property definition of the value.
		/// The value is only valid if a property definition with the ID given
		/// is assigned to the authentication object referenced with IDCombAuthObj
		/// </summary>		
		
		public SsoPropertyDefinition SsoPropertyDefinition
		{
			[Description("Referenced ID of the user property definition"), DispId(110)]
			get
			{
				try
				{
					if (m_IDSsoPropertyDefinition != System.Guid.Empty)
					{
						SsoPropertyDefinitions objs = Root.Factory.CreateSsoPropertyDefinitions(null, IsReadOnly);
						// The filter compares against the upper-case Guid string. The value is a
						// Guid format, so no quoting issue arises.
						objs.Init(DataObjectBase.WC_PREFIX + "ID='" + m_IDSsoPropertyDefinition.ToString().ToUpper() + "'");
						return objs.ItemByGuid(m_IDSsoPropertyDefinition);
					}
					else
					{
						// An unset definition raises an error instead of returning null.
						throw new EmptyMemberPropertyException(ObjectType(), Identification(), "SsoPropertyDefinition");	
					}
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set
			{
				try
				{
					if (CanChange(true))
					{
						if (value != null)
						{
							// Definitions from a different Root are rejected, because their IDs
							// are only meaningful within one Root.
							if (Root == value.Root)
							{
								m_IDSsoPropertyDefinition = value.Identification();
							}
							else
							{
								throw new InconsistentMemberPropertyException(InconsistentMemberPropertyException.Property.Root, ObjectType(), this.Root.CosID, value.Root.CosID);
							}
						}
						else
						{
							throw new DWCoreEmptyArgumentException("SsoPropertyDefinition");
						}
						SetChanged();
					}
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
		/// </summary>		
		
		internal System.Guid IDCombAuthObj
		{
			[Description("Referenced ID of Sso authentication object"), DispId(120)]
			get
			{
				OnAccess();
				return m_IDCombAuthObj;
			}
			// This setter is internal. Add uses it to bind a new value to its owning
			// authentication object.
			set
			{
				if (CanChange(true))
				{
					m_IDCombAuthObj = value;
					SetChanged();
				}
			}
		}		
		
		/// <summary>
		/// Property StringValue
		/// </summary>		
		
		public string StringValue
		{
			[Description("String value if property definition is set to string data type, can be null"), DispId(130)]
			get
			{
				try
				{
					OnAccess();
					// The field is loaded on first read only when it was neither loaded nor set
					// locally, and the object is not already fully loaded.
					if (!m_Lazy_StringValue && !LazyLoaded())
					{
						LoadLazyProperties(false);
					}
					return m_StringValue;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set
			{
				if (CanChange(true))
				{
					m_StringValue = value;
					// The field is marked loaded so a later lazy load without refresh does not
					// overwrite the value assigned here.
					m_Lazy_StringValue = true;
					SetChanged();
				}
			}
		}		
		
		/// <summary>
		/// Property XmlValue
		/// </summary>		
		
		public string XmlValue
		{
			[Description("Xml if property definition is set to be of xml data type, can be null"), DispId(140)]
			get
			{
				try
				{
					OnAccess();
					if (!m_Lazy_XmlValue && !LazyLoaded())
					{
						LoadLazyProperties(false);
					}
					return m_XmlValue;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set
			{
				if (CanChange(true))
				{
					m_XmlValue = value;
					m_Lazy_XmlValue = true;
					SetChanged();
				}
			}
		}		
		
		/// <summary>
		/// Property BinaryValue
		/// </summary>		
		
		public byte[] BinaryValue
		{
			[Description("Binary value, if property definition set to data type binary, can be null"), DispId(150)]
			get
			{
				try
				{
					OnAccess();
					if (!m_Lazy_BinaryValue && !LazyLoaded())
					{
						LoadLazyProperties(false);
					}
					return m_BinaryValue;
				}
				catch(Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
			set
			{
				if (CanChange(true))
				{
					m_BinaryValue = value;
					m_Lazy_BinaryValue = true;
					SetChanged();
				}
			}
		}

		#endregion public properties
		
	} // class SsoCustomUserPropertyValue
}
