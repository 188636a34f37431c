/*
 * Holds one stored history state of a model subcube. RefreshMember copies eight columns of a
 * DataRow into fields, and every getter calls GetMembers while Loaded is false, so nothing is read
 * before first use.
 */
using System;
using System.Data;
using AlnoLix.LogAPI.Main;
using AlnoLix.LogAPI.Config;
using AlnoLix.Tools;


namespace AlnoLix.Tree
{
	public class ModelSubcubeHistory : HistoryBase 
	{
		
		private Guid			m_ID;
		private Guid			m_IDModelCube;
		private string			m_Name;
		private string			m_Description;
		private bool			m_UseZeroOut;
		private bool			m_FactFill;
		private string			m_Definition;
		private bool			m_FillCheck;
		
		internal ModelSubcubeHistory(DataObjectBase Parent) : base(Parent)
		{
		}
		/// <summary>
		/// Description and Definition turn DBNull into null. Name is cast directly, so the row must
		/// carry a non-null Name.
		/// </summary>
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModelCube = DWConvertion.ToGuid(dr["IDModelCube"]);
			m_Name = (string)dr["Name"];
			if(!(dr["Description"] is System.DBNull))
			{
				m_Description = (string)dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			// UseZeroOut, FactFill and FillCheck go through DWConvertion.ToBoolean rather than a
			// direct cast.
			m_UseZeroOut = DWConvertion.ToBoolean(dr["UseZeroOut"]);
			m_FactFill = DWConvertion.ToBoolean(dr["FactFill"]);
			if(!(dr["Definition"] is System.DBNull))
			{
				m_Definition = (string)dr["Definition"];
			}
			else
			{
				m_Definition = null;
			}
			m_FillCheck = DWConvertion.ToBoolean(dr["FillCheck"]);
		}
		
		
		public Guid ID 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_ID;
			}
		}
		
		
		public Guid IDModelCube 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_IDModelCube;
			}
		}
		
		
		public string Name 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_Name;
			}
		}
		
		
		public string Description 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_Description;
			}
		}
		
		
		public bool UseZeroOut 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_UseZeroOut;
			}
		}
		
		
		public bool FactFill 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_FactFill;
			}
		}
		
		
		public string Definition 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_Definition;
			}
		}
		
		
		public bool FillCheck 
		{ 
			get
			{
				if(!Loaded)
					GetMembers();
				return m_FillCheck;
			}
		}
		
	}
}
