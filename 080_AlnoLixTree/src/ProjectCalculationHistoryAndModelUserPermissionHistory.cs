/*
 * Two read-only history records are filled from a DataRow and loaded lazily. RefreshMember copies
 * named columns into private fields. A nullable column that holds DBNull becomes null for strings,
 * or Guid.Empty for the XML definition id. Each property getter first calls GetMembers while
 * Loaded is false, then returns its field, so reading any property can trigger the load. No
 * setters exist, so field values change only through RefreshMember.
 */
namespace AlnoLix.Tree
{
	
	/// <summary>
	/// One history snapshot of a project calculation, including its XML, owner and previous name.
	/// </summary>
	public class ProjectCalculationHistory : HistoryBase
	{
		
		private System.Guid m_ID;
		
		private System.Guid m_IDProject;
		
		private System.Guid m_IDProjectAlias;
		
		private string m_Name;
		
		private string m_Description;
		
		private System.Guid m_IDXMLDefinition;
		
		private string m_XML;
		
		private string m_OwnerID;
		
		private string m_OldName;
		
		internal ProjectCalculationHistory(DataObjectBase Parent) : 
				base(Parent)
		{
		}
    	
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			// ID, IDProject, IDProjectAlias and Name are read without a DBNull check, so these
			// columns must hold values. A DBNull Name makes the string cast throw
			// InvalidCastException.
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			this.m_IDProject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProject"]);
			this.m_IDProjectAlias = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectAlias"]);
			this.m_Name = ((string)(dr["Name"]));
			if ((dr["Description"] is System.DBNull))
			{
				this.m_Description = null;
			}
			else
			{
				this.m_Description = ((string)(dr["Description"]));
			}
			// A missing XML definition id is stored as Guid.Empty rather than null, so callers
			// must compare IDXMLDefinition against Guid.Empty to detect it.
			if ((dr["IDXMLDefinition"] is System.DBNull))
			{
				this.m_IDXMLDefinition = System.Guid.Empty;
			}
			else
			{
				this.m_IDXMLDefinition = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDXMLDefinition"]);
			}
			if ((dr["XML"] is System.DBNull))
			{
				this.m_XML = null;
			}
			else
			{
				this.m_XML = ((string)(dr["XML"]));
			}
			if ((dr["OwnerID"] is System.DBNull))
			{
				this.m_OwnerID = null;
			}
			else
			{
				this.m_OwnerID = ((string)(dr["OwnerID"]));
			}
			if ((dr["OldName"] is System.DBNull))
			{
				this.m_OldName = null;
			}
			else
			{
				this.m_OldName = ((string)(dr["OldName"]));
			}
		}
    	
		public System.Guid ID
		{
			get
			{
				// The Loaded test guards every getter in both classes, so the first property read
				// pays for the load and later reads return the cached field.
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_ID;
			}
		}
		
		public System.Guid IDProject
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_IDProject;
			}
		}
		
		public System.Guid IDProjectAlias
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_IDProjectAlias;
			}
		}
    	
		public string Name
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_Name;
			}
		}
    	
		public string Description
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_Description;
			}
		}
		
		public System.Guid IDXMLDefinition
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_IDXMLDefinition;
			}
		}
		
		public string XML
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_XML;
			}
		}
    	
		public string OwnerID
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_OwnerID;
			}
		}
    	
		public string OldName
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_OldName;
			}
		}
	}
	
	/// <summary>
	/// One history snapshot of a permission granted to an authorization object on a project or
	/// model.
	/// </summary>
	public class ModelUserPermissionHistory : HistoryBase
	{
		
		private System.Guid m_ID;
		
		private System.Guid m_IDPermission;
		
		private System.Guid m_IDAuthorizationObject;
		
		private System.Guid m_IDProjectOrModel;
		
		internal ModelUserPermissionHistory(DataObjectBase Parent) : 
				base(Parent)
		{
		}
    	
		/// <summary>
		/// All four columns pass through ToGuid with no DBNull branch, unlike the nullable columns
		/// in ProjectCalculationHistory.
		/// </summary>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
			this.m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			this.m_IDPermission = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDPermission"]);
			this.m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			this.m_IDProjectOrModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectOrModel"]);
		}
    	
		public System.Guid ID
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_ID;
			}
		}
		
		public System.Guid IDPermission
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_IDPermission;
			}
		}
		
		public System.Guid IDAuthorizationObject
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_IDAuthorizationObject;
			}
		}
		
		public System.Guid IDProjectOrModel
		{
			get
			{
				if ((Loaded == false))
				{
					GetMembers();
				}
				return this.m_IDProjectOrModel;
			}
		}
	}
}
