/*
 * Holds one stored version of a model rule as private fields filled from a single data row, and
 * exposes them through read-only properties. RefreshMember copies the columns. An optional text
 * column that is DBNull becomes null, an optional Guid column becomes Guid.Empty, and AleaStyle
 * becomes a null BoolValue. Every getter first calls the inherited GetMembers while Loaded is
 * false, so values are only returned once the base class reports them loaded.
 */
using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Objet qui contient les versions d'un ModelRule 
	/// </summary>
	public class ModelRuleHistory : HistoryBase
	{
	    #region Filds definition

		private Guid m_ID;
		private Guid m_IDModel;
		private string m_Name;
		private string m_Description;
		private bool m_IsAccelerator;
		private string m_Target;
		private string m_Formula;
		/// <summary>
		/// Kept as a BoolValue rather than a bool so a DBNull column can be recorded with SetNull
		/// instead of being forced to true or false.
		/// </summary>
		private BoolValue m_AleaStyle = new BoolValue(BoolValue.DefaultValue, false);
		private Guid m_IDProjectCommand;
		private string m_CellType;
		private Guid m_IDModelRuleGroup;

        #endregion Filds definition

        #region Constructor

        internal ModelRuleHistory(DataObjectBase Parent) : base(Parent)
		{
		}

        #endregion Constructor

        #region Refreshing

        internal override void RefreshMember(DataRow dr)
		{			
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModel = DWConvertion.ToGuid(dr["IDModel"]);
			// Name is cast without a DBNull check, so a DBNull in this column makes the cast throw
			// InvalidCastException.
			m_Name = (string)dr["Name"];
			if (!(dr["Description"] is DBNull))
			m_Description = (string)dr["Description"];
			else
				m_Description = null;
			m_IsAccelerator = DWConvertion.ToBoolean(dr["IsAccelerator"]);
			if (!(dr["Target"] is DBNull))
			m_Target = (string)dr["Target"];
			else
				m_Target = null;
			if (!(dr["Formula"] is DBNull))
			m_Formula = (string)dr["Formula"];
			else
				m_Formula = null;
			if (!(dr["AleaStyle"] is DBNull))
				m_AleaStyle.Value = DWConvertion.ToBoolean(dr["AleaStyle"]);
			else
				m_AleaStyle.SetNull();
			// Optional reference columns fall back to Guid.Empty, so a missing project command or
			// rule group is detected by comparing with Guid.Empty, not with null.
			if (!(dr["IDProjectCommand"] is DBNull))
			m_IDProjectCommand = DWConvertion.ToGuid(dr["IDProjectCommand"]);
			else
				m_IDProjectCommand = Guid.Empty;
			if (!(dr["CellType"] is DBNull))
			m_CellType = (string)dr["CellType"];
			else
				m_CellType = null;
			if (!(dr["IDModelRuleGroup"] is DBNull))
			m_IDModelRuleGroup = DWConvertion.ToGuid(dr["IDModelRuleGroup"]);
			else
				m_IDModelRuleGroup = Guid.Empty;

		}
        #endregion Refreshing

        #region Getting values

		public Guid ID
		{
			get 
			{
				// Same pattern in every property below: the Loaded check makes the first read
				// trigger loading, and later reads return the stored field directly.
				if (!Loaded)
					GetMembers();
				return m_ID;
			}
		}

		public Guid IDModel
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDModel;
			}
		}

		public string  Name
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Name;
			}
		}

		public string  Description
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Description;
			}
		}

		public bool IsAccelerator
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IsAccelerator;
			}
		}

		public string  Target
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Target;
			}
		}

		public string  Formula
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_Formula;
			}
		}
		public BoolValue AleaStyle
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_AleaStyle;
			}
		}

		public Guid IDProjectCommand
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDProjectCommand;
			}
		}

		public string  CellType
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_CellType;
			}
		}

		public Guid IDModelRuleGroup
		{
			get 
			{
				if (!Loaded)
					GetMembers();
				return m_IDModelRuleGroup;
			}
		}

        #endregion Getting values
	}
}
