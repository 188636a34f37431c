/*
 * Holds one stamped historical version of a record whose row carries an ID, a booking-store ID and
 * a company name. RefreshMember copies the columns of a DataRow into private fields, and each
 * getter first calls the inherited GetMembers when Loaded is false, so values are read on first
 * access rather than at construction.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	public class ApplicationParticipationHistory : HistoryBase
	{
		#region Member variables

		private System.Guid       m_ID                  = System.Guid.Empty;
		private System.Guid        m_IDBookingStore      = System.Guid.Empty;
		private string             m_Company             = null;
			
		#endregion

		#region constructor

		internal ApplicationParticipationHistory(DataObjectBase Parent): 
			base(Parent)
		{
		}

		#endregion

		#region public reference fields

		/// <summary>
		/// Builds a new PropertiesHistory on every read, bound to this object's root, its parent
		/// and its StampVersion, so nothing is cached between calls and two reads give two separate
		/// objects.
		/// </summary>
		public PropertiesHistory Properties
		{
			get
			{
				PropertiesHistory obj = new PropertiesHistory(this.Root());
				obj.Init(Parent(), this.StampVersion);
				return obj;
			}
		}
		#endregion

		#region abstract method overrides (for DataObjectBase)

		internal override void RefreshMember(DataRow dr)
		{
			this.m_ID  = DWConvertion.ToGuid(dr["ID"]);
			this.m_IDBookingStore  = DWConvertion.ToGuid(dr["IDBookingStore"]);
			// A null Company column is read as a null string.
			this.m_Company  = dr["Company"] == DBNull.Value ? null : (string) dr["Company"];
																	
		}

		#endregion

		#region public methods and properties

		public System.Guid ID
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_ID;
			}
		}
		public System.Guid IDBookingStore
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_IDBookingStore;
			}
		}
		public string Company
		{
			get
			{
				if (!this.Loaded) GetMembers();
				return this.m_Company;
			}
		}
		#endregion
	}
}
