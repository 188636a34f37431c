using System;
using System.Data;
using System.Data.OleDb;
using System.Data.SqlClient;

using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Database.Oracle;
using AlnoLix.ServerAPI.Database.SQL;
using AlnoLix.ServerLibrary.Tree;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	///Encapsulating class representing a history row for a ModelRoleAuthorizationObject object.<br />
	///	Developed by TD_TOOLKIT_DOTNET
	/// </summary>
	public class ModelRoleAuthorizationObjectHistory :  HistoryBase 
	{

		#region Private Fields
		/// <summary>
		/// Read-only snapshot of one history row; the fields are filled by RefreshMember.
		/// </summary>
		private Guid			m_ID;
		private Guid			m_IDRole;
		private Guid			m_IDAuthorizationObject;

		#endregion

		#region Constructors
		/// <summary>
		///	  Constructor, scope is internal.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelRoleAuthorizationObjectHistory instance
		/// </returns>
		internal ModelRoleAuthorizationObjectHistory(DataObjectBase Parent) 
			: base(Parent)
		{
		}
		#endregion

		#region Sub Functions

		/// <summary>
		///	  Internal routine overridden from the base class.<br />
		///	  Retrieves values from databse into the internal variables.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
         // The raw cell goes to ToGuid without a DBNull check, so these columns are expected to
         // hold values.
         m_ID =  AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]); 
         m_IDRole =  AlnoLix.Tools.DWConvertion.ToGuid(dr["IDRole"]); 
         m_IDAuthorizationObject =  AlnoLix.Tools.DWConvertion.ToGuid(dr["IDAuthorizationObject"]); 
		}
		#endregion

		#region Public Properties
		/// <summary>
		///   Property to get access to the ID identifier of this ModelRoleAuthorizationObject object.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public Guid ID
		{
			get
			{
				// The first read of any property loads every member through GetMembers; later
				// reads use the cached fields.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}

		/// <summary>
		///   Property to get access to the IDRole data member for this ModelRoleAuthorizationObject object.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public Guid IDRole
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDRole;
			}
		}

		/// <summary>
		///   Property to get access to the IDAuthorizationObject data member for this ModelRoleAuthorizationObject object.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public Guid IDAuthorizationObject
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDAuthorizationObject;
			}
		}
		#endregion
	}
}
