/*
 * Holds one read-only history record of a project variable, filled from a data row by
 * RefreshMember. Each public getter first calls GetMembers while the record is not Loaded, so a
 * value is read from storage on first access.
 */
using System;
using System.Data;

using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI;

using AlnoLix.Tools;
using AlnoLix.Tools.Trees;

namespace AlnoLix.Tree
{
	public class ProjectVariableHistory : HistoryBase
	{
		private Guid m_ID;
		private Guid m_IDProject;
		private string m_Name;
		private string m_Description;
		private string m_OldName;
		private int m_Persistency;
		private Guid m_IDProjectContent;
		private int m_ProjectContentState;
				
	    internal ProjectVariableHistory(DataObjectBase Parent) : base (Parent)
	    {
		}

		/// <summary>
		/// Description and OldName become null for a database null, and IDProjectContent becomes
		/// Guid.Empty. Name is cast directly, so a database null there throws InvalidCastException.
		/// The two integer columns go through Convert.ToInt32 and accept any numeric column type.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
			m_Name = (string)dr["Name"];
			if(!(dr["Description"] is DBNull))
			{
				m_Description = (string)dr["Description"];				
			}
			else
			{
				m_Description = null;
			}
			if(!(dr["OldName"] is DBNull))
			{
				m_OldName = (string)dr["OldName"];				
			}
			else
			{
				m_OldName = null;
			}
			m_Persistency = Convert.ToInt32(dr["Persistency"]);
			if(!(dr["IDProjectContent"] is DBNull))
			{
				m_IDProjectContent = DWConvertion.ToGuid(dr["IDProjectContent"]);				
			}
			else
			{
				m_IDProjectContent = Guid.Empty;
			}
			m_ProjectContentState = Convert.ToInt32(dr["ProjectContentState"]);

		}
		
		
		//header reading
		public Guid ID 
		{ 
			get { 
				if(!Loaded) { GetMembers();}
				return m_ID; 
				}  
		}

		public Guid IDProject 
		{ 
			get { 
				if(!Loaded) { GetMembers();}
				return m_IDProject; 
				}  
		}

		public string Name 
		{ 
			get { 
				if(!Loaded) { GetMembers();}
				return m_Name; 
				}  
		}

		public string Description 
		{ 
			get { 
				if(!Loaded) { GetMembers();}
				return m_Description; 
				}  
		}

		public string OldName 
		{ 
			get { 
				if(!Loaded) { GetMembers();}
				return m_OldName; 
				}  
		}

		public int Persistency 
		{ 
			get { 
				if(!Loaded) { GetMembers();}
				return m_Persistency; 
				}  
		}

		public Guid IDProjectContent 
		{ 
			get { 
				if(!Loaded) { GetMembers();}
				return m_IDProjectContent; 
				}  
		}

		public int ProjectContentState 
		{ 
			get { 
				if(!Loaded) { GetMembers();}
				return m_ProjectContentState; 
				}  
		}

	}
}
