/*
 * Holds one past version of an Sso property definition as a HistoryBase subclass. RefreshMember
 * copies the ID, Name, Description and two referenced Guids from a data row into private fields.
 * Each COM-visible getter first calls GetMembers when Loaded is false, then returns its field,
 * with Guids turned into strings. Any error in a getter leaves as a COMTreeException.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Runtime.InteropServices;
using System.ComponentModel;
namespace FendeZo
{
	[Guid( "6e6641ff-5179-422b-9fe1-ab542c4a4e93" )]
	[Description("SsoPropertyDefinitionHistory containing an old version of SsoPropertyDefinition ")]
	[ComVisible(true)]
	[ClassInterface(ClassInterfaceType.AutoDual)]
	public class SsoPropertyDefinitionHistory : HistoryBase
	{
		internal SsoPropertyDefinitionHistory( Root root , DataObjectBase Parent ) : base( root , Parent )
		{
		}

		#region members

		private Guid m_ID;

		private string m_Name;

		private string m_Description;

		private Guid m_IDSsoPropertyDefinitionSet;

		private Guid m_IDSsoPropertyDataType;

		#endregion
    
		/// <summary>
		/// Processes the data which are represented by a datarow.
		/// </summary>
		internal override void RefreshMember( DataRow dr )
		{
			//Load and initialize the object member variables with values of DB.

			m_ID = DWConvertion.ToGuid( dr["ID"] );

			// Name is cast directly, so a DBNull value here throws InvalidCastException.
			// Description below maps DBNull to null instead.
			m_Name = (string)dr["Name"];

			if ( !(dr["Description"] is System.DBNull) )
				this.m_Description = (string)dr["Description"];
			else
				m_Description = null; 

			m_IDSsoPropertyDefinitionSet = DWConvertion.ToGuid( dr["IDSsoPropertyDefinitionSet"] );

			m_IDSsoPropertyDataType = DWConvertion.ToGuid( dr["IDSsoPropertyDataType"] );
		}
    
    
    
    
		/// <summary>
		/// ID of the object
		/// </summary>
		public string ID
		{
			[Description("ID of the object")]
			[DispId( 100 )]
			get
			{
				try
				{
					// Loading is lazy: the first read on an unloaded history calls GetMembers, and
					// later reads return the stored field while Loaded stays true.
					if( !Loaded )
						GetMembers();
					return m_ID.ToString();
				}
				catch ( Exception e )
				{
					throw new COMTreeException( e );
				}
			}
		}
    
    
  
		/// <summary>
		/// Unique name within the property definition set
		/// </summary>
		public string Name
		{
			[Description("Unique name within the property definition set")]
			[DispId( 110 )]
			get
			{
				try
				{
					if( !Loaded )
						GetMembers();
					return m_Name;
				}
				catch ( Exception e )
				{
					throw new COMTreeException( e );
				}
			}
		}
    
    
  
		/// <summary>
		/// Description of the user property definition
		/// </summary>
		public string Description
		{
			[Description("Description of the user property definition")]
			[DispId( 120 )]
			get
			{
				try
				{
					if( !Loaded )
						GetMembers();
					// Gives null when the row held DBNull in Description.
					return m_Description;
				}
				catch ( Exception e )
				{
					throw new COMTreeException( e );
				}
			}
		}
    
    
  
		/// <summary>
		/// Referenced ID of the user property definition set
		/// </summary>
		public string IDSsoPropertyDefinitionSet
		{
			[Description("Referenced ID of the user property definition set")]
			[DispId( 130 )]
			get
			{
				try
				{
					if( !Loaded )
						GetMembers();
					// Guid.ToString gives the hyphenated 32-digit form.
					return m_IDSsoPropertyDefinitionSet.ToString();
				}
				catch ( Exception e )
				{
					throw new COMTreeException( e );
				}
			}
		}
    
    
  
		public string IDSsoPropertyDataType
		{
			[Description("")]
			[DispId( 140 )]
			get
			{
				try
				{
					if( !Loaded )
						GetMembers();
					return m_IDSsoPropertyDataType.ToString();
				}
				catch ( Exception e )
				{
					throw new COMTreeException( e );
				}
			}
		}
	}
}
