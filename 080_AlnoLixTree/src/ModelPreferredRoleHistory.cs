using System;
using System.Data;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// History orm object for 'ModelPreferredRoleHistory' Model
	/// </summary>
	public class ModelPreferredRoleHistory:HistoryBase
	{

	 	#region Internal Members

	 	private System.Guid m_ID;
	 	internal ModelPreferredRoleHistory(DataObjectBase Parent):base(Parent)
	 	{
	 	}

		/// <summary>
		/// Copies the four identifier columns of one history row; none of them is checked for
		/// DBNull before conversion.
		/// </summary>
		internal override void RefreshMember(DataRow dr) 
		{
			m_ID = AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			m_IDAuthorizationObject = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			m_IDRole = AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRole"]);
		}
	 	#endregion
	 	#region Internal Member Set/Get

		/// <summary> Get the value for ID </summary>
		public System.Guid ID
		{
	 		get
	 		{
		 		// The first property read triggers GetMembers, which fills every field at once.
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_ID;
			}
		}

	 	private System.Guid m_IDProjectOrModel;

		/// <summary> Get the value for IDProjectOrModel </summary>
		public System.Guid IDProjectOrModel
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_IDProjectOrModel;
			}
		}

	 	private System.Guid m_IDAuthorizationObject;

		/// <summary> Get the value for IDAuthorizationObject </summary>
		public System.Guid IDAuthorizationObject
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_IDAuthorizationObject;
			}
		}

	 	private System.Guid m_IDRole;

		/// <summary> Get the value for IDRole </summary>
		public System.Guid IDRole
		{
	 		get
	 		{
		 		if(!this.Loaded)
		 			GetMembers();
				return this.m_IDRole;
			}
		}

		#endregion
	}


} // AlnoLix.Tree
