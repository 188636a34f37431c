/*
 * Holds three GUID values of one history entry, read from the ID, IDDatabaseProvider and
 * IDDatabaseAuthenticationType columns of a data row. RefreshMember fills the fields from a row.
 * Each getter calls the inherited GetMembers while Loaded is false, so any property read can start
 * loading.
 */
using System;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class DatabaseProviderAuthenticationHistory : HistoryBase
	{
	#region Constructors

        /// <summary>
        /// Internal, so only this assembly can create instances; the parent goes to HistoryBase
        /// unchanged.
        /// </summary>
        internal DatabaseProviderAuthenticationHistory(DataObjectBase Parent)
            : base(Parent)
		{
		}

	 #endregion

	#region Fieldvariables

        /// <summary>
        /// These fields have no access modifier, so they are private; each reads as Guid.Empty
        /// until it is set.
        /// </summary>
        Guid m_ID = Guid.Empty;
        Guid m_IDDatabaseProvider = Guid.Empty;
        Guid m_IDDatabaseAuthenticationType = Guid.Empty;
	#endregion

	#region Properties

        internal override void RefreshMember(System.Data.DataRow dr)
        {
            // Columns are read in order. If IDDatabaseProvider is missing, the indexer throws
            // after m_ID has been replaced, and m_IDDatabaseAuthenticationType keeps its old
            // value.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDDatabaseProvider = DWConvertion.ToGuid(dr["IDDatabaseProvider"]);
            m_IDDatabaseAuthenticationType = DWConvertion.ToGuid(dr["IDDatabaseAuthenticationType"]);
        }

        /// <summary>
        /// Property.
        /// </summary>
        public Guid ID
        {
            get
            {
                if (this.Loaded == false)
                {
                    GetMembers();
                }
                return m_ID;
            }
        }

        /// <summary>
        /// Property.
        /// </summary>
        public Guid IDDatabaseProvider
        {
            get
            {
                if (this.Loaded == false)
                {
                    GetMembers();
                }
                return m_IDDatabaseProvider;
            }
        }

        /// <summary>
        /// Property.
        /// </summary>
        public Guid IDDatabaseAuthenticationType
        {
            get
            {
                if (this.Loaded == false)
                {
                    GetMembers();
                }
                return m_IDDatabaseAuthenticationType;
            }
        }
		
        #endregion
	}
}
