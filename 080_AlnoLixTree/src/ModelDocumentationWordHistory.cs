using System;
using System.Data;
using AlnoLix.ServerConnect;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.XML;
using AlnoLix.ServerAPI.Database;

using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	// Description: Historycol object

	/// <summary>
	/// This is the History class for ModelDocumentationWord.
	/// </summary>
	public class ModelDocumentationWordHistory : HistoryBase
	{
		#region " Class Fields "

		/// <summary>
		/// Storage of the ID member value
		/// </summary>
		private Guid m_ID;
		/// <summary>
		/// Storage of the IDModel member value
		/// </summary>
		private Guid m_IDModel;
		/// <summary>
		/// Storage of the Name member value
		/// </summary>
		private string m_Name;
		/// <summary>
		/// Storage of the Description member value
		/// </summary>
		private string m_Description;
		/// <summary>
		/// Storage of the DestinationFilename member value
		/// </summary>
		private string m_DestinationFilename;
		/// <summary>
		/// Storage of the Templatename member value
		/// </summary>
		private string m_Templatename;
		/// <summary>
		/// Storage of the Columnsize member value
		/// </summary>
		private string m_Columnsize;
		/// <summary>
		/// Storage of the Header member value
		/// </summary>
		private string m_Header;
		/// <summary>
		/// Storage of the IDProjectCommand member value
		/// </summary>
		private Guid m_IDProjectCommand;
		/// <summary>
		/// Storage of the IDModelSQLList member value
		/// </summary>
		private Guid m_IDModelSQLList;

		#endregion // End Class Fields

		#region " Constructors "
		/// <summary>
		/// Constructor to use when the history object is created thru DataObject
		/// </summary>
		/// <param name="Parent">The parent object.</param>
		
		internal ModelDocumentationWordHistory (DataObjectBase Parent) :
			base (Parent)
		{
		}
		#endregion till here

		#region " MemberHandlers "

		internal override void RefreshMember(DataRow dr)
		{
			// Name is cast directly and must not be DBNull; the other text columns map DBNull to
			// null, and the GUID columns map it to Guid.Empty.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			m_Name = (string) dr["Name"];
			if (! (dr["Description"] is DBNull))
			{
				m_Description = (string) dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			if (! (dr["DestinationFilename"] is DBNull))
			{
				m_DestinationFilename = (string) dr["DestinationFilename"];
			}
			else
			{
				m_DestinationFilename = null;
			}
			if (! (dr["Templatename"] is DBNull))
			{
				m_Templatename = (string) dr["Templatename"];
			}
			else
			{
				m_Templatename = null;
			}
			if (! (dr["Columnsize"] is DBNull))
			{
				m_Columnsize = (string) dr["Columnsize"];
			}
			else
			{
				m_Columnsize = null;
			}
			if (! (dr["Header"] is DBNull))
			{
				m_Header = (string) dr["Header"];
			}
			else
			{
				m_Header = null;
			}
			// Guid.Empty, not null, stands for "no linked project command" here, so callers should
			// compare with Guid.Empty.
			if (! (dr["IDProjectCommand"] is DBNull))
			{
				m_IDProjectCommand = DWConvertion.ToGuid(dr["IDProjectCommand"]);
			}
			else
			{
				m_IDProjectCommand = Guid.Empty;
			}
			// The same rule holds for the SQL list link, where Guid.Empty means there is no link.
			if (! (dr["IDModelSQLList"] is DBNull))
			{
				m_IDModelSQLList = DWConvertion.ToGuid(dr["IDModelSQLList"]);
			}
			else
			{
				m_IDModelSQLList = Guid.Empty;
			}		
		}

		#endregion // end members

		#region " Interface methods"

		/// <summary>
		/// Returns Gets the ID value
		/// </summary>
		public Guid ID
		{
			get
			{
				// The history record is loaded lazily on first property access and then cached
				// until the base class clears Loaded.
				if (! Loaded) GetMembers();
				return m_ID;
			}
		}		
		/// <summary>
		/// Returns Gets the IDModel value
		/// </summary>
		public Guid IDModel
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_IDModel;
			}
		}		
		/// <summary>
		/// Returns Gets the Name value
		/// </summary>
		public string Name
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_Name;
			}
		}		
		/// <summary>
		/// Returns Gets the Description value
		/// </summary>
		public string Description
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_Description;
			}
		}		
		/// <summary>
		/// Returns Gets the DestinationFilename value
		/// </summary>
		public string DestinationFilename
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_DestinationFilename;
			}
		}		
		/// <summary>
		/// Returns Gets the Templatename value
		/// </summary>
		public string Templatename
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_Templatename;
			}
		}		
		/// <summary>
		/// Returns Gets the Columnsize value
		/// </summary>
		public string Columnsize
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_Columnsize;
			}
		}		
		/// <summary>
		/// Returns Gets the Header value
		/// </summary>
		public string Header
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_Header;
			}
		}		
		/// <summary>
		/// Returns Gets the IDProjectCommand value
		/// </summary>
		public Guid IDProjectCommand
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_IDProjectCommand;
			}
		}		
		/// <summary>
		/// Returns Gets the IDModelSQLList value
		/// </summary>
		public Guid IDModelSQLList
		{
			get
			{
				if (! Loaded) GetMembers();
				return m_IDModelSQLList;
			}
		}		
 
		#endregion // end Interface
	}
}
