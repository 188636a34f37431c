/*
 * Holds three GUID values of one history entry, read from the ID, IDRole and IDAuthorizationObject
 * columns of a data row. RefreshMember fills the fields from a row. Each property getter first
 * calls the inherited GetMembers while Loaded is false, so reading any property can start loading.
 */
using System;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for §§ApplicationBookingStoreRoleAuthorizationObjectHistory.
	/// </summary>
	public class ApplicationBookingStoreRoleAuthorizationObjectHistory : HistoryBase
	{
		#region ConstructorsA
		
        /// <summary>
        /// Internal, so only code in this assembly can create instances; the parent is passed to
        /// HistoryBase unchanged.
        /// </summary>
        internal ApplicationBookingStoreRoleAuthorizationObjectHistory(DataObjectBase Parent) : base(Parent)
		{
		}

		#endregion

		#region Fieldvariables

        /// <summary>
        /// Each field starts as Guid.Empty, which its getter returns if the field is never set.
        /// </summary>
        private Guid m_ID = Guid.Empty;
        private Guid m_IDRole = Guid.Empty;
        private Guid m_IDAuthorizationObject = Guid.Empty;
				

		#endregion

		#region Properties

        internal override void RefreshMember(System.Data.DataRow dr)
        {
            // A row missing one of these columns makes the DataRow indexer throw, and any field
            // assigned before it stays changed.
            m_ID = DWConvertion.ToGuid(dr["ID"]);
            m_IDRole = DWConvertion.ToGuid(dr["IDRole"]);
            m_IDAuthorizationObject = DWConvertion.ToGuid(dr["IDAuthorizationObject"]);
        }

        /// <summary>Property.</summary>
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

        /// <summary>Property.</summary>
        public Guid IDRole
        {
            get
            {
                if (this.Loaded == false)
                {
                    GetMembers();
                }
                return m_IDRole;
            }	
        }

        /// <summary>Property.</summary>
        public Guid IDAuthorizationObject
        {
            get
            {
                if (this.Loaded == false)
                {
                    GetMembers();
                }
                return m_IDAuthorizationObject;
            }	
        }

		
#endregion
		
	}
}
