/*
 * Holds one stored old version of an SsoProvider for COM clients. RefreshMember copies a data
 * row's columns into private fields, and each public property first calls the inherited GetMembers
 * when Loaded is false before returning its field. Guid fields are turned into text on the way
 * out, and any exception raised while loading or reading is rethrown wrapped in a
 * COMTreeException.
 */
using System;
using System.Runtime.InteropServices;
namespace FendeZo
{

	#region Implementation of ComHistory_SsoProvider

	/// <summary>
	/// SsoProviderHistory containing an old version of SsoProvider 
	/// </summary>
	[ComVisible(true)]
    [Guid("64666acd-ee33-43c8-a061-6214d8512b7f")]
    [System.ComponentModel.Description("SsoProviderHistory containing an old version of SsoProvider ")]
    [ClassInterface(ClassInterfaceType.AutoDual)]

	public class SsoProviderHistory : HistoryBase
		{
		#region Internal Variables

			/// <summary>
			/// Member Variables
			/// </summary>
			System.Guid m_ID;
			/// <summary>
			/// Both Guid fields are kept in binary form and only converted to text by their
			/// property getters.
			/// </summary>
			System.Guid m_SSOType;
			string m_Path;
			string m_Version;
			byte[] m_Assembly;
			string m_Parameter;
			byte[] m_Information;
		#endregion

		#region Constructors & C

		/// <summary>
		/// Only passes the root and the parent object to HistoryBase; the fields keep their
		/// defaults until RefreshMember runs.
		/// </summary>
		internal SsoProviderHistory(Root root, DataObjectBase Parent)
			: base(root, Parent)
			{
			}
		#endregion

		/// <summary>
		/// Fills the fields from one history row, which must contain the columns ID, SSOType, Path,
		/// Version, Assembly, Parameter and Information.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
			{
				m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
				m_SSOType = AlnoLix.Tools.DWConvertion.ToGuid(dr["SSOType"]);
				// Path, Version, Assembly and Information are cast directly, so the row must hold
				// real values there; a DBNull in any of them makes the cast throw
				// InvalidCastException.
				m_Path = (string)dr["Path"];
				m_Version = (string)dr["Version"];
				m_Assembly = (byte[]) dr["Assembly"];
				// Parameter is the one column allowed to be empty: DBNull becomes a null string
				// instead of failing the cast.
				if (!(dr["Parameter"] is System.DBNull))
				{
					m_Parameter = (string)dr["Parameter"];
				} else {
					m_Parameter = null;
				}
				m_Information = (byte[]) dr["Information"];
			}

		#region Properties
	#region ID Property
    /// <summary>
    /// ID of the object
    /// </summary>
		[ComVisible(true), DispId(100), System.ComponentModel.Description("ID of the object")]
		public string ID 
			{
			get
				{
				try
					{
					// The getter loads on demand when Loaded is false and then returns the field;
					// each property below repeats this pattern.
					if ( !Loaded ) 
						{
						this.GetMembers( );
						}
					// Guid.ToString() gives the 36-character hyphenated form with 32 hex digits.
					return m_ID.ToString();
					}
				catch (Exception e)
					{
					throw new COMTreeException(e);
					}
				}
			}
		#endregion
	#region SSOType Property
    /// <summary>
    /// Internal unique identification of the assembly
    /// </summary>
		[ComVisible(true), DispId(110), System.ComponentModel.Description("Internal unique identification of the assembly")]
		public string SSOType 
			{
			get
				{
				try
					{
					if ( !Loaded ) 
						{
						this.GetMembers( );
						}
					return m_SSOType.ToString();
					}
				catch (Exception e)
					{
					throw new COMTreeException(e);
					}
				}
			}
		#endregion
	#region Path Property
    /// <summary>
    /// Latets fully qualified path of the assembly
    /// </summary>
		[ComVisible(true), DispId(120), System.ComponentModel.Description("Latets fully qualified path of the assembly")]
		public string Path 
			{
			get
				{
				try
					{
					if ( !Loaded ) 
						{
						this.GetMembers( );
						}
					return m_Path;
					}
				catch (Exception e)
					{
					throw new COMTreeException(e);
					}
				}
			}
		#endregion
	#region Version Property
    /// <summary>
    /// Version information about the assembly
    /// </summary>
		[ComVisible(true), DispId(130), System.ComponentModel.Description("Version information about the assembly")]
		public string Version 
			{
			get
				{
				try
					{
					if ( !Loaded ) 
						{
						this.GetMembers( );
						}
					return m_Version;
					}
				catch (Exception e)
					{
					throw new COMTreeException(e);
					}
				}
			}
		#endregion
	#region Assembly Property
    /// <summary>
    /// binary field containing the assembly
    /// </summary>
		[ComVisible(true), DispId(140), System.ComponentModel.Description("binary field containing the assembly")]
		public byte[] Assembly 
			{
			get
				{
				try
					{
					if ( !Loaded ) 
						{
						this.GetMembers( );
						}
					return m_Assembly;
					}
				catch (Exception e)
					{
					throw new COMTreeException(e);
					}
				}
			}
		#endregion
	#region Parameter Property
    /// <summary>
    /// XML based parameter block
    /// </summary>
		[ComVisible(true), DispId(150), System.ComponentModel.Description("XML based parameter block")]
		public string Parameter 
			{
			get
				{
				try
					{
					if ( !Loaded ) 
						{
						this.GetMembers( );
						}
					// May be null when the stored row had no parameter block.
					return m_Parameter;
					}
				catch (Exception e)
					{
					throw new COMTreeException(e);
					}
				}
			}
		#endregion
	#region Information Property
    /// <summary>
    /// Stream containing preloaded info of the assembly.
    /// </summary>
		[ComVisible(true), DispId(160), System.ComponentModel.Description("Stream containing preloaded info of the assembly.")]
		public byte[] Information 
			{
			get
				{
				try
					{
					if ( !Loaded ) 
						{
						this.GetMembers( );
						}
					return m_Information;
					}
				catch (Exception e)
					{
					throw new COMTreeException(e);
					}
				}
			}
		#endregion
	#endregion
	}
	#endregion	
}
