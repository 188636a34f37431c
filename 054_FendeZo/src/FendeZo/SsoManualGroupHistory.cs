/*******************************************************************************
*   /folder/SsoManualGroupHistory.cs
*   AlnoLix.COMTree
*   5.5.0.5;02MAR06
********************************************************************************/

using System;
using System.Data;
using AlnoLix.Tools;
//Die COM Klassen int der Datei schließen immer mit einem zum Projektnamen gleichen Namespace ab.
//Diese Bezeichnung kann im Projekt festgelegt werden und sollte zumindest über die gesamte Dekomposition identisch sein.
using FendeZo;


namespace FendeZo
{
	/// <summary>
	/// Summary of SsoManualGroupHistory: Klasse der Historyobjekte
	/// </summary>
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
	[System.Runtime.InteropServices.Guid("89a1e031-ef1e-485e-9981-b3b3f0e7d725")]
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.ComponentModel.Description("SsoManualGroupHistory containing an old version of SsoManualGroup ")]
	public class SsoManualGroupHistory : HistoryBase
	{
		
		private System.Guid m_ID;
		private System.String m_Name;
		private System.String m_Description;
		private System.Guid m_IDParentManualGroup;
		private System.Boolean m_AccountDisabled;
		private System.String m_Validity;


		internal SsoManualGroupHistory(Root root, DataObjectBase parent)
			: base(root, parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Name = (System.String)dr["Name"];

			if (dr["Description"] is System.DBNull)
			{
				m_Description = null;
			}
			else
			{
				m_Description = (System.String)dr["Description"];
			}

			if (dr["IDParentManualGroup"] is System.DBNull)
			{
				m_IDParentManualGroup = System.Guid.Empty;
			}
			else
			{
				m_IDParentManualGroup = DWConvertion.ToGuid(dr["IDParentManualGroup"]);
			}

			m_AccountDisabled = DWConvertion.ToBoolean(dr["AccountDisabled"]);
			
			if (dr["Validity"] is System.DBNull)
			{
				m_Validity = null;
			}
			else
			{
				m_Validity = (System.String)dr["Validity"];
			}
		}

		/// <summary>
		/// ID of the object
		/// </summary>	
		[System.Runtime.InteropServices.DispId(100)]
		[System.ComponentModel.Description("ID of the object")]
		public string ID
		{
			get
			{
				try
				{
					if (Loaded == false)
					{
						GetMembers();
					}
					return m_ID.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		/// <summary>
		/// Unique Name of the manual group 
		/// </summary>	
		[System.Runtime.InteropServices.DispId(110)]
		[System.ComponentModel.Description("Unique Name of the manual group ")]
		public string Name
		{
			get
			{
				try
				{
					if (Loaded == false)
					{
						GetMembers();
					}
					return m_Name;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		/// <summary>
		/// Description of the manual group
		/// </summary>	
		[System.Runtime.InteropServices.DispId(120)]
		[System.ComponentModel.Description("Description of the manual group")]
		public string Description
		{
			get
			{
				try
				{
					if (Loaded == false)
					{
						GetMembers();
					}
					return m_Description;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		/// <summary>
		/// Referenced ID of  the parent group if available, otherwise not set
		/// </summary>	
		[System.Runtime.InteropServices.DispId(130)]
		[System.ComponentModel.Description("Referenced ID of  the parent group if available, otherwise not set")]
		public string IDParentManualGroup
		{
			get
			{
				try
				{
					if (Loaded == false)
					{
						GetMembers();
					}
					return m_IDParentManualGroup.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		/// <summary>
		/// If set to true, the account is disabled.
		/// </summary>	
		[System.Runtime.InteropServices.DispId(140)]
		[System.ComponentModel.Description("If set to true, the account is disabled.")]
		public bool AccountDisabled
		{
			get
			{
				try
				{
					if (Loaded == false)
					{
						GetMembers();
					}
					return m_AccountDisabled;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		/// <summary>
		/// Contains Xml structure defining the validity of the object, otherwise null.
		/// </summary>	
		[System.Runtime.InteropServices.DispId(150)]
		[System.ComponentModel.Description("Contains Xml structure defining the validity of the object, otherwise null.")]
		public string Validity
		{
			get
			{
				try
				{
					if (Loaded == false)
					{
						GetMembers();
					}
					return m_Validity;
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
	
		
	} //End of the class
}
