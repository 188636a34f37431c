/*
 * Holds one historic copy of a script parameter as plain fields. RefreshMember copies a data row
 * into the five fields: ID and IDModelScript go through DWConvertion.ToGuid, Name is cast
 * directly, and a DBNull Description or Value becomes null. Every property getter calls the base
 * GetMembers while Loaded is false and then returns its field, so reading any property can fill
 * the copy.
 */
using System;

using AlnoLix.Tools;

// This file will be rewrited by generator. All changes made by hand will be lost.

namespace AlnoLix.Tree
{
    /// <summary>
    /// Historic copy of ModelScriptParameter
    /// </summary>
    public class ModelScriptParameterHistory : HistoryBase
    {
        #region Members
        Guid m_ID;
        Guid m_IDModelScript;
        string m_Name;
        string m_Description;
        string m_Value;
        #endregion //Members
        #region Functions
        #region Constructor
        internal ModelScriptParameterHistory( DataObjectBase Parent ) : base(Parent)
        {
        }
        #endregion //Constructor
        #region Data Functions
        /// <summary>
        /// Only Description and Value are checked for DBNull; ID, IDModelScript and Name are read
        /// as if the row always carries them.
        /// </summary>
        internal override void RefreshMember ( System.Data.DataRow dr )
        {
			m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDModelScript = DWConvertion.ToGuid(dr["IDModelScript"]);
			m_Name = (string) dr["Name"];
			if ( !(dr["Description"] is System.DBNull) )
			{
				m_Description = (string) dr["Description"];
			}
			else
			{
				m_Description = null;
			}
			if ( !(dr["Value"] is System.DBNull) )
			{
				m_Value = (string) dr["Value"];
			}
			else
			{
				m_Value = null;
			}
			return;
        }
        #endregion // Data Functions
        #region Member Properties
        public Guid ID
        {
            get 
			{ 
				// Each getter repeats this check, so whichever property is read first calls
				// GetMembers; once Loaded is true, getters return the stored field with no further
				// call.
				if ( !Loaded )
				{
					GetMembers(); 
				}
				return m_ID; 
			}
		}
        public Guid IDModelScript
        {
            get 
			{ 
				if ( !Loaded )
				{
					GetMembers(); 
				}
				return m_IDModelScript; 
			}
		}
        public string Name
        {
            get 
			{ 
				if ( !Loaded )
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
				if ( !Loaded )
				{
					GetMembers(); 
				}
				return m_Description; 
			}
		}
        public string Value
        {
            get 
			{ 
				if ( !Loaded )
				{
					GetMembers(); 
				}
				return m_Value; 
			}
		}
        #endregion // Member Properties
        #endregion // Functions
    }
}
