using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Runtime.InteropServices;
using System.ComponentModel;
namespace FendeZo
{
	/// <summary>
	/// Read-only snapshot of an older AleaRegisterredRolePermission version; the Guid fields are
	/// filled from a data row.
	/// </summary>
	[Guid( "190dc2c9-3e31-4731-8f8a-2d3e0c0feade" )]
	[Description("AleaRegisterredRolePermissionHistory containing an old version of AleaRegisterredRolePermission ")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class AleaRegisterredRolePermissionHistory : HistoryBase
	{
		internal AleaRegisterredRolePermissionHistory( Root root , DataObjectBase Parent ) : base( root , Parent )
		{
		}


		//members
		Guid m_ID;
		Guid m_IDRolePerm;
		Guid m_IDRegisterredApplication;

    
		/// <summary>
		/// Processes the data which are represented by a datarow.
		/// </summary>
		internal override void RefreshMember( DataRow dr )
		{
			//Load and initialize the object member variables with values of DB.

			m_ID = DWConvertion.ToGuid( dr["ID"] );

			m_IDRolePerm = DWConvertion.ToGuid( dr["IDRolePerm"] );

			m_IDRegisterredApplication = DWConvertion.ToGuid( dr["IDRegisterredApplication"] );
		}
    
    
    
		/// <summary>
		/// ID of the object
		/// </summary>
		public string ID
		{
			[Description("ID of the object")]
			[DispId( 110 )]
			get
			{
				try
				{
					// Members are loaded lazily on first property access.
					if( !Loaded )
						GetMembers();
					// The Guid is returned as a string for COM clients.
					return m_ID.ToString();
				}
				catch ( Exception e )
				{
					throw new COMTreeException( e );
				}
			}
		}
    
    
  
		/// <summary>
		/// referenced id of the project or model role permission object
		/// </summary>
		public string IDRolePerm
		{
			[Description("referenced id of the project or model role permission object")]
			[DispId( 120 )]
			get
			{
				try
				{
					if( !Loaded )
						GetMembers();
					return m_IDRolePerm.ToString();
				}
				catch ( Exception e )
				{
					throw new COMTreeException( e );
				}
			}
		}
    
    
  
		/// <summary>
		/// ID of referenced Registerred Application object
		/// </summary>
		public string IDRegisterredApplication
		{
			[Description("ID of referenced Registerred Application object")]
			[DispId( 130 )]
			get
			{
				try
				{
					if( !Loaded )
						GetMembers();
					return m_IDRegisterredApplication.ToString();
				}
				catch ( Exception e )
				{
					throw new COMTreeException( e );
				}
			}
		}
	}
}
