/*
 * Holds one history snapshot of a setting value. RefreshMember copies the ID, IDProjectOrModel,
 * IDAuthorizationObject, IDSetting and Value columns of a DataRow into private fields. The
 * read-only properties return those fields, each first calling the inherited GetMembers while
 * Loaded is false. The fields are set only by RefreshMember and never written back to a row.
 */
using System; 
using System.Data;
using AlnoLix.Tools; 

namespace AlnoLix.Tree
{
	public class ApplicationBookingStoreUserSettingHistory : HistoryBase
	{	
		#region Private Members
		private System.Guid m_ID;
		private System.Guid m_IDProjectOrModel;
		private System.Guid m_IDAuthorizationObject;
		private System.Guid m_IDSetting;
		private string m_Value;
		#endregion			
		#region Constructor
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Constructor
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------		
		internal ApplicationBookingStoreUserSettingHistory(DataObjectBase Parent): base(Parent)
		{
		}
		#endregion
		#region Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Internal Methods
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		/// <summary>
		/// This method initiates all data members of an ApplicationBookingStoreUserSettingHistory from a valid DataRow.
		/// </summary>
		/// <param name="dr">A DataRow with all data member values.</param>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectOrModel = DWConvertion.ToGuid(dr["IDProjectOrModel"]);
			// IDAuthorizationObject may be a database null. That case is stored as Guid.Empty
			// instead of being passed to DWConvertion.ToGuid, so a missing authorization object
			// reads back as Guid.Empty.
			if (dr["IDAuthorizationObject"] is System.DBNull)
			{
				m_IDAuthorizationObject = System.Guid.Empty;
			}
			else
			{
				m_IDAuthorizationObject	= DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
			}
			m_IDSetting = DWConvertion.ToGuid(dr["IDSetting"]);
			// Value may also be a database null and then becomes null. Any other cell is cast
			// straight to string, so a non-string column value makes the cast throw
			// InvalidCastException.
			if (dr["Value"] is System.DBNull)
			{
				m_Value = null;
			}
			else
			{
				m_Value		= (string)dr["Value"];
			}
		}

		#endregion
		#region Public Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		// Public Properties
		//----------------------------------------------------------------------
		//----------------------------------------------------------------------
		public System.Guid ID
		{
			get
			{
				// Loading is deferred: reading a property while Loaded is false calls the
				// inherited GetMembers before the field is returned, and every getter below
				// repeats this check.
				if (!Loaded)
					GetMembers();
				return this.m_ID;
			}
		}

		public System.Guid IDProjectOrModel
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return this.m_IDProjectOrModel;
			}
		}

		public System.Guid IDAuthorizationObject
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return this.m_IDAuthorizationObject;
			}
		}

		public System.Guid IDSetting
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return this.m_IDSetting;
			}
		}

		public string Value
		{
			get
			{
				if (!Loaded)
					GetMembers();
				return this.m_Value;
			}
		}



		#endregion

	}
}
