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
	///	Encapsulating class representing a history row for a ModelMember object.<br />
	///	Developed by TD_TOOLKIT_DOTNET
	/// </summary>
	public class ModelMemberHistory :  HistoryBase 
	{

		#region Private Fields
		/// <summary>
		/// Read-only snapshot of one ModelMember history row.
		/// </summary>
		private Guid			m_ID;
		private Guid			m_IDModelDimension;
		private string			m_Name;
		private string			m_Description;
		private int			m_Ordinal;
		private string			m_Type;

		#endregion

		#region Constructors
		/// <summary>
		///	  Constructor, scope is internal.<br />
		///	  Developed by TD_TOOLKIT_DOTNET
		/// </summary>
		/// <returns>
		///  A ModelMemberHistory instance
		/// </returns>
		internal ModelMemberHistory(DataObjectBase Parent) 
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
         m_ID =  AlnoLix.Tools.DWConvertion.ToGuid(dr["ID"]); 
         m_IDModelDimension =  AlnoLix.Tools.DWConvertion.ToGuid(dr["IDModelDimension"]); 
         // Name and Type are cast without a null check, so a database null throws
         // InvalidCastException; only Description allows null.
         m_Name =  (string)dr["Name"]; 
         if (!(dr["Description"] is System.DBNull)) m_Description =  (string)dr["Description"]; 
         else m_Description = null;
         // Ordinal is converted instead of cast, so any numeric column type works.
         m_Ordinal =  Convert.ToInt32(dr["Ordinal"]); 
         m_Type =  (string)dr["Type"]; 
		}
		#endregion

		#region Public Properties
		/// <summary>
		///   Property to get access to the ID identifier of this ModelMember object.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public Guid ID
		{
			get
			{
				// The first access loads all fields through GetMembers; later reads use the cached
				// values.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}

		/// <summary>
		///   Property to get access to the IDModelDimension data member for this ModelMember object.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public Guid IDModelDimension
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDModelDimension;
			}
		}
		/// <summary>
		///   Property to get access to the Name data member for this ModelMember object.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public string Name
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Name;
			}
		}
		/// <summary>
		///   Property to get access to the Description data member for this ModelMember object.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public string Description
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Description;
			}
		}

		/// <summary>
		///   Property to get access to the Ordinal data member for this ModelMember object.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public int Ordinal
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Ordinal;
			}
		}
		/// <summary>
		///   Property to get access to the Type data member for this ModelMember object.<br />
		///	Developed by TD_TOOLKIT_DOTNET<br />
		///	<font color='#8E3B7C'>Public interface:</font> ReadOnly
		/// </summary>
		public string Type
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Type;
			}
		}
		#endregion
	}
}
