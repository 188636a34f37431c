using System;
using System.Data;
using AlnoLix.Tools;
namespace AlnoLix.Tree
{
	/// <summary>
	/// ReportingHistory stamp obtect for class <see cref="Reporting"/>.
	/// </summary>
	public class ReportingHistory : HistoryBase
	{
		/// <summary>
		/// Constructor of ReportingHistory.
		/// </summary>
		/// <param name="Parent">Parent object for Stamp.</param>
		internal ReportingHistory(DataObjectBase Parent): base(Parent)
		{
		}
		/// <summary>
		/// Get properties stamp.
		/// </summary>
		public PropertiesHistory Properties
		{			
			get
			{
				// Each read builds a new PropertiesHistory and loads it for this stamp's version,
				// so callers should keep the result instead of reading the property again.
				PropertiesHistory o = new PropertiesHistory(this.Root());
				o.Init(Parent(),StampVersion);
				return o;
			}
		}
		/// <summary>
		/// Refresh member from source.
		/// </summary>
		/// <param name="dr">Source object.</param>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			// Name, Type and UpgradeVersion are read without a DBNull check and must always be
			// present; the optional columns fall back to null or Guid.Empty.
			m_Name = (string)dr["Name"];
			if (!(dr["Description"] is System.DBNull))
				m_Description = (string)dr["Description"];
			else m_Description = null;
			if (!(dr["SettingXML"] is System.DBNull))
				m_SettingXML = (string)dr["SettingXML"];
			else m_SettingXML = null;
			if (!(dr["IDXMLDefinition"] is System.DBNull))
				m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
			else m_IDXMLDefinition = Guid.Empty;
			m_Type = DWConvertion.ToGuid(dr["Type"]);
			m_UpgradeVersion = Convert.ToInt32(dr["UpgradeVersion"]);
		}
		/// <summary>
		/// These fields are filled on the first getter call that finds the stamp not loaded.
		/// </summary>
		private Guid m_ID;
		private Guid m_IDProject;
		private string m_Name;
		private string m_Description;
		private string m_SettingXML;
		private Guid m_IDXMLDefinition;
		private Guid m_Type;
		private int m_UpgradeVersion;
		/// <summary>
		/// the stamped value of ID property.
		/// </summary>
		public Guid ID {get {if (!Loaded)GetMembers(); return m_ID;}}
		/// <summary>
		/// the stamped value of IDProject property.
		/// </summary>
		public Guid IDProject {get {if (!Loaded)GetMembers(); return m_IDProject;}}
		/// <summary>
		/// the stamped value of Name property.
		/// </summary>
		public string Name {get {if (!Loaded)GetMembers(); return m_Name;}}
		/// <summary>
		/// the stamped value of Description property.
		/// </summary>
		public string Description {get {if (!Loaded)GetMembers(); return m_Description;}}
		/// <summary>
		/// the stamped value of SettingXML property.
		/// </summary>
		public string SettingXML {get {if (!Loaded)GetMembers(); return m_SettingXML;}}
		/// <summary>
		/// the stamped value of IDXMLDefinition property.
		/// </summary>
		public Guid IDXMLDefinition {get {if (!Loaded)GetMembers(); return m_IDXMLDefinition;}}
		/// <summary>
		/// the stamped value of Type property.
		/// </summary>
		public Guid Type {get {if (!Loaded)GetMembers(); return m_Type;}}
		/// <summary>
		/// the stamped value of UpgradeVersion property.
		/// </summary>
		public int UpgradeVersion {get {if (!Loaded)GetMembers(); return m_UpgradeVersion;}}
		
	}
}
