using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is a generated code based class, representing a HistoryBase ModelSubcubeStepHistory
	/// object. This code is based upon the code generation framework provided
	/// with the NObjects .NET Object/Relational mapping framework available at 
	/// http://www.nobjects.com/ 
	/// 
	/// The code generated is customized to all the container and ownership 
	///rules you defined in the DataWiz schema and it is highly strongly typed.
	/// 
	/// You cannot (and should not) directly create instances of this class. You 
	/// can only get instances of this class by calling the History method of the 
	/// appropriate class.
	/// 
	/// Documentation for this business Object:
	///
	/// Hold Stamp[Version] data for diffrent objects 
	/// </summary>
	public class ModelSubcubeStepHistory : AlnoLix.Tree.HistoryBase
	{
		//private variables
		private Guid m_ID;
		private int m_Ordinal;
		private Guid m_IDModelSubcube;
		private Guid m_IDProjectCommand;
		private string m_MDXElementColumnSource;
		private string m_MDXElementRowSource;
		private string m_MDXSlicerMap;
		internal ModelSubcubeStepHistory(DataObjectBase Parent) : 
			base(Parent)
		{
		}
		internal override void RefreshMember(DataRow dr)
		{
			// Columns Ordinal and IDModelSubcube are read without a DBNull check, so a null in
			// either makes this throw.
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_Ordinal = Convert.ToInt32(dr["Ordinal"]);
			m_IDModelSubcube = DWConvertion.ToGuid(dr["IDModelSubcube"]);
			if (dr["IDProjectCommand"] is System.DBNull) 
			{
				// A null IDProjectCommand is stored as Guid.Empty, so an empty Guid here means no
				// command.
				m_IDProjectCommand = Guid.Empty ;
			}
			else
			{
				m_IDProjectCommand = DWConvertion.ToGuid(dr["IDProjectCommand"]);
			}
			if (dr["MDXElementColumnSource"] is System.DBNull) 
			{
				// Null text columns stay null, not empty strings, so callers must check for null.
				m_MDXElementColumnSource = null ;
			}
			else
			{
				m_MDXElementColumnSource = (string)dr["MDXElementColumnSource"];
			}
			if (dr["MDXElementRowSource"] is System.DBNull) 
			{
				m_MDXElementRowSource = null ;
			}
			else
			{
				m_MDXElementRowSource = (string)dr["MDXElementRowSource"];
			}
			if (dr["MDXSlicerMap"] is System.DBNull) 
			{
				m_MDXSlicerMap = null ;
			}
			else
			{
				m_MDXSlicerMap = (string)dr["MDXSlicerMap"];
			}
		}
		//public properties
		public Guid ID
		{
			get
			{				
				// Each property loads all members on first use, so reading any one of them fills
				// all the others.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;				
			}			
		}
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
		public Guid IDModelSubcube
		{
			get
			{				
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDModelSubcube;				
			}			
		}
		public Guid IDProjectCommand
		{
			get
			{				
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDProjectCommand;				
			}			
		}
		public string MDXElementColumnSource
		{
			get
			{				
				if (!Loaded)
				{
					GetMembers();
				}
				return m_MDXElementColumnSource;				
			}			
		}
		public string MDXElementRowSource
		{
			get
			{				
				if (!Loaded)
				{
					GetMembers();
				}
				return m_MDXElementRowSource;				
			}			
		}
		public string MDXSlicerMap
		{
			get
			{				
				if (!Loaded)
				{
					GetMembers();
				}
				return m_MDXSlicerMap;				
			}			
		}
	}

}
