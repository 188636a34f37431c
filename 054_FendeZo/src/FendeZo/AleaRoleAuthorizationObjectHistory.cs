/*******************************************************************************
*   /folder/AleaRoleAuthorizationObjectHistory.cs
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
	/// Summary of AleaRoleAuthorizationObjectHistory: Klasse der Historyobjekte
	/// </summary>
	[System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual)]
	[System.Runtime.InteropServices.Guid("ce8e321c-8384-49ac-9cdb-c52cd632a14b")]
	[System.Runtime.InteropServices.ComVisible(true)]
	[System.ComponentModel.Description("AleaRoleAuthorizationObjectHistory containing an old version of AleaRoleAuthorizationObject ")]
	public class AleaRoleAuthorizationObjectHistory : HistoryBase
	{
		
		private System.Guid m_ID;
		private System.Guid m_IDRole;
		private System.Guid m_IDAuthorizationObject;


		internal AleaRoleAuthorizationObjectHistory(Root root, DataObjectBase parent)
			: base(root, parent)
		{
		}

		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
			m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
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
		/// Referenced ID of the project or model role
		/// </summary>	
		[System.Runtime.InteropServices.DispId(110)]
		[System.ComponentModel.Description("Referenced ID of the project or model role")]
		public string IDRole
		{
			get
			{
				try
				{
					if (Loaded == false)
					{
						GetMembers();
					}
					return m_IDRole.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
		/// <summary>
		/// Referenced ID of the authorization object
		/// </summary>	
		[System.Runtime.InteropServices.DispId(120)]
		[System.ComponentModel.Description("Referenced ID of the authorization object")]
		public string IDAuthorizationObject
		{
			get
			{
				try
				{
					if (Loaded == false)
					{
						GetMembers();
					}
					return m_IDAuthorizationObject.ToString();
				}
				catch (Exception ex)
				{
					throw new COMTreeException(ex);
				}
			}
		}
	
		
	} //End of the class
}
