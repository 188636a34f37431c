using System;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// This is a generated code based class, representing a HistoryBase ModelRuleGroupHistory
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
	public class ModelRuleGroupHistory : HistoryBase
	{
		//private variables
		private Guid m_ID;
		private Guid m_IDModel;
        private string m_Name;
        private string m_Description;
		/// <summary>
		/// A nullable int wrapper keeps a database null separate from any real ordinal value.
		/// </summary>
		private IntValue m_Ordinal = new IntValue(IntValue.DefaultValue,false);
		private Guid m_IDParentRuleGroup;
		internal ModelRuleGroupHistory(DataObjectBase Parent) : 
			base(Parent)
		{
		}
		internal override void RefreshMember(DataRow dr)
		{
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			// Name is cast with no DBNull check, so a null Name in a history row throws.
			m_Name = (string)dr["Name"];
			if (dr["Description"] is System.DBNull) 
			{
				m_Description = null ;
			}
			else
			{
				m_Description = (string)dr["Description"];
			}
			if (dr["Ordinal"] is System.DBNull) 
			{
				// A null Ordinal sets the wrapper's null state instead of storing a number.
				m_Ordinal.SetNull();
			}
			else
			{
				m_Ordinal.Value = Convert.ToInt32(dr["Ordinal"]);
			}
			if (dr["IDParentRuleGroup"] is System.DBNull) 
			{
				// A null parent rule group is stored as Guid.Empty, which marks a top-level group.
				m_IDParentRuleGroup = Guid.Empty ;
			}
			else
			{
				m_IDParentRuleGroup = DWConvertion.ToGuid(dr["IDParentRuleGroup"]);
			}
		}
		//public properties
		public Guid ID
		{
			get
			{				
				// Every property loads all members on first use, so reading any one fills the
				// others.
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;				
			}			
		}
		public Guid IDModel
		{
			get
			{				
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDModel;				
			}			
		}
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
		public IntValue Ordinal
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
		public Guid IDParentRuleGroup
		{
			get
			{				
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDParentRuleGroup;				
			}			
		}
	}

}
