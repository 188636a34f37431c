/*
 * Holds one time-stamped snapshot of a project task's column values. RefreshMember copies each
 * column from a data row by name. Optional columns become null strings, Guid.Empty or a null
 * IntValue when the database holds DBNull. Each property getter calls GetMembers first while
 * Loaded is false and then returns its field, so a snapshot can be built before its values are
 * read.
 */
namespace AlnoLix.Tree
{
    using System;
    using AlnoLix.Tools;
    using System.Data;

	/// <summary>
    /// Class that represents part of given object ProjectTask in the time
    /// It presents state of given object on the base of time stamp
	/// </summary>
    public class ProjectTaskHistory : HistoryBase
    {
        #region Private Fields

        private System.Guid m_ID;
        private System.Guid m_IDProject;
        private string m_Name;
        private string m_Description;
        private System.DateTime m_Starttime;
        private string m_DayOfWeek;
        private string m_XML;
        private System.Guid m_IDXMLDefinition;
        /// <summary>
        /// The IntValue is created once here; RefreshMember sets its Value or calls SetNull on this
        /// same field instead of assigning a new one.
        /// </summary>
        private IntValue m_Periodical = new IntValue(IntValue.DefaultValue, false);

        #endregion Private Fields

        #region Constructors

        internal ProjectTaskHistory(DataObjectBase Parent) : base(Parent)
		{
		}

        #endregion Constructors

        #region Implementation of DataObjectBase

        /// <summary>
        /// Description, Periodical, DayOfWeek, XML and IDXMLDefinition are each checked for DBNull.
        /// ID, IDProject, Name and Starttime are converted without a check here.
        /// </summary>
        internal override void RefreshMember(System.Data.DataRow dr)
        {
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDProject = DWConvertion.ToGuid(dr["IDProject"]);
            // A DBNull in Name makes this string cast throw InvalidCastException, so the row must
            // carry a name.
            m_Name = (string)dr["Name"];
            if (!(dr["Description"] is System.DBNull))
            {
                m_Description = (string)dr["Description"];
            }
            else
            {
                m_Description = null;
            }
            // Unboxing a DBNull into DateTime throws InvalidCastException, so Starttime must also
            // be set in the row.
            m_Starttime = (System.DateTime)dr["Starttime"];
            if (!(dr["Periodical"] is System.DBNull))
            {
                // Convert.ToInt32 accepts numeric and numeric-string columns, for example a
                // decimal 2.0 becomes 2; a value outside the int range throws OverflowException.
                m_Periodical.Value = Convert.ToInt32(dr["Periodical"]);
            }
            else
            {
                // A DBNull period is recorded through SetNull, not by writing a number into Value.
                m_Periodical.SetNull();
            }
            if (!(dr["DayOfWeek"] is System.DBNull))
            {
                m_DayOfWeek = (string)dr["DayOfWeek"];
            }
            else
            {
                m_DayOfWeek = null;
            }
            if (!(dr["XML"] is System.DBNull))
            {
                m_XML = (string)dr["XML"];
            }
            else
            {
                m_XML = null;
            }
            if (!(dr["IDXMLDefinition"] is System.DBNull))
            {
                // Unlike ID and IDProject, this Guid is converted only after the DBNull check; a
                // DBNull column yields Guid.Empty.
                m_IDXMLDefinition = DWConvertion.ToGuid(dr["IDXMLDefinition"]);
            }
            else
            {
                m_IDXMLDefinition = System.Guid.Empty;
            }
        }

        #endregion Implementation of DataObjectBase

        #region Public Properties
        /// <summary>
        /// Gets the value of attribute ID
        /// </summary>
        public System.Guid ID
        {
            get
            {
                // Every getter repeats this check, so the first property read on an unloaded
                // snapshot calls GetMembers, and later reads skip it once Loaded is true.
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }
        /// <summary>
        /// Gets the value of attribute IDProject
        /// </summary>
        public System.Guid IDProject
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDProject;
            }
        }
        /// <summary>
        /// Gets the value of attribute Name
        /// </summary>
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
        /// <summary>
        /// Gets the value of attribute Description
        /// </summary>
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
        /// <summary>
        /// Gets the value of attribute Starttime
        /// </summary>
        public System.DateTime Starttime
        {
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_Starttime;
            }
        }
        /// <summary>
        /// Gets the value of attribute Periodical
        /// </summary>
        public IntValue Periodical
        {
            // The getter returns the IntValue field rather than an int, so the null set by
            // RefreshMember reaches the caller.
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_Periodical;
            }
        }
        /// <summary>
        /// Gets the value of attribute DayOfWeek
        /// </summary>
        public string DayOfWeek
        {
            // The getter returns the raw string from the row, or null when the column was DBNull;
            // the string is not parsed into a weekday.
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_DayOfWeek;
            }
        }
        /// <summary>
        /// Gets the value of attribute XML
        /// </summary>
        public string XML
        {
            // XML text is returned as stored and is not parsed here; it is null when the column
            // was DBNull.
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_XML;
            }
        }
        /// <summary>
        /// Gets the value of attribute IDXMLDefinition
        /// </summary>
        public System.Guid IDXMLDefinition
        {
            // The getter returns Guid.Empty when the row's IDXMLDefinition column was DBNull.
            get
            {
                if (!Loaded)
                {
                    GetMembers();
                }
                return m_IDXMLDefinition;
            }
        }

        #endregion Public Properties
    }
}
